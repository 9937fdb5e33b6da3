''' <summary>
''' A dialog with a message, the exception's message and, below, its full details.
''' </summary>
Public Class ExceptionBoxForm
    Inherits Form

    ''' <summary>
    ''' The label spans the top and widens with the form; Details grows in both directions; OK stays
    ''' at the bottom right. With the 480 by 300 client area, 12 plus 456 leaves a 12 pixel margin
    ''' on each side.
    ''' </summary>
    Private ReadOnly MessageLabel As New Label()
    Private ReadOnly Details As New TextBox()
    Private ReadOnly ButtonOK As New Button()

    Public Sub New()
        Text = "Fehler"
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        MinimizeBox = False
        ClientSize = New Size(480, 300)
        MessageLabel.SetBounds(12, 12, 456, 60)
        MessageLabel.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Details.SetBounds(12, 78, 456, 176)
        Details.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Details.Multiline = True
        Details.ReadOnly = True
        Details.ScrollBars = ScrollBars.Both
        ' Without word wrap each stack frame of ex.ToString() stays on one line, and the
        ' horizontal scroll bar shows long lines.
        Details.WordWrap = False
        ButtonOK.SetBounds(393, 264, 75, 24)
        ButtonOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ButtonOK.Text = "OK"
        ButtonOK.DialogResult = DialogResult.OK
        Controls.AddRange(New Control() {MessageLabel, Details, ButtonOK})
        ' Enter and Escape both close the dialog with OK.
        AcceptButton = ButtonOK
        CancelButton = ButtonOK
    End Sub

    ''' <summary>Shows Message and ex modally.</summary>
    Public Shared Sub Display(ByVal Message As String, ByVal ex As Exception)
        ' ShowDialog does not dispose a modal form, so Using frees it when the dialog returns.
        Using form As New ExceptionBoxForm()
            ' With no Message only the exception's text is shown; otherwise Message comes first,
            ' on its own line.
            If Message Is Nothing OrElse Message = "" Then
                form.MessageLabel.Text = ex.Message
            Else
                form.MessageLabel.Text = Message & Environment.NewLine & ex.Message
            End If
            form.Details.Text = ex.ToString()
            form.ShowDialog()
        End Using
    End Sub
End Class
