' Builds a dialog that drafts and sends a notification e-mail about a Solid Edge document. The
' constructor chooses the recipient from the document's status and looks up their address through
' the data server's configuration. It then fills the To line, the subject and the body, which Load
' and the Send button read back through the shared fields. Load aborts the dialog when no address
' was found. Send passes the edited subject and body to easymail, which reads the sender and SMTP
' settings from Data.Config and sends the message over the network.
Imports FastFinderCommons

''' <summary>
''' Email versenden
''' </summary>
Partial Public Class E_Mail

    Private EMailVonAlias As String
    Private EMailAn As String
    Private EMailAnAlias As String


    Friend Sub New(ByVal Doc As FFDocument, Optional ByVal _EMailVonAlias As String = "")
        InitializeComponent()

        ' An empty alias falls back to the Windows user name with a suffix. For example, user
        ' "userA" becomes "userA / FastFinder".
        If _EMailVonAlias = "" Then
            EMailVonAlias = System.Environment.UserName & " / FastFinder"
        Else
            EMailVonAlias = _EMailVonAlias

        End If
        EMailBody.Text = ""


        Dim t As String = ""
        ' Check if File is under Revision by another user
        ' if so ask to write email to that user
        With Doc.SEDocument
            ' Only the available and in-review states set a recipient and a subject phrase. VB
            ' cases do not fall through, so the other listed states leave the alias unset and t
            ' empty.
            Select Case .Status
                Case SolidEdgeFramework.DocumentStatus.igStatusAvailable
                    EMailAnAlias = Doc.Bearbeiter
                    t = "zur Überarbeitung."

                Case SolidEdgeFramework.DocumentStatus.igStatusBaselined
                Case SolidEdgeFramework.DocumentStatus.igStatusInReview
                    EMailAnAlias = Doc.FreigegebenVon
                    t = "zur Prüfung."
                Case SolidEdgeFramework.DocumentStatus.igStatusInWork
                Case SolidEdgeFramework.DocumentStatus.igStatusObsolete
                Case SolidEdgeFramework.DocumentStatus.igStatusReleased
            End Select
        End With

        ' Mail Adresse aus Datenserver holen
        EMailAn = GetMailAddyFromOtherUser(EMailAnAlias)
        ' The To box only displays the recipient. Sending uses EMailAn and EMailAnAlias, not this
        ' text.
        TBAn.Text = EMailAnAlias & " (" & EMailAn & ")"

        ' Betreff
        TBBetreff.Text = t & " " & System.IO.Path.GetFileName(Doc.Filename)

        ' Mail Inhalt entwerfen
        EMailBody.Text = "Hallo " & EMailAnAlias & vbNewLine & vbNewLine
        With EMailBody
            .Text &= "Hiermit erhältst du die Datei " & Doc.Filename & " " & t & vbNewLine & vbNewLine & vbNewLine
            .Text &= "mit freundlichen Grüssen" & vbNewLine
            .Text &= System.Environment.UserName & vbNewLine
        End With


        ' The body ends a line, adds two blank lines, then the closing. Two characters (one CR LF)
        ' before "mit freundlichen" is the start of the blank line directly above the closing, so
        ' the caret lands there for typing. A missing closing gives -3, and then the box is only
        ' focused.
        Dim i As Integer = EMailBody.Text.IndexOf("mit freundlichen") - 2
        If i > 0 Then
            EMailBody.Select(i, 0)
        Else
            EMailBody.Select()
        End If

    End Sub

    ''' <summary>
    ''' Liest die MailAdresse von einem anderen anmeldedaten aus der Ini des Users im anderen Verzeichniss aus
    ''' </summary>
    ''' <returns>EMailAddy</returns>
    Private Function GetMailAddyFromOtherUser(ByVal username As String) As String

        ' Without a data connection the lookup yields "", which makes Load abort the dialog.
        If Data.IsDataAvailable(True) Then
            Dim _config As New Configuration.ConfigClass
            ' Mail Adresse aus dem Anmeldedaten (SmartUser) holen
            ' Das Bearbeiter feld ist der User der die date bearbeitet, aber unter einem anderen Anmeldenaten.
            Dim VerzeichnisName As String = Split(Data.DLM.LoginName, "\")(0) & "\" & username
            _config.Load(Data.Connection, VerzeichnisName)
            Return _config.AsString(Configuration.ConfigItem.ADMailAddy_51, VerzeichnisName)
        Else
            Return ""
        End If
    End Function

    Private Sub easymail(ByVal vonAlias As String, ByVal an As String, ByVal anAlias As String, _
                         ByVal Betreff As String, ByVal Mitteilung As String)


        ' With no configured sender, or no recipient address, nothing is sent and the user gets no
        ' message.
        Dim mailfrom As String = Data.Config.AsString(Configuration.ConfigItem.DefaultSenderEMail_117, Nothing)
        If mailfrom = "" Then Exit Sub


        ' Email versand wenn Mailadresse vorhanden
        If an = "" Then Exit Sub

        Try

            Dim Absender As New System.Net.Mail.MailAddress(mailfrom, vonAlias)
            Dim Recipient As New System.Net.Mail.MailAddress(an, anAlias)

            Using MailMessage As New System.Net.Mail.MailMessage(Absender, Recipient)
            MailMessage.Subject = Betreff
            MailMessage.Body = Mitteilung

            Dim SMTPhost As String
            Dim SMTPuser As String
            Dim SMTPpw As String

            SMTPhost = Data.Config.AsString(Configuration.ConfigItem.SMTPHost_118, Nothing)
            SMTPuser = Data.Config.AsString(Configuration.ConfigItem.SMTPLogin_119, Nothing)
            SMTPpw = Data.Config.AsString(Configuration.ConfigItem.SMTPPassword_120, Nothing)


            Using SMTPClient As New System.Net.Mail.SmtpClient(SMTPhost)
            'Set the Delivery Method
            SMTPClient.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network

            ' Credentials are attached only when an SMTP login is configured. Otherwise the client
            ' connects without authentication.
            SMTPClient.UseDefaultCredentials = False
            If SMTPuser = "" Then
                SMTPClient.Credentials = Nothing
            Else
                SMTPClient.Credentials = New System.Net.NetworkCredential(SMTPuser, SMTPpw)
            End If

            SMTPClient.Send(MailMessage)
            End Using
            End Using
        Catch ex As Exception
            ' Any failure, from a malformed address to an SMTP error, is shown to the user and not
            ' rethrown, so the click handler always returns normally.
            Utils.ExceptionBox("E-Mail Versand", ex)
        End Try

    End Sub

    Private Sub Senden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Senden.Click
        Call easymail(EMailVonAlias, EMailAn, EMailAnAlias, TBBetreff.Text, EMailBody.Text)
    End Sub

    Private Sub E_Mail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Closing during Load with Abort lets the caller detect that no recipient address was
        ' available.
        If EMailAn = "" Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub
End Class
