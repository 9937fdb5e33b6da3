' Shows a save dialog where the user picks a folder and file name, checks that name against the
' DLM_SldEdgeDoks table, and can keep the chosen folder as the configured default for its document
' type. The caller sets Filename, and optionally OriginalFolder and Connection, before the form
' loads. Load uses the extension recorded by the Filename setter to choose which configured
' directory the working-dir button offers. Each folder button carries its path in Tag, and
' MarkButton highlights the one matching the folder label. OK closes the form only when the
' database check clears it, and Closed may write the folder back to the configuration.
Imports FastFinderCommons
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Friend Class FileForm
#Region "Members: Abfrage, Spezielle Ordner, Neuer Pfad, Konstanten"
    ''' <summary>
    ''' Extension with .psm treated as .par and .pwd as .asm, so Load can pick one of three
    ''' directory config items.
    ''' </summary>
    Dim ExtType As String = Nothing
    ''' <summary>
    ''' Extension exactly as passed to the Filename setter; the getter appends it to a typed name
    ''' that has none.
    ''' </summary>
    Dim Type As String = Nothing
    Dim _Template As String = ""
#End Region

#Region "Members: Weitere"
    Private sConnection As SqlConnection
    Private sOriginalFolder As String = Nothing

#End Region

#Region "Properties"
    Public Property Filename() As String
        Get
            ' The getter changes the text box: if the user typed "Teil1" and Type is ".par", the
            ' text becomes "Teil1.par" and the result is the folder label combined with it.
            If Path.GetExtension(TextBoxFilename.Text) = "" Then TextBoxFilename.Text &= Type
            Return Path.Combine(LBLOrdner.Text, TextBoxFilename.Text)
        End Get
        Set(ByVal Value As String)
            Dim temppath As String
            Dim tempfile As String
            ' Example: "C:\Daten\Teil1.psm" gives folder label "C:\Daten", name "Teil1.psm", Type
            ' ".psm" and ExtType ".par".
            temppath = Path.GetDirectoryName(Value)
            tempfile = Path.GetFileName(Value)
            LBLOrdner.Text = temppath
            TextBoxFilename.Text = tempfile
            Type = Path.GetExtension(Value)

            ' Variable für korrekten listenzugriff
            ExtType = Type
            If ExtType = ".psm" Then ExtType = ".par"
            If ExtType = ".pwd" Then ExtType = ".asm"
        End Set
    End Property
    Public Property Template() As String
        Get
            Return _Template
        End Get
        Set(ByVal value As String)
            _Template = value
        End Set
    End Property

    Public ReadOnly Property MarkAsInWork() As Boolean
        Get
            Return CheckBoxInArbeit.Checked
        End Get
    End Property
    Public Property Connection() As SqlConnection
        Get
            Return sConnection
        End Get
        Set(ByVal Value As SqlConnection)
            sConnection = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be set before Load, which copies it into the button's Tag; MarkButton also compares the
    ''' folder label against it.
    ''' </summary>
    Public WriteOnly Property OriginalFolder() As String
        Set(ByVal value As String)
            sOriginalFolder = value
        End Set
    End Property
#End Region

#Region "Form: Dateinamenprüfung"
    Private Sub TextBoxFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFilename.TextChanged
        ButtonOK.Enabled = (TextBoxFilename.Text <> "")
        ' The database check is offered only when there is a name and Data.IsDataAvailable(False)
        ' reports data.
        ButtonCheckDB.Enabled = (TextBoxFilename.Text <> "") AndAlso Data.IsDataAvailable(False)
    End Sub
    Private Sub ButtonCheckDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCheckDB.Click
        CheckDB(True)
    End Sub
    ''' <summary>
    ''' Returns True when saving should be blocked, either because the name exists and the user
    ''' declined, or because an error occurred before the query gave a result; okMsg only controls
    ''' the "not found" message.
    ''' </summary>
    Private Function CheckDB(ByVal okMsg As Boolean) As Boolean
        Dim result As DialogResult

        Me.Cursor = Cursors.WaitCursor
        ' Left True if opening the connection or running the query throws, so ButtonOK_Click keeps
        ' the dialog open.
        CheckDB = True  'Voreinstellung: "Datei existiert" annehmen
        Try
            ' Opened only when needed, but Finally always closes it, so the connection is closed
            ' after every check.
            If Connection.State <> ConnectionState.Open Then Connection.Open()

            Dim cmd As New SqlCommand("SELECT DISTINCT Dateiname FROM DLM_SldEdgeDoks " & _
                "WHERE Dateiname = @Dateiname", Connection)
            ' Only the file name part is compared, so the same name in any other folder also
            ' counts as existing.
            cmd.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = Path.GetFileName(Filename)

            CheckDB = Not (cmd.ExecuteScalar Is Nothing)

            If CheckDB Then
                result = MsgBox("Es existiert bereits eine Datei mit diesem Dateinamen in der Datenbank." & vbCrLf & _
                    "Soll Die Datei trotzdem gespeichert werden?", MsgBoxStyle.Exclamation _
                    Or MsgBoxStyle.YesNo, "Dateiname existiert bereits")
                ' "Yes" (save anyway) yields False and lets OK proceed; "No" yields True and keeps
                ' the dialog open.
                CheckDB = (result = MsgBoxResult.No)
            ElseIf okMsg Then
                MsgBox("Es existiert keine Datei mit diesem Dateinamen in der Datenbank.", _
                    MsgBoxStyle.Information, "Dateiname existiert nicht")
            End If
        Catch ex As SqlException
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Catch ex As Exception
            Utils.ExceptionBox("", ex)
        Finally
            Me.Cursor = Cursors.Default
            Connection.Close()
        End Try
    End Function
#End Region

#Region "Form: Spezielle Ordner"
    Private Sub ButtonWatchFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWatchFolder.Click
        ' Tag holds the folder path assigned in Load; the three folder buttons share this pattern.
        LBLOrdner.Text = CType(sender, Button).Tag.ToString
        MarkButton()
    End Sub
    Private Sub ButtonWorkingDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonWorkingDir.Click
        LBLOrdner.Text = CType(sender, Button).Tag.ToString
        MarkButton()
    End Sub
    Private Sub ButtonOriginalFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOriginalFolder.Click
        LBLOrdner.Text = CType(sender, Button).Tag.ToString
        MarkButton()
    End Sub

    Private Sub ButtonOrdnerwahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOrdnerwahl.Click
        FolderBrowserDialog1.SelectedPath = LBLOrdner.Text
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBLOrdner.Text = FolderBrowserDialog1.SelectedPath
            MarkButton()
        End If
    End Sub
    ''' <summary>
    ''' Compares after lowercasing only, so "C:\Daten\" and "C:\Daten" do not match. Buttons without
    ''' a Tag are skipped.
    ''' </summary>
    Private Sub MarkButton()
        'Hintergrundfarbe der Buttons ändern, um den aktuellen Ordner zu markieren
        If Not ButtonOriginalFolder.Tag Is Nothing Then
            If (LBLOrdner.Text.ToLower = sOriginalFolder.ToLower) Then
                ButtonOriginalFolder.BackColor = Color.Thistle
            Else
                ButtonOriginalFolder.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        End If
        If Not ButtonWatchFolder.Tag Is Nothing Then
            If (LBLOrdner.Text.ToLower = ButtonWatchFolder.Tag.ToLower) Then
                ButtonWatchFolder.BackColor = Color.Thistle
            Else
                ButtonWatchFolder.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        End If
        If Not ButtonWorkingDir.Tag Is Nothing Then
            If (LBLOrdner.Text.ToLower = ButtonWorkingDir.Tag.ToLower) Then
                ButtonWorkingDir.BackColor = Color.Thistle
            Else
                ButtonWorkingDir.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        End If
    End Sub
#End Region

#Region "Events: Laden, Speichern"
    Private Sub FileForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A button whose Tag stays Nothing is hidden further down.
        ButtonOriginalFolder.Tag = sOriginalFolder
        If Data.IsDataAvailable Then
            ' Default Folder holen
            If Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.WorkingDirWatch) <> "" Then
                ButtonWatchFolder.Tag = Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.WorkingDirWatch)
            Else
                ButtonWatchFolder.Tag = Nothing
            End If
            ' Arbeitsverzeichnis holen
            ButtonWorkingDir.Tag = Nothing
            ' ".dft" maps to DirDraw, ".asm" to DirAsm and ".par" to DirPart; any other extension
            ' leaves the working-dir button hidden.
            If ExtType = ".dft" Then
                If Data.Config.IsSet(FastFinderCommons.Configuration.ConfigItem.DirDraw) Then ButtonWorkingDir.Tag = Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirDraw)
            End If
            If ExtType = ".asm" Then
                If Data.Config.IsSet(FastFinderCommons.Configuration.ConfigItem.DirAsm) Then ButtonWorkingDir.Tag = Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirAsm)
            End If
            If ExtType = ".par" Then
                If Data.Config.IsSet(FastFinderCommons.Configuration.ConfigItem.DirPart) Then ButtonWorkingDir.Tag = Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirPart)
            End If
        End If


        ButtonOriginalFolder.Visible = (ButtonOriginalFolder.Tag IsNot Nothing)
        ButtonWatchFolder.Visible = (ButtonWatchFolder.Tag IsNot Nothing)
        ButtonWorkingDir.Visible = (ButtonWorkingDir.Tag IsNot Nothing)

        ' Highlights the button matching the folder set through Filename.
        MarkButton()

    End Sub
    Private Sub FileForm_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closed runs for OK and Cancel alike, so a ticked default checkbox stores the folder
        ' either way. Reading Filename may also append the extension to the text box.
        If CheckBoxDefault.Checked Then
            ' The raw extension is tested here, grouped the same way as ExtType: .pwd with .asm
            ' and .psm with .par.
            If Path.GetExtension(Filename) = ".dft" Then
                Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirDraw) = Path.GetDirectoryName(Filename)
            ElseIf Path.GetExtension(Filename) = ".asm" Or Path.GetExtension(Filename) = ".pwd" Then
                Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirAsm) = Path.GetDirectoryName(Filename)
            ElseIf Path.GetExtension(Filename) = ".par" Or Path.GetExtension(Filename) = ".psm" Then
                Data.Config.AsString(FastFinderCommons.Configuration.ConfigItem.DirPart) = Path.GetDirectoryName(Filename)
            End If
        End If

    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Passes False, so no message appears when the name is free. DialogResult is set, which
        ' closes the modal form, only when CheckDB returns False.
        If Not CheckDB(False) Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub
#End Region
End Class
