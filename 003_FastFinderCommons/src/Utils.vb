''' <summary>
''' Small dialogs shared by both parts.
''' </summary>
Public Module Utils

    ''' <summary>Shows Message and the exception's details (see ExceptionBoxForm).</summary>
    Public Sub ExceptionBox(ByVal Message As String, ByVal ex As Exception)
        ExceptionBoxForm.Display(Message, ex)
    End Sub

    ''' <summary>
    ''' Asks for a text. Returns Nothing when the user cancels. With Required, OK is only possible
    ''' when the text is not empty.
    ''' </summary>
    Public Function InputStringBox(ByVal Prompt As String, ByVal Required As Boolean, ByVal Title As String, ByVal InitialValue As String) As String
        Using dialog As New Form()
            Dim label As New Label()
            Dim box As New TextBox()
            Dim ok As New Button()
            Dim cancel As New Button()
            dialog.Text = Title
            dialog.FormBorderStyle = FormBorderStyle.FixedDialog
            dialog.StartPosition = FormStartPosition.CenterScreen
            dialog.MinimizeBox = False
            dialog.MaximizeBox = False
            dialog.ShowInTaskbar = False
            dialog.ClientSize = New Size(360, 104)
            label.SetBounds(12, 12, 336, 20)
            label.Text = Prompt
            box.SetBounds(12, 36, 336, 20)
            box.Text = InitialValue
            ok.SetBounds(192, 68, 75, 24)
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            cancel.SetBounds(273, 68, 75, 24)
            cancel.Text = "Abbrechen"
            cancel.DialogResult = DialogResult.Cancel
            dialog.Controls.AddRange(New Control() {label, box, ok, cancel})
            dialog.AcceptButton = ok
            dialog.CancelButton = cancel
            If Required Then
                ok.Enabled = box.Text <> ""
                AddHandler box.TextChanged, Sub() ok.Enabled = box.Text <> ""
            End If
            If dialog.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return box.Text
        End Using
    End Function

End Module
