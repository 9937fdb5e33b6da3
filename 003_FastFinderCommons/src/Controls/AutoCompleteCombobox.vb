Imports System.ComponentModel

''' <summary>
''' A combo box that completes what is typed with the first of its items that starts with it;
''' the completed part stays selected, so typing on replaces it.
''' </summary>
Public Class AutoCompleteCombobox
    Inherits ComboBox

    ''' <summary>Whether the typed text must match the items' case.</summary>
    <DefaultValue(False)> _
    Public Property CaseSensitive() As Boolean

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse DropDownStyle = ComboBoxStyle.DropDownList Then Return
        Dim typed As String = Text.Substring(0, Math.Min(SelectionStart, Text.Length)) & e.KeyChar
        Dim comparison As StringComparison = If(CaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        For Each entry As Object In Items
            Dim candidate As String = GetItemText(entry)
            If candidate.StartsWith(typed, comparison) Then
                Text = candidate
                SelectionStart = typed.Length
                SelectionLength = candidate.Length - typed.Length
                e.Handled = True
                Return
            End If
        Next
    End Sub
End Class
