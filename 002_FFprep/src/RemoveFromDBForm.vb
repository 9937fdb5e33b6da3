' Removes document records from the DLM_SldEdgeDoks table in three wizard steps: build a
' selection, delete it on the progress page, then show the result. The selection can come from
' picked files or folders, from database rows whose file no longer exists on disk, or from every
' row in the table. SelectedFiles, ErrorsList and SuccessCount are the state shared between pages.
' Execute must supply the connection and configuration before any page runs, because every query
' and delete uses them.
Imports System.Data.SqlClient
Imports System.IO
Imports FastFinderCommons
Imports FastFinderCommons.Configuration

Public Class RemoveFromDBForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        AddHandler Me.PageActive, AddressOf RemoveFromDBForm_PageActive
        AddHandler ButtonRetryErrors.Click, AddressOf ButtonRetryErrors_Click
    End Sub

    ''' <summary>
    ''' Set only by Execute; the selection queries and RemoveFile all run their commands on it.
    ''' </summary>
    Private conn As SqlConnection
    Private Config As ConfigClass
    ''' <summary>
    ''' Holds filename strings. Duplicates are kept, so a second delete of the same name affects
    ''' zero rows and is reported as an error.
    ''' </summary>
    Private SelectedFiles As New ArrayList
    ''' <summary>
    ''' Throttles label repaints in SelectedFilesChanged to about one per second.
    ''' </summary>
    Private LastSelectedFilesUpdate As Date

    ''' <summary>
    ''' Holds AddToDBForm.FileError entries from the last removal run; DoRemoveFiles rebuilds it and
    ''' the retry button reads it.
    ''' </summary>
    Private ErrorsList As New ArrayList
    Private SuccessCount As Integer

    ''' <summary>
    ''' The Finally clears the selection even if the wizard throws, so the next call starts empty.
    ''' </summary>
    Public Sub Execute(ByVal Config As ConfigClass, ByVal conn As SqlConnection)
        Me.conn = conn
        Me.Config = Config
        Try
            MyBase.Execute()
        Finally
            SelectedFiles.Clear()
        End Try
    End Sub

    Private Sub AddToSelection(ByVal Filename As String)
        Call SelectedFiles.Add(Filename)
    End Sub

    ''' <summary>
    ''' Next is allowed only when something is selected. The panel is repainted when it first
    ''' appears or when ForceUpdate is set; otherwise only the counter is repainted, at most once
    ''' per second.
    ''' </summary>
    Private Sub SelectedFilesChanged(Optional ByVal ForceUpdate As Boolean = False)
        LabelSelectedFilesCount.Text = SelectedFiles.Count
        If SelectedFiles.Count > 0 Then
            CanGoNext = True
            If PanelSelectedFiles.Visible = False OrElse ForceUpdate Then
                PanelSelectedFiles.Visible = True
                PanelSelectedFiles.Refresh()
            ElseIf LastSelectedFilesUpdate < Now.AddSeconds(-1) Then
                LabelSelectedFilesCount.Refresh()
                LastSelectedFilesUpdate = Now
            End If
        Else
            CanGoNext = False
            PanelSelectedFiles.Visible = False
        End If
    End Sub

#Region " SelectFiles page "

    Private Sub ButtonAddFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAddFile.Click
        ' Opens the file/folder menu just below the button's left edge.
        ContextMenu1.Show(ButtonAddFile, New Point(0, ButtonAddFile.Height))
    End Sub

    Private Sub ButtonAddDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAddDB.Click
        rbSelectedFiles.Checked = True
    End Sub

    Private Sub MI_SelectFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectFiles.Click
        With MainForm.OpenSolidEdgeFiles
            ' The dialog lives on MainForm, so the configured start path applies only while no
            ' directory has been set yet; later calls reuse the last one.
            If .InitialDirectory = "" Then .InitialDirectory = Config.AsString(ConfigItem.StartPath_SolidEdgeFiles, Nothing)

            If .ShowDialog(Me) = DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                Try
                    LastSelectedFilesUpdate = Now

                    For Each Filename As String In .FileNames
                        AddToSelection(Filename)
                    Next
                Catch ex As Exception
                    Utils.ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
                Finally
                    ' Runs in Finally so files added before an exception still appear in the
                    ' count.
                    SelectedFilesChanged(True)
                    Cursor = Cursors.Default
                End Try
            End If
        End With

        ' Switches to the manual-selection option even when the dialog was cancelled.
        rbSelectedFiles.Checked = True
    End Sub

    Private Sub MI_SelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectFolder.Click
        DoSelectFolders(False)
    End Sub

    Private Sub MI_SelectSubfolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectSubfolders.Click
        DoSelectFolders(True)
    End Sub

    Private Sub DoSelectFolders(ByVal IncludeSubFolders As Boolean)
        With MainForm.WatchFolderBrowser
            .RootFolder = Environment.SpecialFolder.MyComputer
            If .SelectedPath = "" Then .SelectedPath = Config.AsString(ConfigItem.StartPath_SolidEdgeFiles, Nothing)
            If IncludeSubFolders Then
                .Description = "Alle Solid Edge-Dateien im Ordner und seinen Unterordnern werden ausgewählt."
            Else
                .Description = "Alle Solid Edge-Dateien im Ordner werden ausgewählt."
            End If

            If .ShowDialog(Me) = DialogResult.OK Then
                Cursor = Cursors.WaitCursor
                Try
                    LastSelectedFilesUpdate = Now
                    AddFolderToSelection(.SelectedPath, IncludeSubFolders)
                Catch ex As Exception
                    Utils.ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
                Finally
                    SelectedFilesChanged(True)
                    Cursor = Cursors.Default
                End Try
            End If
        End With

        rbSelectedFiles.Checked = True
    End Sub

    ''' <summary>
    ''' Adds only files that AddToDBForm.IsSolidEdgeFile accepts, then recurses into subfolders when
    ''' asked. An exception stops the walk, but files already added stay selected.
    ''' </summary>
    Private Sub AddFolderToSelection(Path As String, IncludeSubFolders As Boolean)
        For Each Filename As String In Directory.GetFiles(Path)
            If AddToDBForm.IsSolidEdgeFile(Filename) Then AddToSelection(Filename)
        Next

        If IncludeSubFolders Then
            For Each Folder As String In Directory.GetDirectories(Path)
                AddFolderToSelection(Folder, IncludeSubFolders)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selection with every non-null database filename that File.Exists reports as
    ''' missing.
    ''' </summary>
    Private Sub rbPurifyDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPurifyDB.CheckedChanged
        If rbPurifyDB.Checked Then
            Cursor = Cursors.WaitCursor
            Try
                SelectedFiles.Clear()

                Dim SQLCommand As New SqlCommand("SELECT Filename from DLM_SldEdgeDoks", conn)

                Dim Reader As SqlDataReader = SQLCommand.ExecuteReader
                Try
                    Do While Reader.Read
                        If Not IsDBNull(Reader(0)) AndAlso Not File.Exists(Reader(0)) Then AddToSelection(Reader(0))
                    Loop
                Finally
                    Reader.Close()
                End Try

            Catch ex As Exception
                Utils.ExceptionBox("Fehler beim bestimmen der zu entfernenden Dateien.", ex)
            Finally
                Cursor = Cursors.Default
            End Try

            ' Runs after a failure too, so the page reflects whatever was read before the error.
            SelectedFilesChanged(True)

            If SelectedFiles.Count = 0 Then
                MsgBox("Alle Dokumente in der Datenbank sind im Verzeichnis vorhanden.", MsgBoxStyle.Information, "Alle Dokumente vorhanden")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selection with every non-null filename in the table.
    ''' </summary>
    Private Sub rbCleanDB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCleanDB.CheckedChanged
        If rbCleanDB.Checked Then
            Cursor = Cursors.WaitCursor
            Try
                SelectedFiles.Clear()

                Dim SQLCommand As New SqlCommand("SELECT Filename from DLM_SldEdgeDoks", conn)

                Dim Reader As SqlDataReader = SQLCommand.ExecuteReader
                Try
                    Do While Reader.Read
                        If Not IsDBNull(Reader(0)) Then AddToSelection(Reader(0))
                    Loop
                Finally
                    Reader.Close()
                End Try

            Catch ex As Exception
                Utils.ExceptionBox("Fehler beim bestimmen der zu entfernenden Dateien.", ex)
            Finally
                Cursor = Cursors.Default
            End Try

            SelectedFilesChanged(True)

            If SelectedFiles.Count = 0 Then
                MsgBox("Keine Dokumente in der Datenbank vorhanden.", MsgBoxStyle.Information, "Keine Dokumente vorhanden")
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' SelectedFilesForm receives the live list, so the counter is refreshed afterwards to show
        ' any change made there.
        Dim Form As New SelectedFilesForm

        Call Form.Execute(SelectedFiles, Config.AsString(ConfigItem.StartPath_SolidEdgeFiles, Nothing))

        SelectedFilesChanged(False)
    End Sub

#End Region

    ''' <summary>
    ''' Entering the selection page forward clears all three options, but not SelectedFiles, since
    ''' the CheckedChanged handlers act only when an option becomes checked.
    ''' </summary>
    Private Sub RemoveFromDBForm_PreparePage(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage, ByVal IsForward As Boolean) Handles Me.PreparePage
        If Page Is PageSelectFiles Then
            If IsForward Then
                rbSelectedFiles.Checked = False
                rbPurifyDB.Checked = False
                rbCleanDB.Checked = False
            End If

            SelectedFilesChanged(False)
        ElseIf Page Is PageProgress Then
            LabelFilename.Text = ""
            ProgressBar1.Value = 0
        ElseIf Page Is PageSuccess Then
            ' Shows the totals of the last run; viewing and retrying errors are enabled only when
            ' something failed.
            LabelSuccessFiles.Text = SuccessCount
            LabelFailedFiles.Text = ErrorsList.Count
            ButtonSeeErrors.Enabled = ErrorsList.Count > 0
            ButtonRetryErrors.Enabled = ErrorsList.Count > 0
        End If
    End Sub

    ''' <summary>
    ''' Back from the result page skips the progress page, which would otherwise start another
    ''' removal on activation.
    ''' </summary>
    Protected Overrides Function GetPreviousPage() As System.Windows.Forms.Control
        If Me.CurrentPage(True) Is PageSuccess Then
            Return PageSelectFiles
        Else
            Return MyBase.GetPreviousPage()
        End If
    End Function

    ''' <summary>
    ''' The progress page removes the selected files as soon as it shows and then moves on to the
    ''' result page by itself.
    ''' </summary>
    Private Sub RemoveFromDBForm_PageActive(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage)
        If Page Is PageProgress Then
            Try
                DoRemoveFiles()
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahmefehler beim Entfernen der Dateien.", ex)
            End Try
            ' Reached even after an exception, so the counts of the files processed so far are
            ' shown.
            CurrentPage = PageSuccess
        End If
    End Sub

    ''' <summary>
    ''' The files that failed become the selection again and run through the progress page once
    ''' more; DoRemoveFiles empties the error list before it starts.
    ''' </summary>
    Private Sub ButtonRetryErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each ErrorFile As AddToDBForm.FileError In ErrorsList
            AddToSelection(ErrorFile.Filename)
        Next
        CurrentPage = PageProgress
    End Sub

    Private Sub DoRemoveFiles()
        ' The maximum equals the selection size, so the bar is full after the last file.
        ProgressBar1.Maximum = SelectedFiles.Count

        Cursor = Cursors.WaitCursor
        SuccessCount = 0
        ErrorsList.Clear()

        Try
            For Each Filename As String In SelectedFiles
                LabelFilename.Text = Filename
                ' Explicit repaints are needed because the loop runs on the UI thread.
                LabelFilename.Refresh()
                ProgressBar1.Refresh()

                ' Example: 5 selected files, 2 not in the table, gives SuccessCount 3 and two
                ' entries in ErrorsList.
                Dim Error_ As String = RemoveFile(Filename)

                If Error_ IsNot Nothing Then
                    ErrorsList.Add(New AddToDBForm.FileError(Filename, Error_))
                Else
                    SuccessCount += 1
                End If

                ProgressBar1.Value += 1
            Next

            ' Cleared only after the whole loop; if it throws, the selection remains for a retry.
            SelectedFiles.Clear()
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing on success, otherwise the text shown in the error list. The filename is
    ''' passed as a parameter, not spliced into the SQL.
    ''' </summary>
    Private Function RemoveFile(Filename As String) As String
        Dim Command As New SqlCommand("DELETE FROM DLM_SldEdgeDoks WHERE Filename = @Filename", conn)
        Command.Parameters.AddWithValue("@Filename", Filename)
        Try
            ' Zero affected rows means no record had that name. Several rows sharing the name are
            ' all deleted and count as one success.
            If Command.ExecuteNonQuery = 0 Then
                Return "Dokument ist nicht in der Datenbank enthalten"
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Sub ButtonSeeErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSeeErrors.Click
        Dim form As New SelectedFilesErrorsForm
        ' The retry button stays hidden here, because retrying is offered on the result page
        ' itself.
        form.ShowRetryButton = False
        Dim temp As ArrayList = form.Execute(ErrorsList, Config.AsString(ConfigItem.StartPath_SolidEdgeFiles, Nothing))

    End Sub

End Class
