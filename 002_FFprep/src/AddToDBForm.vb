' Collects Solid Edge documents into a selection, copying or moving them into the watched folder
' first when asked, and then writes each document's file properties and links into SQL tables.
' Execute has to run first: it loads the configuration whose watched folder is read by the
' selection, import and folder-level code. On the selection page every candidate passes through
' AddToSelection, which fills SelectedFilesList or SelectedFilesErrorList. Showing the progress
' page starts StartAddFiles, which passes each selected file through TryAddFileToDB,
' AddSldEdgeDoks and InsertLinksInDB and fills AddedFiles and AddErrorFiles. The result page shows
' those counts and can feed the failed files back through the progress page.
Imports FastFinderCommons.DLM
Imports FastFinderCommons.Configuration
Imports FastFinderCommons.Utils

Public Class AddToDBForm
    Inherits WizardForm

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie custom Code nach dem Aufruf von InitializeComponent hinzu
        AddHandler PageActive, AddressOf AddToDBForm_PageActive
        ' Both handlers are attached by AddHandler; PageActive drives the add run, and the retry
        ' button puts failed files back into the selection.
        AddHandler ButtonRetryErrors.Click, AddressOf ButtonRetryErrors_Click
    End Sub

    ''' <summary>
    ''' Settings for the global user, filled by Execute; WatchFolder decides which files count as
    ''' inside the watched tree, and the part-name and revision items steer how properties and names
    ''' are read.
    ''' </summary>
    Dim Config As New FastFinderCommons.Configuration.ConfigClass
    ''' <summary>
    ''' Connection taken from the DLM object in Execute; every SQL command below runs on it, so it
    ''' has to be open before the progress page starts.
    ''' </summary>
    Dim conn As SqlClient.SqlConnection
    Dim DLM As FastFinderCommons.DLM

    ''' <summary>
    ''' Stores the DLM object and its connection, loads the configuration and puts the watched
    ''' folder into the label, whose designer text serves as a format string with a {0} placeholder.
    ''' Returns whatever the base wizard's Execute returns.
    ''' </summary>
    Public Function Execute(ByVal DLM As FastFinderCommons.DLM) As Boolean
        conn = DLM.sqlConnection
        Me.DLM = DLM
        Config.Load(conn, ConfigClass.GlobalUser)

        LabelWatchFolder.Text = String.Format(LabelWatchFolder.Text, Config.AsString(ConfigItem.WatchFolder))

        Execute = MyBase.Execute()
    End Function

    ''' <summary>
    ''' Going back from any page leads to the file selection page.
    ''' </summary>
    Protected Overrides Function GetPreviousPage() As System.Windows.Forms.Control
        Return PageSelectFiles
    End Function

    ''' <summary>
    ''' Resets each page as it is entered: the selection page recounts the selection, the progress
    ''' page clears its labels and locks both navigation buttons so the run cannot be left midway,
    ''' and the result page shows the counts and the preview message.
    ''' </summary>
    Private Sub AddToDBForm_PreparePage(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage, ByVal IsForward As Boolean) Handles Me.PreparePage
        If Page Is PageSelectFiles Then
            SelectedFilesChanged()
        ElseIf Page Is PageProgress Then
            LabelFileName.Text = ""
            LabelTimeRemaining.Text = ""
            LabelAddedFiles.Text = ""
            LabelNotAddedFiles.Text = ""

            CanGoNext = False
            CanGoPrevious = False
        ElseIf Page Is PageSuccess Then

            AddedFilesChanged()

            ' PreviewsCreatedCount starts at -1, meaning no preview run took place; the preview
            ' label is then left empty rather than reporting success.
            If PreviewsCreatedCount >= 0 Then
                If PreviewsErrors.Count > 0 Then
                    LabelPreviewResults.Text = String.Format("Für {0} Dokumente konnte kein Preview erstellt werden.", PreviewsErrors.Count)
                Else
                    LabelPreviewResults.Text = "Für alle Dokumente wurde erfolgreich ein Preview erstellt."
                End If
            Else
                LabelPreviewResults.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The progress page adds the selected files as soon as it shows and then moves on to the
    ''' result page by itself.
    ''' </summary>
    Private Sub AddToDBForm_PageActive(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage)
        If Page Is PageProgress Then
            Try
                StartAddFiles()
            Catch ex As Exception
                ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
            End Try
            ' The switch happens even when StartAddFiles threw or left early, so the result page
            ' follows the progress page and shows whatever counts exist.
            CurrentPage = PageSuccess
        End If
    End Sub

    ''' <summary>
    ''' The files that failed become the selection again and run through the progress page once
    ''' more; StartAddFiles empties the result lists before it starts.
    ''' </summary>
    Private Sub ButtonRetryErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each ErrorFile As FileError In AddErrorFiles
            SelectedFilesList.Add(ErrorFile.Filename)
        Next
        CurrentPage = PageProgress
    End Sub

#Region " Dateien auswählen "

    ''' <summary>
    ''' Opens the menu just below the button; its items choose between single files, one folder or a
    ''' folder with its subfolders.
    ''' </summary>
    Private Sub ButtonAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddFiles.Click
        ContextMenu1.Show(ButtonAddFiles, New Point(0, ButtonAddFiles.Height))
    End Sub

    ''' <summary>
    ''' Adds files picked in the main form's shared open dialog. Files inside the watched folder are
    ''' added directly; the first file outside it triggers one copy-or-move question and a target
    ''' folder, and that answer is reused for every later outside file of the same pick.
    ''' </summary>
    Private Sub MI_SelectFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectFiles.Click
        ' The dialog keeps its last folder between calls; only on first use does it start in the
        ' watched folder.
        If MainForm.OpenSolidEdgeFiles.InitialDirectory = "" Then
            MainForm.OpenSolidEdgeFiles.InitialDirectory = Config.AsString(ConfigItem.WatchFolder)
        End If

        If MainForm.OpenSolidEdgeFiles.ShowDialog(Me) = DialogResult.OK Then
            Cursor = Cursors.WaitCursor
            Try
                ' Setting the timestamp to now makes the throttled refresh inside AddToSelection
                ' skip updates during the first second; the forced refresh in Finally then shows
                ' the final counts.
                SelectionLastRefresh = Now
                ' The previous answer is dropped so an earlier pick does not carry its target
                ' over; the form fields are passed ByRef below, so the new answer stays for later
                ' retries from the selection errors dialog.
                TargetPathForImport = Nothing
                Me.ImportMethod = IMethod.Copy

                For Each Filename As String In MainForm.OpenSolidEdgeFiles.FileNames
                    If Not Filename.StartsWith(Config.AsString(ConfigItem.WatchFolder)) Then
                        ' Cancelling the question leaves the loop through Exit For, so files later
                        ' in the list are not added either, even those inside the watched folder.
                        If TargetPathForImport Is Nothing Then If Not AskForImportPathAndMethod(TargetPathForImport, ImportMethod) Then Exit For
                    End If

                    AddToSelection(Filename, TargetPathForImport, ImportMethod)
                Next

            Catch ex As Exception
                ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
            Finally
                SelectedFilesChanged(True)

                Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Adds the Solid Edge files of one folder without its subfolders.
    ''' </summary>
    Private Sub MI_SelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectFolder.Click
        DoSelectFolders(False)
    End Sub

    ''' <summary>
    ''' Adds the Solid Edge files of one folder and all folders below it.
    ''' </summary>
    Private Sub MI_SelectSubfolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MI_SelectSubfolders.Click
        DoSelectFolders(True)
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder and adds every Solid Edge file in it, recursively when
    ''' IncludeSubFolders is set. When the folder lies outside the watched folder, the copy-or-move
    ''' question is asked once for the whole tree.
    ''' </summary>
    Private Sub DoSelectFolders(ByVal IncludeSubFolders As Boolean)

        ' The folder browser belongs to the main form, so its last path survives between calls; it
        ' starts at the watched folder only while empty.
        With MainForm.WatchFolderBrowser
            .RootFolder = Environment.SpecialFolder.MyComputer

            If .SelectedPath = "" Then
                .SelectedPath = Config.AsString(ConfigItem.WatchFolder)
            End If

            If IncludeSubFolders Then
                .Description = "Alle Solid Edge-Dateien im Ordner und seinen Unterordnern werden ausgewählt."
            Else
                .Description = "Alle Solid Edge-Dateien im Ordner werden ausgewählt."
            End If

            If .ShowDialog(Me) = DialogResult.OK Then
                Dim Path As String

                Cursor = Cursors.WaitCursor
                Try
                    TargetPathForImport = Nothing
                    Me.ImportMethod = IMethod.Copy
                    SelectionLastRefresh = Now

                    Path = .SelectedPath

                    If Not Path.StartsWith(Config.AsString(ConfigItem.WatchFolder)) Then
                        ' Exit Sub inside Try still runs the Finally block, so the counts are
                        ' refreshed and the cursor restored on cancel too.
                        If Not AskForImportPathAndMethod(TargetPathForImport, ImportMethod) Then Exit Sub
                    End If

                    AddFolderToSelection(Path, IncludeSubFolders, TargetPathForImport, ImportMethod)
                Catch ex As Exception
                    ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
                Finally
                    SelectedFilesChanged(True)

                    Cursor = Cursors.Default
                End Try
            End If
        End With
    End Sub


    ''' <summary>
    ''' Yes means copy and No means move; any other answer leaves through Exit Function, which
    ''' returns the default False and leaves both ByRef arguments untouched. After a choice the
    ''' target folder is asked, starting at the watched folder. If that dialog closes without OK,
    ''' the target keeps the value passed in, which the callers have just set to Nothing, so the
    ''' files end up listed as outside the watched folder while True is still returned.
    ''' </summary>
    Private Function AskForImportPathAndMethod(ByRef TargetPathForImport As String, ByRef ImportMethod As IMethod) As Boolean
        Dim Result As DialogResult
        Dim FolderDialog As FolderBrowserDialog

        Result = MessageBox.Show("Kopieren = Ja, Verschieben = Nein, sonst Abbruch", "Auswahl Aktion für Dateien", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If Result = DialogResult.Yes Then
            ImportMethod = IMethod.Copy
        ElseIf Result = DialogResult.No Then
            ImportMethod = IMethod.Move
        Else
            Exit Function
        End If

        FolderDialog = New FolderBrowserDialog
        With FolderDialog
            .Description = "Bitte jetzt den Zielordner auswählen!"
            .RootFolder = Environment.SpecialFolder.MyComputer
            .SelectedPath = Config.AsString(ConfigItem.WatchFolder)

            If .ShowDialog(Me) = DialogResult.OK Then
                TargetPathForImport = .SelectedPath
            End If
        End With

        ' A fresh dialog is made on each call, so it is disposed once its path has been read.
        FolderDialog.Dispose()

        Return True
    End Function


    ''' <summary>
    ''' Decides by extension, ignoring case, whether a name is one of the five Solid Edge document
    ''' types. A file part beginning with '~' is rejected even with a matching extension, so
    ''' '~Welle.par' gives False. A name without an extension yields an empty string and falls to
    ''' Case Else.
    ''' </summary>
    Public Shared Function IsSolidEdgeFile(ByVal Filename As String) As Boolean
        Select Case IO.Path.GetExtension(Filename).ToLower
            Case ".par", ".psm", ".pwd", ".asm", ".dft"
                If IO.Path.GetFileName(Filename).StartsWith("~") Then
                    IsSolidEdgeFile = False
                Else
                    IsSolidEdgeFile = True
                End If
            Case Else
                IsSolidEdgeFile = False
        End Select
    End Function

    ''' <summary>
    ''' Adds the matching files of one folder, then recurses into each subfolder when asked. The
    ''' import target mirrors the tree: with target D:\Ziel, files from subfolder Proj go to
    ''' D:\Ziel\Proj and those from Proj\Teil to D:\Ziel\Proj\Teil. With no target, Nothing is
    ''' passed down, so outside files are only recorded as errors. An exception from GetFiles or
    ''' GetDirectories is not caught here and ends the whole walk in the caller's handler, keeping
    ''' what was added so far.
    ''' </summary>
    Private Sub AddFolderToSelection(ByVal Path As String, ByVal IncludeSubFolders As Boolean, ByVal TargetPathForImport As String, ByVal ImportMethod As IMethod)
        For Each Filename As String In IO.Directory.GetFiles(Path)
            If IsSolidEdgeFile(Filename) Then AddToSelection(Filename, TargetPathForImport, ImportMethod)
        Next

        If IncludeSubFolders Then
            For Each Pathname As String In IO.Directory.GetDirectories(Path)
                Dim newTargetPathForImport As String = Nothing

                If Not TargetPathForImport Is Nothing Then
                    Dim PartPath As String

                    PartPath = IO.Path.GetFileName(Pathname)

                    newTargetPathForImport = IO.Path.Combine(TargetPathForImport, PartPath)
                End If

                AddFolderToSelection(Pathname, IncludeSubFolders, newTargetPathForImport, ImportMethod)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Whether files from outside the watched folder are copied or moved into the target.
    ''' </summary>
    Private Enum IMethod
        Copy
        Move
    End Enum

    ''' <summary>
    ''' Puts a file into the target folder under its own name and returns the new path. The folder
    ''' is created when needed, and a file of the same name and its .cfg sibling are deleted first,
    ''' since File.Copy and File.Move as called here fail when the destination exists. For
    ''' assemblies the .cfg beside the source is taken along; if it is missing, the exception
    ''' reaches AddToSelection after the main file has already been copied or moved.
    ''' </summary>
    Private Function ImportFile(ByVal Filename As String, ByVal TargetPathForImport As String, ByVal ImportMethod As IMethod) As String
        Dim NewFilename As String

        NewFilename = IO.Path.Combine(TargetPathForImport, IO.Path.GetFileName(Filename))
        IO.Directory.CreateDirectory(TargetPathForImport)

        Select Case ImportMethod
            Case IMethod.Copy
                IO.File.Delete(NewFilename)
                IO.File.Delete(IO.Path.ChangeExtension(NewFilename, ".cfg"))
                IO.File.Copy(Filename, NewFilename)

                If Filename.ToLower.EndsWith(".asm") Then
                    IO.File.Copy(IO.Path.ChangeExtension(Filename, ".cfg"), IO.Path.ChangeExtension(NewFilename, ".cfg"))
                End If
            Case IMethod.Move
                IO.File.Delete(NewFilename)
                IO.File.Delete(IO.Path.ChangeExtension(NewFilename, ".cfg"))
                IO.File.Move(Filename, NewFilename)

                If Filename.ToLower.EndsWith(".asm") Then
                    IO.File.Move(IO.Path.ChangeExtension(Filename, ".cfg"), IO.Path.ChangeExtension(NewFilename, ".cfg"))
                End If
        End Select

        Return NewFilename
    End Function

    ''' <summary>
    ''' Sorts one candidate into the selection or the error list, checking existence first, then
    ''' location under the watched folder with a case-sensitive StartsWith, then file type. An
    ''' outside file with a target is imported and the new path checked again with Nothing as
    ''' target, so a target that itself lies outside the watched folder yields an error entry. Any
    ''' exception becomes an error entry with its message. There is no duplicate check, so a file
    ''' picked twice is listed twice.
    ''' </summary>
    Private Sub AddToSelection(ByVal Filename As String, ByVal TargetPathForImport As String, ByVal ImportMethod As IMethod)

        Try
            If Not IO.File.Exists(Filename) Then
                SelectedFilesErrorList.Add(New FileError(Filename, "Datei existiert nicht"))
            ElseIf Not Filename.StartsWith(Config.AsString(ConfigItem.WatchFolder)) Then
                If TargetPathForImport Is Nothing Then
                    SelectedFilesErrorList.Add(New FileError(Filename, "Datei ist außerhalb des überwachten Verzeichnis"))
                Else
                    Dim NewFilename As String

                    NewFilename = ImportFile(Filename, TargetPathForImport, ImportMethod)

                    AddToSelection(NewFilename, Nothing, ImportMethod)
                End If
            ElseIf Not IsSolidEdgeFile(Filename) Then
                SelectedFilesErrorList.Add(New FileError(Filename, "Datei ist keine Solid Edge Datei"))
            Else
                SelectedFilesList.Add(Filename)
            End If
        Catch ex As Exception
            SelectedFilesErrorList.Add(New FileError(Filename, ex.Message))
        End Try

        ' Not forced, so the counters change at most once per second during long folder walks.
        SelectedFilesChanged(False)
    End Sub

#End Region


    ''' <summary>
    ''' Current selection as plain path strings, worked through and cleared by StartAddFiles.
    ''' </summary>
    Dim SelectedFilesList As New ArrayList
    ''' <summary>
    ''' FileError entries for candidates rejected during selection.
    ''' </summary>
    Dim SelectedFilesErrorList As New ArrayList
    ''' <summary>
    ''' Last copy-or-move answer; kept so files retried from the selection errors dialog use the
    ''' same target and method.
    ''' </summary>
    Dim TargetPathForImport As String
    Dim ImportMethod As IMethod
    ''' <summary>
    ''' Time of the last counter refresh, read by SelectedFilesChanged to throttle updates.
    ''' </summary>
    Dim SelectionLastRefresh As DateTime


    ''' <summary>
    ''' Turns a UNC path into a drive-letter path when a mapped drive's share name is a prefix of
    ''' it; with drive P mapped to \\srv\daten, \\srv\daten\a.par becomes P:\a.par. The prefix test
    ''' is case-sensitive and the first matching drive wins. Local paths and unmatched UNC paths
    ''' come back unchanged.
    ''' </summary>
    Private Function Config_LocalName(ByVal Filename As String) As String
        If Filename.StartsWith("\\") Then
            Dim FSO As New Scripting.FileSystemObject

            For Each Drive As Scripting.Drive In FSO.Drives
                If Not String.IsNullOrEmpty(Drive.ShareName) AndAlso Filename.StartsWith(Drive.ShareName) Then
                    Return Drive.DriveLetter & ":" & Filename.Substring(Drive.ShareName.Length)
                End If
            Next
        End If

        Return Filename
    End Function
    ''' <summary>
    ''' Cuts a linked document's name at its last '!', keeping the part before it. The arithmetic
    ''' leaves x equal to the position of '!', so 'D:\a\b.asm!Master' becomes 'D:\a\b.asm'. A name
    ''' without '!', or whose only '!' is its first character, comes back unchanged, as does any
    ''' name when an exception occurs.
    ''' </summary>
    Private Shared Function DeleteMaster(ByVal sfilename As String) As String
        'Löscht den Master Teil aus dem Namen des Dokuments
        'und liefert das Inventor Dokument welches verknüft ist.
        Try
            Dim iPosition As Integer = 0

            Try
                iPosition = sfilename.LastIndexOf("!")
            Catch ex As Exception
                iPosition = 0
                Return sfilename
            End Try

            If iPosition > 0 Then
                Dim x As Integer = sfilename.Length
                x = x - (x - iPosition)

                sfilename = sfilename.Substring(0, x)
                Return sfilename
            Else
                'Inv File
                Return sfilename
            End If

        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            Return sfilename
        End Try
    End Function

#Region " Preview Seite "

#End Region

    ''' <summary>
    ''' Updates navigation and counters from both selection lists. Calls that are not forced are
    ''' skipped while the last refresh is less than one second old; forced calls always run. Next is
    ''' enabled only when at least one file is selected. Refresh repaints the labels at once,
    ''' because this often runs inside a busy loop that keeps the message loop from painting.
    ''' </summary>
    Private Sub SelectedFilesChanged(Optional ByVal ForceRefresh As Boolean = True)
        If Not ForceRefresh AndAlso SelectionLastRefresh >= Now.AddSeconds(-1) Then Exit Sub

        SelectionLastRefresh = Now

        CanGoNext = (SelectedFilesList.Count > 0)
        ButtonShowSelection.Enabled = (SelectedFilesList.Count > 0)
        ButtonShowSelectionErrors.Enabled = (SelectedFilesErrorList.Count > 0)

        LabelSelectedFiles.Text = SelectedFilesList.Count.ToString
        LabelNotSelectedFiles.Text = SelectedFilesErrorList.Count.ToString

        LabelSelectedFiles.Refresh()
        LabelNotSelectedFiles.Refresh()
    End Sub

    ''' <summary>
    ''' The ArrayList is a reference type, so the dialog gets the form's own list; the forced
    ''' refresh then shows the count after any changes made there.
    ''' </summary>
    Private Sub ButtonShowSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowSelection.Click
        Dim SelectionForm As New SelectedFilesForm
        SelectionForm.Execute(SelectedFilesList, Config.AsString(ConfigItem.WatchFolder))
        SelectedFilesChanged(True)
    End Sub

    ''' <summary>
    ''' The errors dialog returns the files to try again, or Nothing. Retried files go through
    ''' AddToSelection with the stored import answer, so outside files are imported to the same
    ''' target as before.
    ''' </summary>
    Private Sub ButtonShowSelectionErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowSelectionErrors.Click
        Dim ErrorsForm As New SelectedFilesErrorsForm
        Dim FilesToRetry As ArrayList = ErrorsForm.Execute(SelectedFilesErrorList, Config.AsString(ConfigItem.WatchFolder))

        If Not FilesToRetry Is Nothing Then
            Cursor = Cursors.WaitCursor

            Try
                SelectionLastRefresh = Now
                For Each Filename As String In FilesToRetry
                    AddToSelection(Filename, TargetPathForImport, ImportMethod)
                Next
            Catch ex As Exception
                ExceptionBox("Unerwarteter Ausnahmefehler beim Hinzufügen der Dateien.", ex)
            Finally
                Cursor = Cursors.Default
            End Try
        End If

        SelectedFilesChanged(True)
    End Sub

#Region " Fortschritt "
    ''' <summary>
    ''' Runs the add over the whole selection. The RevisionManager COM object is created first; if
    ''' that fails, a message is shown and nothing else changes, not even the result lists. Each
    ''' file then goes to TryAddFileToDB, where a Nothing result counts as added and a text as an
    ''' error. The bar's maximum is one more than the file count, and that last step is taken after
    ''' the loop.
    ''' </summary>
    Private Sub StartAddFiles()
        Dim GuidDok As Guid

        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = SelectedFilesList.Count + 1


        Dim oRevManager As RevisionManager.Application
        Dim DateStarted As DateTime = Now

        LabelAddedFiles.Text = "0"
        LabelNotAddedFiles.Text = "0"

        LabelFileName.Text = "Erstelle SolidEdge.FileProperties-Objekt..."

        LabelFileName.Refresh()

        Cursor = Cursors.AppStarting

        LabelFileName.Text = "Erstelle RevisionManager.Application-Objekt..."
        LabelFileName.Refresh()

        Try
            oRevManager = New RevisionManager.Application

        Catch ex As Exception
            MsgBox(String.Format("Das COM-Objekt 'RevisionManager.Application' konnte nicht erstellt werden. {1}Meldung:{1} {0}{1}{1}Möglicherweise ist Solid Edge nicht richtig installiert, oder der Revisionmanager nicht geladen. Es können keine Dokumente zur Datenbank hinzugefügt werden.", ex.Message, System.Environment.NewLine), MsgBoxStyle.Critical, "Fataler Fehler")
            Exit Sub
        End Try

        Cursor = Cursors.WaitCursor

        ' Cleared only once the COM object exists, so the previous results survive a failed start.
        AddErrorFiles.Clear()
        AddedFiles.Clear()
        Try
            For Each strFilesource As String In SelectedFilesList

                Dim err As String

                LabelFileName.Text = strFilesource
                ' Estimated before this file is processed, from the time so far and the bar
                ' position; empty on the first file while the bar is at zero.
                LabelTimeRemaining.Text = TimeRemainingString(DateStarted, ProgressBar1)

                ' GuidDok is ByRef and comes back as the existing ID for a re-added file or as a
                ' new one; it is stored with the success entry.
                err = TryAddFileToDB(strFilesource, conn, oRevManager, GuidDok)

                If Not err Is Nothing Then
                    AddErrorFiles.Add(New FileError(strFilesource, err))
                    LabelNotAddedFiles.Text = AddErrorFiles.Count.ToString
                Else
                    AddedFiles.Add(New FileSuccess(strFilesource, GuidDok))
                    LabelAddedFiles.Text = AddedFiles.Count.ToString
                End If

                ProgressBar1.PerformStep()
                ' Repaints the whole form, since the loop holds the UI thread and the labels would
                ' otherwise not update.
                Refresh()
            Next

            ' Cleared only after the loop ends; if an exception leaves the loop, the selection
            ' stays as it was while Finally still runs.
            SelectedFilesList.Clear()

            ' Quitting the application, dropping the reference and forcing collection and
            ' finalizers releases the COM object now instead of at some later collection.
            oRevManager.Quit()
            oRevManager = Nothing

            GC.Collect()
            GC.WaitForPendingFinalizers()
        Finally
            Try
                ' The revision mark is set only when at least one file went in.
                If AddedFiles.Count > 0 Then DLM.SetRevision(Now)
            Catch ex As Exception
                ' Sollte das nicht klappen, dann dann wirds auch kein Revision gewesen sein... (User reset, fehlende recht uvm.)
            End Try

            Cursor = Cursors.Default
        End Try

        ProgressBar1.PerformStep()

        LabelTimeRemaining.Text = ""
        LabelTimeRemaining.Invalidate()
    End Sub

    ''' <summary>
    ''' Extrapolates the remaining time linearly: elapsed ticks times (Maximum / Value - 1), the
    ''' factor rounded to a whole number by CLng. With 30 seconds elapsed, Maximum 11 and Value 5,
    ''' 11 / 5 - 1 = 1.2 rounds to 1, giving '30 Sekunden'. With Value 0 nothing can be estimated
    ''' and an empty string is returned.
    ''' </summary>
    Public Shared Function TimeRemainingString(ByVal StartTime As DateTime, ByVal ProgressBar As ProgressBar) As String
        If ProgressBar.Value <> 0 Then
            Dim ticks As Long
            ticks = Now.Subtract(StartTime).Ticks * CLng(ProgressBar.Maximum / ProgressBar.Value - 1)
            Dim S As New TimeSpan(ticks)
            Return TimeSpanToString(S)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Shows the largest non-zero unit with the one below it: 1 day 3 hours gives '1 Tage 3
    ''' Stunden', 4 minutes 7 seconds gives '4 Minuten 7 Sekunden'; under a minute only whole
    ''' seconds appear.
    ''' </summary>
    Public Shared Function TimeSpanToString(ByVal T As TimeSpan) As String
        If T.Days > 0 Then
            Return String.Format("{0} Tage {1} Stunden", T.Days, T.Hours)
        ElseIf T.Hours > 0 Then
            Return String.Format("{0} Stunden {1} Minuten", T.Hours, T.Minutes)
        ElseIf T.Minutes > 0 Then
            Return String.Format("{0} Minuten {1} Sekunden", T.Minutes, T.Seconds)
        Else
            Return String.Format("{0} Sekunden", T.Seconds)
        End If
    End Function


    ''' <summary>
    ''' Returns Nothing on success or an error text. A file already in the table is skipped with a
    ''' message when its entry is not older than the file; an older entry is deleted and the
    ''' document is added again under its old ID. A file not yet in the table gets a new ID. Any
    ''' exception is returned as text with its message.
    ''' </summary>
    Private Function TryAddFileToDB(ByVal Filename As String, ByVal conn As SqlClient.SqlConnection, ByVal oRevManager As RevisionManager.Application, ByRef GuidDok As Guid) As String
        Dim DokUptodate As Boolean

        Try
            If CheckLastUpdate(conn, Filename, GuidDok, DokUptodate) Then
                If Not DokUptodate Then
                    DeleteDokFromDB(conn, Filename)
                Else
                    Return "Dokument existiert bereits in der Datenbank und ist auf neuestem Stand"
                End If
            Else
                GuidDok = Guid.NewGuid()
            End If

            TryAddFileToDB = AddSldEdgeDoks(conn, Filename, GuidDok, oRevManager)

        Catch ex As Exception
            TryAddFileToDB = String.Format("Unerwarteter Ausnahmefehler: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a custom property by its exact, case-sensitive name and returns its value as
    ''' trimmed text, or an empty string when absent.
    ''' </summary>
    Private Function GetCustomPropertyString(ByVal CustomProperties As Dictionary(Of String, SEFileProperty), ByVal Name As String) As String
        If CustomProperties.ContainsKey(Name) Then
            Return CustomProperties(Name).Value.ToString.Trim
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Holds a custom property's name, value and ID as read from the file. As a structure it is
    ''' copied when added to the dictionary, so reusing one variable for every property in the
    ''' reading loop does not make the entries share data.
    ''' </summary>
    Public Structure SEFileProperty
        Dim Name As String
        Dim Value As Object
        Dim ID As Integer
    End Structure

    ''' <summary>
    ''' Reads the file's property sets, writes one row into DLM_SldEdgeDoks under newGuid, then one
    ''' row per remaining custom property into DLM_SldEdgeDoksBenutzDef, and finally the assembly or
    ''' drawing links. Returns Nothing on success or an exception's message, and closes the property
    ''' sets in every case. The main row is written before the custom and link rows, so a later
    ''' failure leaves the main row in place.
    ''' </summary>
    Private Function AddSldEdgeDoks(ByVal conn As SqlClient.SqlConnection, ByVal strfilename As String, ByRef newGuid As Guid, ByVal oRevManager As RevisionManager.Application) As String
        Dim oPropSets As New SolidEdgeFileProperties.PropertySets
        Try
            'InfoKeys der einzelnen Attribute festlegen
            '***********************************************************************************************************
            Dim strPropName As String
            Dim strDokBez As String
            Dim strRevBez As String
            Dim strArtikelNr As String
            Dim dtErstellt As Date
            Dim strAutor As String
            Dim dtGespeichert As Date
            Dim strBearbeiter As String
            Dim strDLM_InArbeit_von As String
            Dim strDLM_InArbeit_am As String
            Dim strDLM_Revision_am As String
            Dim strDLM_Revision_von As String
            Dim strDLM_Revision_Text As String
            Dim strDLM_Freigegeben_am As String
            Dim strDLM_Freigegeben_von As String
            Dim strTitel As String
            Dim strThema As String
            Dim strManager As String
            Dim strFirma As String
            Dim strKategorie As String
            Dim strStichwoerter As String
            Dim strKommentar As String
            Dim strVorlage As String
            Dim strProjekt As String
            Dim strMaterial As String
            Dim dblGewicht As Double
            Dim strDLM_Kategorisiert_am As String
            Dim strDLM_Kategorisiert_von As String
            Dim strBenennung1 As String
            Dim strBenennung2 As String
            Dim strBenennung3 As String
            Dim strDLM_Ebene() As String
            Dim strDLM_Kategorie_A As String
            Dim strDLM_Kategorie_B As String
            Dim strDLM_Kategorie_C As String
            Dim strDLM_Kategorie_D As String
            Dim strDLM_Kategorie_E As String

            ' Opened here and closed in the outer Finally; every property read below goes through
            ' this object.
            oPropSets.Open(strfilename, True)

            ' Sammelt alle benutzerdefinierten Eigenschaften einer Datei ein.
            Dim SEProperties As New Dictionary(Of String, SEFileProperty)

            Dim dicBenutzerdefProp As SolidEdgeFileProperties.Properties = Nothing
            Dim i, iCustomPropCount As Integer
            ' Stays -1 when the file has no 'Custom' set or its lookup throws, so the loop below
            ' then runs zero times.
            iCustomPropCount = -1
            Try
                dicBenutzerdefProp = oPropSets.Item("Custom")
                iCustomPropCount = dicBenutzerdefProp.Count - 1
            Catch ex As Exception
            End Try

            Dim p As SEFileProperty
            For i = 0 To iCustomPropCount
                Dim oProp As SolidEdgeFileProperties.Property

                oProp = dicBenutzerdefProp.Item(i)

                p.Name = oProp.Name
                p.Value = oProp.Value
                p.ID = oProp.ID

                Try
                    ' Dictionary.Add throws on an existing key; catching it keeps the first
                    ' property of a given name.
                    SEProperties.Add(p.Name, p)
                Catch ex As Exception
                    ' Kann 2 mal vorkommen, darum ignorieren.
                End Try
            Next

            '*********************************************************************************************************************************************************

            'DokuBez 
            '**********************************************************************************************************************

            strDokBez = ""
            strRevBez = ""
            ' Numeric IDs within the ProjectInformation set; a missing property comes back as an
            ' empty string through GetStringPropById.
            strDokBez = GetStringPropById(oPropSets, "ProjectInformation", CType(2, SolidEdgeFileProperties.PropertyIDs))
            strRevBez = GetStringPropById(oPropSets, "ProjectInformation", CType(3, SolidEdgeFileProperties.PropertyIDs))

            '****************************************************************
            '' Get DLM Artikelnummer
            strArtikelNr = GetCustomPropertyString(SEProperties, "DLM_ArtikelNr")
            ' DLM_ArtikelNr wins; 'Artikelnummer' is used only when the first is missing or blank.
            If strArtikelNr = "" Then strArtikelNr = GetCustomPropertyString(SEProperties, "Artikelnummer")

            '****************************************************************
            '' Get DLM Status
            '    E_In_Arbeit = 0
            '    E_Revision = 1
            '    E_Freigegeben = 2
            '    E_Verfallen = 3
            Dim iDLMStatus As Integer = 0

            Try
                Dim iDLMResult As String
                iDLMResult = GetCustomPropertyString(SEProperties, "DLM_Status")
                ' Only the first character is read as the status digit, so '2 Freigegeben' gives
                ' 2. An empty value makes Substring throw, and the catch leaves the status at 0.
                iDLMResult = iDLMResult.Substring(0, 1)

                If IsNumeric(iDLMResult) Then
                    iDLMStatus = CInt(iDLMResult)

                    ' A status of 3 or more is kept only while the file is read-only; a writable
                    ' file with such a status gets -1.
                    If iDLMStatus >= 3 Then
                        Dim oFileInfo As New IO.FileInfo(strfilename)
                        If (oFileInfo.Attributes And IO.FileAttributes.ReadOnly) = 0 Then iDLMStatus = -1
                    End If
                End If
            Catch
                'Nichts... iDLMStatus = 0, wenn das nichts klappt
            End Try

            '****************************************************************

            Dim iSE_Status As Integer
            Try
                ' GetProp gives Nothing for a missing property, which CInt turns into 0, and an
                ' empty string for a failed read, which makes CInt throw and the catch set 0.
                iSE_Status = CInt(GetProp(oPropSets, "ExtendedSummaryInformation", CType(7, SolidEdgeFileProperties.PropertyIDs), False))
            Catch ex As Exception
                ' Nicht in Docs, wird im Inventor erstellt.
                iSE_Status = 0
            End Try

            '****************************************************************
            'Eigenschaften DLM_Revision_von bzw. DLM_Revision_am checken
            strDLM_InArbeit_am = "" : strDLM_InArbeit_von = ""
            strDLM_Revision_am = "" : strDLM_Revision_von = "" : strDLM_Revision_Text = ""
            strDLM_Freigegeben_am = "" : strDLM_Freigegeben_von = ""

            ' strRevBez is passed so revision date, name and text can fall back to properties
            ' named after the revision.
            ReadDLM_RevDataFromFile(SEProperties, strDLM_InArbeit_am, strDLM_InArbeit_von, strDLM_Revision_am, strDLM_Revision_von, strDLM_Revision_Text, strDLM_Freigegeben_am, strDLM_Freigegeben_von, strRevBez)

            '*************************************************************************************************
            'Eigenschaften Hauptmerkmal A und B bzw. '############ Gewicht checken #################
            'die Hauptbenennungen sowie das Gewicht übergeben als Referenz
            strBenennung1 = "" : strBenennung2 = "" : strBenennung3 = ""
            ' Stays 0 until ReadBenennDataFromFile fills it.
            dblGewicht = Nothing
            ReadBenennDataFromFile(SEProperties, strBenennung1, strBenennung2, strBenennung3, dblGewicht)

            '****************************************************************
            'Eigenschaften Hauptkategorien checken
            strDLM_Ebene = New String(4) {}
            ' Splits the file's folder below the watched folder into up to five levels for the
            ' EbeneA to EbeneE columns.
            GetEbeneFolderName(IO.Path.GetDirectoryName(strfilename), strDLM_Ebene)

            strDLM_Kategorie_A = "" : strDLM_Kategorie_B = "" : strDLM_Kategorie_C = "" : strDLM_Kategorie_D = "" : strDLM_Kategorie_E = ""
            strDLM_Kategorisiert_am = "" : strDLM_Kategorisiert_von = ""

            ReadDLM_KatDataFromFile(SEProperties, strDLM_Kategorie_A, strDLM_Kategorie_B, strDLM_Kategorie_C, strDLM_Kategorie_D, strDLM_Kategorie_E, strDLM_Kategorisiert_am, strDLM_Kategorisiert_von)

            '*************************************************************************************************
            'Eigenschaften im Reiter Summary / Projektinformation checken
            strAutor = "" : strBearbeiter = "" : strProjekt = "" : strMaterial = "" : strTitel = "" : strThema = "" : strManager = "" : strFirma = "" : strKategorie = "" : strStichwoerter = "" : strKommentar = "" : strVorlage = ""

            strProjekt = GetStringPropById(oPropSets, "ProjectInformation", CType(4, SolidEdgeFileProperties.PropertyIDs))

            ' Material is read only for types other than assemblies and drawings; those two keep
            ' an empty material.
            Select Case IO.Path.GetExtension(strfilename).ToLower
                Case ".asm", ".dft"
                Case Else
                    strMaterial = GetStringPropById(oPropSets, "MechanicalModeling", CType(3, SolidEdgeFileProperties.PropertyIDs))
            End Select

            strTitel = GetStringPropById(oPropSets, "SummaryInformation", CType(2, SolidEdgeFileProperties.PropertyIDs))
            strThema = GetStringPropById(oPropSets, "SummaryInformation", CType(3, SolidEdgeFileProperties.PropertyIDs))
            strAutor = GetStringPropById(oPropSets, "SummaryInformation", CType(4, SolidEdgeFileProperties.PropertyIDs))
            strStichwoerter = GetStringPropById(oPropSets, "SummaryInformation", CType(5, SolidEdgeFileProperties.PropertyIDs))
            strKommentar = GetStringPropById(oPropSets, "SummaryInformation", CType(6, SolidEdgeFileProperties.PropertyIDs))
            strVorlage = GetStringPropById(oPropSets, "SummaryInformation", CType(7, SolidEdgeFileProperties.PropertyIDs))

            strBearbeiter = GetCustomPropertyString(SEProperties, "Bearbeiter")
            ' The custom 'Bearbeiter' property takes precedence over the summary field.
            If strBearbeiter = "" Then strBearbeiter = GetStringPropById(oPropSets, "SummaryInformation", CType(8, SolidEdgeFileProperties.PropertyIDs))

            strKategorie = GetStringPropById(oPropSets, "DocumentSummaryInformation", CType(2, SolidEdgeFileProperties.PropertyIDs))
            strManager = GetStringPropById(oPropSets, "DocumentSummaryInformation", CType(14, SolidEdgeFileProperties.PropertyIDs))
            strFirma = GetStringPropById(oPropSets, "DocumentSummaryInformation", CType(15, SolidEdgeFileProperties.PropertyIDs))


            '*************************************************************************************************
            'Eintragen in die DB Tabelle(n)
            Dim cmdd As New SqlClient.SqlCommand("INSERT INTO DLM_SldEdgeDoks (DokID, DokuBez, RevBez, ArtikelNr, Dateiname, Typ, filename, Status, DLM_SE, Erstellt, Autor, Gespeichert, Bearbeiter, InArbeit, InArbeit_von, Revision, Revision_von, Revision_Text, Freigegeben, Freigegeben_von, EintragDB, EintragDB_Von, Projekt, Material, Gewicht, Titel, Thema, Manager, Firma, Kategorie, Stichwoerter, Kommentar, Vorlage, EbeneA, EbeneB, EbeneC, EbeneD, EbeneE, Benennung1, Benennung2, Benennung3, KategorieA, KategorieB, KategorieC, KategorieD, KategorieE, Kategorisiert, Kategorisiert_von, hwa, hwb, hwc, hwd, hwe, hwf, hwg, Alias_a, Alias_b, Alias_c, Alias_d, Alias_e, Alias_f, Alias_g) Values(@DokID, @DokuBez, @RevBez, @ArtikelNr, @Dateiname, @Typ, @filename, @Status, @DLM_SE, @Erstellt, @Autor, @Gespeichert, @Bearbeiter, @InArbeit, @InArbeit_von, @Revision, @Revision_von, @Revision_Text, @Freigegeben, @Freigegeben_von, @EintragDB, @EintragDB_Von, @Projekt, @Material, @Gewicht, @Titel, @Thema, @Manager, @Firma, @Kategorie, @Stichwoerter, @Kommentar, @Vorlage, @EbeneA, @EbeneB, @EbeneC, @EbeneD, @EbeneE, @Benennung1, @Benennung2, @Benennung3, @KategorieA, @KategorieB, @KategorieC, @KategorieD, @KategorieE, @Kategorisiert, @Kategorisiert_von, @hwa, @hwb, @hwc, @hwd, @hwe, @hwf, @hwg, @Alias_a, @Alias_b, @Alias_c, @Alias_d, @Alias_e, @Alias_f, @Alias_g)", conn)
            With cmdd.Parameters
                .Add("@DokID", SqlDbType.UniqueIdentifier).Value = newGuid
                .Add("@DokuBez", SqlDbType.NVarChar).Value = Strings.Left(strDokBez, 255)
                .Add("@RevBez", SqlDbType.NVarChar).Value = Strings.Left(strRevBez, 10)
                .Add("@ArtikelNr", SqlDbType.NVarChar).Value = Strings.Left(strArtikelNr, 123)
                .Add("@Dateiname", SqlDbType.NVarChar).Value = Strings.Left(IO.Path.GetFileName(strfilename), 255)
                .Add("@Typ", SqlDbType.NVarChar).Value = IO.Path.GetExtension(strfilename).ToLower
                .Add("@filename", SqlDbType.NVarChar).Value = Strings.Left(strfilename, 2047)

                ' Comparing an Integer with Nothing compares with 0. With DLM status 0 the file's
                ' own status is stored as 'SE'. Otherwise a non-zero file status wins and is
                ' stored as 'SE', and only a file status of 0 stores the DLM status as 'DLM'.
                ' Examples: DLM 2 with file status 0 gives Status 2 and 'DLM'; DLM -1 with file
                ' status 4 gives Status 4 and 'SE'.
                If iDLMStatus <> Nothing Then 'Dokument ist über DLM bearbeitet und hat einen höheren Status als iDLMStatus = 0
                    If iSE_Status <> Nothing Then '"iSE_Status <> 0" wir geprüft ob in SolidEdge der Status geändert wurde um dies in die DB zu schreiben

                        .Add("@Status", SqlDbType.Int).Value = iSE_Status

                        'erledigt, wird zwar nicht mehr via DLM weitergeschalten aber muss dennoch kontrolliert,
                        ' überarbeitet und freigegeben werden um als "aktuell" zu gelten.
                        .Add("@DLM_SE", SqlDbType.NVarChar).Value = "SE"
                    Else
                        .Add("@Status", SqlDbType.Int).Value = iDLMStatus
                        .Add("@DLM_SE", SqlDbType.NVarChar).Value = "DLM"
                    End If
                Else
                    .Add("@Status", SqlDbType.Int).Value = iSE_Status
                    .Add("@DLM_SE", SqlDbType.NVarChar).Value = "SE"
                End If

                ' Creation time defaults to now and is replaced only by a property value that is a
                ' date past the cutoff in the check; missing, empty or earlier values keep now.
                dtErstellt = Now
                Dim eErstellt As Object = GetProp(oPropSets, "SummaryInformation", CType(12, SolidEdgeFileProperties.PropertyIDs), False)
                If IsDate(eErstellt) AndAlso CDate(eErstellt) > #1/1/1900# Then dtErstellt = CDate(eErstellt)
                .Add("@Erstellt", SqlDbType.DateTime).Value = dtErstellt

                .Add("@Autor", SqlDbType.NVarChar).Value = Strings.Left(strAutor, 123)

                dtGespeichert = Now
                ' Same rule for the saved time; eErstellt is reused for this second read.
                eErstellt = GetProp(oPropSets, "SummaryInformation", CType(13, SolidEdgeFileProperties.PropertyIDs), False)
                If IsDate(eErstellt) AndAlso CDate(eErstellt) > #1/1/1900# Then dtGespeichert = CDate(eErstellt)
                .Add("@Gespeichert", SqlDbType.DateTime).Value = dtGespeichert

                .Add("@Bearbeiter", SqlDbType.NVarChar).Value = Strings.Left(strBearbeiter, 123)
                .Add("@InArbeit", SqlDbType.NVarChar).Value = Strings.Left(strDLM_InArbeit_am, 63)
                .Add("@InArbeit_von", SqlDbType.NVarChar).Value = Strings.Left(strDLM_InArbeit_von, 123)
                .Add("@Revision", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Revision_am, 63)
                .Add("@Revision_von", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Revision_von, 123)
                .Add("@Revision_Text", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Revision_Text, 255)
                .Add("@Freigegeben", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Freigegeben_am, 63)
                .Add("@Freigegeben_von", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Freigegeben_von, 123)
                .Add("@EintragDB", SqlDbType.DateTime).Value = Now
                ' The Windows user running the tool is recorded as the one who entered the row.
                .Add("@EintragDB_Von", SqlDbType.NVarChar).Value = Strings.Left(Environment.UserName, 123)


                'Daten ins Neue Feld "Projekt"
                .Add("@Projekt", SqlDbType.NVarChar).Value = Strings.Left(strProjekt, 123)
                .Add("@Material", SqlDbType.NVarChar).Value = Strings.Left(strMaterial, 123)
                .Add("@Gewicht", SqlDbType.Decimal).Value = dblGewicht
                .Add("@Titel", SqlDbType.NVarChar).Value = Strings.Left(strTitel, 123)
                .Add("@Thema", SqlDbType.NVarChar).Value = Strings.Left(strThema, 123)
                .Add("@Manager", SqlDbType.NVarChar).Value = Strings.Left(strManager, 123)
                .Add("@Firma", SqlDbType.NVarChar).Value = Strings.Left(strFirma, 123)
                .Add("@Kategorie", SqlDbType.NVarChar).Value = Strings.Left(strKategorie, 123)
                .Add("@Stichwoerter", SqlDbType.NVarChar).Value = Strings.Left(strStichwoerter, 511)
                .Add("@Kommentar", SqlDbType.NVarChar).Value = Strings.Left(strKommentar, 1200)
                .Add("@Vorlage", SqlDbType.NVarChar).Value = Strings.Left(strVorlage, 123)
                .Add("@Benennung1", SqlDbType.NVarChar).Value = Strings.Left(strBenennung1, 123)
                .Add("@Benennung2", SqlDbType.NVarChar).Value = Strings.Left(strBenennung2, 123)
                .Add("@Benennung3", SqlDbType.NVarChar).Value = Strings.Left(strBenennung3, 123)
                .Add("@EbeneA", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Ebene(0), 123)
                .Add("@EbeneB", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Ebene(1), 123)
                .Add("@EbeneC", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Ebene(2), 123)
                .Add("@EbeneD", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Ebene(3), 123)
                .Add("@EbeneE", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Ebene(4), 123)
                .Add("@KategorieA", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorie_A, 123)
                .Add("@KategorieB", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorie_B, 123)
                .Add("@KategorieC", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorie_C, 123)
                .Add("@KategorieD", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorie_D, 123)
                .Add("@KategorieE", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorie_E, 123)
                ' The categorization date goes in as DateTime only when its text parses as a date;
                ' anything else is stored as NULL.
                If IsDate(strDLM_Kategorisiert_am) Then
                    .Add("@Kategorisiert", SqlDbType.DateTime).Value = CDate(strDLM_Kategorisiert_am)
                Else
                    .Add("@Kategorisiert", SqlDbType.DateTime).Value = DBNull.Value
                End If
                .Add("@Kategorisiert_von", SqlDbType.NVarChar).Value = Strings.Left(strDLM_Kategorisiert_von, 123)

                ' Inhalt der hauptwerte und die hauptwertbeschreibung
                For Each HW As Hauptwert In [Enum].GetValues(GetType(Hauptwert))
                    Dim sHW As String

                    sHW = GetCustomPropertyString(SEProperties, FastFinderCommons.DLM.HauptwertPropertyName(HW))

                    Dim dciBenennHW As Decimal = Nothing
                    If sHW <> "" Then
                        Try
                            ' Parsed with the configured decimal culture and stored times 1000;
                            ' under a comma culture '12,5' becomes 12500. Empty or unparseable
                            ' text is stored as NULL.
                            dciBenennHW = Decimal.Parse(sHW, FastFinderCommons.Configuration.GetDecimalCulture)
                            .Add("@" & FastFinderCommons.DLM.HauptwertColumn(HW), SqlDbType.Decimal).Value = dciBenennHW * 1000
                        Catch
                            .Add("@" & FastFinderCommons.DLM.HauptwertColumn(HW), SqlDbType.Decimal).Value = DBNull.Value
                        End Try
                    Else
                        .Add("@" & FastFinderCommons.DLM.HauptwertColumn(HW), SqlDbType.Decimal).Value = DBNull.Value
                    End If

                    Dim HWDescr As String
                    HWDescr = Strings.Left(GetCustomPropertyString(SEProperties, FastFinderCommons.DLM.HauptwertDescrPropertyName(HW)), 123)

                    .Add("@" & FastFinderCommons.DLM.HauptwertDescrColumn(HW), SqlDbType.NVarChar).Value = HWDescr
                Next
            End With
            ' Runs on the shared connection with no transaction set; a failure here jumps to the
            ' outer catch, whose message is returned.
            cmdd.ExecuteNonQuery()

            'Eigenschaften welche der DB Tabelle hinzugefügt werden müssen !!!!!!!!!!
            For Each item As KeyValuePair(Of String, SEFileProperty) In SEProperties
                ' Names are trimmed and upper-cased before these checks, so the skipping ignores
                ' case: blank names, every DLM_ property, the three configured part-name
                ' properties, Hauptmerkmal C to G and Bearbeiter are handled in the main row or
                ' dropped.
                strPropName = Trim(item.Key).ToUpper
                If strPropName = "" OrElse strPropName.StartsWith("DLM_") OrElse _
                 strPropName = Config.AsString(ConfigItem.PartName1).ToUpper OrElse _
                 strPropName = Config.AsString(ConfigItem.PartName2).ToUpper OrElse _
                 strPropName = Config.AsString(ConfigItem.PartName3).ToUpper OrElse _
                 strPropName = "HAUPTMERKMAL C" OrElse _
                 strPropName = "HAUPTMERKMAL D" OrElse _
                 strPropName = "HAUPTMERKMAL E" OrElse _
                 strPropName = "HAUPTMERKMAL F" OrElse _
                 strPropName = "HAUPTMERKMAL G" OrElse _
                 strPropName = "BEARBEITER" Then _
                 Continue For

                Dim Found As Boolean = False
                ' Properties matching a Hauptwert value or description name also stay out, since
                ' they went into the hw and Alias columns above.
                For Each HW As Hauptwert In [Enum].GetValues(GetType(Hauptwert))
                    If strPropName = FastFinderCommons.DLM.HauptwertPropertyName(HW) Then
                        Found = True
                    End If
                    If strPropName = FastFinderCommons.DLM.HauptwertDescrPropertyName(HW) Then
                        Found = True
                    End If
                Next

                If Not Found Then
                    Dim cmdHauptm As New SqlClient.SqlCommand("INSERT INTO DLM_SldEdgeDoksBenutzDef (DokID, DokTyp, Name, Wert, Typ) Values(@DokID, @DokTyp, @Name, @Wert, @Typ)", conn)
                    Dim DokGuid As String = newGuid.ToString
                    With cmdHauptm.Parameters
                        .Add("@DokID", SqlDbType.UniqueIdentifier).Value = newGuid
                        .Add("@DokTyp", SqlDbType.NVarChar).Value = IO.Path.GetExtension(strfilename)
                        .Add("@Name", SqlDbType.NVarChar).Value = Strings.Left(Trim(item.Key), 123)
                        ' The value is converted with CStr, so numbers and dates are stored as
                        ' text; the property ID goes into Typ as text.
                        .Add("@Wert", SqlDbType.NVarChar).Value = Strings.Left(Trim(CStr(item.Value.Value)), 2047)
                        .Add("@Typ", SqlDbType.NVarChar).Value = CStr(item.Value.ID)
                    End With

                    ' A failing insert for one property is only logged, and the remaining
                    ' properties go on.
                    Try
                        cmdHauptm.ExecuteNonQuery()
                    Catch ex As SqlClient.SqlException
                        Debug.WriteLine(ex.Message)
                    End Try
                End If
            Next

            ' Assemblies and .pwd files record their linked parts, drawings record their models,
            ' and other types get no link rows.
            If IO.Path.GetExtension(strfilename).ToLower = ".asm" OrElse _
              IO.Path.GetExtension(strfilename).ToLower = ".pwd" Then
                InsertLinksInDB(True, conn, strfilename, newGuid, oRevManager)
            ElseIf IO.Path.GetExtension(strfilename).ToLower = ".dft" Then
                InsertLinksInDB(False, conn, strfilename, newGuid, oRevManager)
            End If

        Catch ex As Exception
            ' Returning the message instead of throwing lets StartAddFiles record it as this
            ' file's error and go on with the next file.
            AddSldEdgeDoks = ex.Message
            Exit Function
        Finally
            Try
                oPropSets.Close()
            Catch
            End Try
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads one property of a named set, by name when ByName is set and by numeric ID otherwise.
    ''' Returns Nothing when the property or its value is missing, the value with strings trimmed
    ''' otherwise, and an empty string when any step throws, such as a missing set, so callers see
    ''' two kinds of empty result.
    ''' </summary>
    Private Function GetProp(ByVal oPropSets As SolidEdgeFileProperties.PropertySets, ByVal SetName As String, ByVal IDIndex As Object, ByVal ByName As Boolean) As Object

        GetProp = Nothing
        Try
            Dim oProp As SolidEdgeFileProperties.Property
            Dim oSet As SolidEdgeFileProperties.Properties

            oProp = Nothing
            oSet = oPropSets.Item(SetName)

            If ByName Then
                oProp = oSet.Item(IDIndex)
            Else
                oProp = oSet.PropertyByID(CInt(IDIndex))
            End If

            If Not IsNothing(oProp) AndAlso Not IsNothing(oProp.Value) Then
                GetProp = oProp.Value
                If GetProp.GetType Is GetType(String) Then GetProp = Trim(GetProp.ToString)
            End If
        Catch ex As Exception
            GetProp = ""
        End Try

    End Function

    ''' <summary>
    ''' Name-based counterpart of GetStringPropById, built on the same GetProp call.
    ''' </summary>
    Private Function GetStringPropByName(ByVal oPropSets As SolidEdgeFileProperties.PropertySets, ByVal SetName As String, ByVal Index As Object) As String
        Return GetProp(oPropSets, SetName, Index, True).ToString
    End Function

    ''' <summary>
    ''' Maps every GetProp result to text, turning Nothing into an empty string.
    ''' </summary>
    Private Function GetStringPropById(ByVal oPropSets As SolidEdgeFileProperties.PropertySets, ByVal SetName As String, ByVal ID As Object) As String
        Dim Value As Object = GetProp(oPropSets, SetName, ID, False)
        If Value Is Nothing Then Return ""
        Return Value.ToString
    End Function

    ''' <summary>
    ''' Opens the document through RevisionManager and writes one row per linked document into the
    ''' assembly-part or drawing-model table, chosen by AssembNotDraft. Each link's full name is cut
    ''' at '!', replaced by a file of the same name in the document's own folder when one exists,
    ''' then turned into a drive-letter path. A link '\\srv\daten\alt\w.par!x' from D:\Proj\a.asm
    ''' thus becomes D:\Proj\w.par when that file exists.
    ''' </summary>
    Private Sub InsertLinksInDB(ByVal AssembNotDraft As Boolean, ByVal conn As SqlClient.SqlConnection, ByVal strfilename As String, ByVal docId As Guid, ByVal oRevManager As RevisionManager.Application)

        Dim ldocdoc As RevisionManager.LinkedDocuments
        Dim ldocAssembdoc As RevisionManager.Document
        Dim strPfadName As String
        Dim i As Integer
        Dim pShape As Object
        Dim oDoc As RevisionManager.Document
        Dim strSourcePfad As String
        Dim Modellfilename As String

        oDoc = oRevManager.Open(strfilename)

        ldocdoc = oDoc.LinkedDocuments
        strPfadName = System.IO.Path.GetDirectoryName(strfilename)

        ' LinkedDocuments is indexed from 1, so the loop counts from 0 to Count - 1 and reads
        ' Item(i + 1).
        For i = 0 To ldocdoc.Count - 1
            pShape = ldocdoc.Item(i + 1)
            ldocAssembdoc = CType(pShape, RevisionManager.Document)

            ' Der Pfad des verknüpften Part oder Draftdokuments wird ermittelt.
            '############################################################################################
            strSourcePfad = DeleteMaster(ldocAssembdoc.FullName)

            Modellfilename = System.IO.Path.Combine(strPfadName, IO.Path.GetFileName(strSourcePfad))
            If IO.File.Exists(Modellfilename) Then strSourcePfad = Modellfilename

            strSourcePfad = Config_LocalName(strSourcePfad)

            ' *** Eintrag in die Datenbank ***
            '########################################################################################

            Dim cmdd As New SqlClient.SqlCommand
            If AssembNotDraft Then
                cmdd.CommandText = "INSERT INTO DLM_VerbAssembPart (AssembDokId, AssembDateiname, Assembfilename, PartDateiname, Partfilename) Values(@AssembDokId, @AssembDateiname, @Assembfilename, @PartDateiname, @Partfilename)"

                With cmdd.Parameters
                    .Add("@AssembDokId", SqlDbType.UniqueIdentifier).Value = docId
                    .Add("@AssembDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(strfilename)
                    .Add("@Assembfilename", SqlDbType.NVarChar).Value = strfilename
                    .Add("@PartDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(strSourcePfad)
                    .Add("@Partfilename", SqlDbType.NVarChar).Value = strSourcePfad
                End With
            Else
                cmdd.CommandText = "INSERT INTO DLM_VerbDraftModell (DraftDokId, DraftDateiname, Draftfilename, ModellDateiname, Modellfilename) Values(@DraftDokId, @DraftDateiname, @Draftfilename, @ModellDateiname, @Modellfilename)"

                With cmdd.Parameters
                    .Add("@DraftDokID", SqlDbType.UniqueIdentifier).Value = docId
                    .Add("@DraftDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(strfilename)
                    .Add("@Draftfilename", SqlDbType.NVarChar).Value = strfilename
                    .Add("@ModellDateiname", SqlDbType.NVarChar).Value = IO.Path.GetFileName(strSourcePfad)
                    .Add("@Modellfilename", SqlDbType.NVarChar).Value = strSourcePfad
                End With
            End If

            cmdd.Connection = conn

            ' Any SQL error other than 2627 is thrown on, ending this method and making
            ' AddSldEdgeDoks return it as the file's error after the main row was already written.
            Try
                cmdd.ExecuteNonQuery()
            Catch ex As SqlClient.SqlException
                'Dokument mit derselben Datum Identifikationsnummer ist schon in der DB vorhanden.
                '" Violation of PRIMARY KEY constraint "
                ' --> Nr. 2627
                If ex.Number <> 2627 Then Throw ex
            End Try
        Next i

    End Sub

    ''' <summary>
    ''' Splits a file name into a document designation and a revision using the configured separator
    ''' and revision length. With separator '_' and length 2, 'Welle_03' gives 'Welle' and '03',
    ''' since the separator sits at 8 - 2 - 1 = 5. Without a separator at exactly that spot, or with
    ''' digits-only set to '1' and a non-numeric suffix, the defaults of the whole name and '0'
    ''' stay. A separator at the very start is ignored.
    ''' </summary>
    Private Sub AnalyzeFilename(ByVal Filename As String, ByRef DokuBez As String, ByRef RevBez As String)
        ' Defaultwerte
        DokuBez = System.IO.Path.GetFileNameWithoutExtension(Filename)
        RevBez = "0"

        DokuBez = System.IO.Path.GetFileNameWithoutExtension(Filename)

        Dim Pos As Integer
        Dim RevSepPos As Integer
        Dim RevPartLength As Integer

        Pos = DokuBez.Length
        RevSepPos = DokuBez.LastIndexOf(Config.AsString(ConfigItem.RevSeparator))
        If RevSepPos > 0 Then
            RevPartLength = Config.AsInteger(ConfigItem.RevLength)

            If RevSepPos = DokuBez.Length - RevPartLength - 1 Then
                If Not (Config.AsString(ConfigItem.RevDigitsOnly) = "1" AndAlso Not IsNumeric(DokuBez.Substring(Pos - RevPartLength))) Then
                    RevBez = DokuBez.Substring(Pos - RevPartLength)
                    DokuBez = DokuBez.Substring(0, Pos - RevPartLength - 1)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks the file up by its full path and returns False when no row exists. Otherwise returns
    ''' True with the ID and entry time of the last row read, and Uptodate is True when that entry
    ''' time is not earlier than the file's last write time, as for an entry made after the file was
    ''' last saved.
    ''' </summary>
    Private Function CheckLastUpdate(ByVal conn As SqlClient.SqlConnection, ByVal strFilename As String, ByRef Guid As Guid, ByRef Uptodate As Boolean) As Boolean
        Dim Cmd As New SqlClient.SqlCommand("SELECT EintragDB, DokID FROM DLM_SldEdgeDoks WHERE Filename = @Filename", conn)
        Dim Reader As SqlClient.SqlDataReader
        Dim dtPFile As Date

        Cmd.Parameters.Add("@Filename", SqlDbType.NVarChar).Value = strFilename

        Reader = Cmd.ExecuteReader

        Try
            If Reader.HasRows Then
                While Reader.Read
                    dtPFile = CDate(Reader("EintragDB"))
                    Guid = CType(Reader("DokId"), Guid)
                End While

                Dim datime As Date

                datime = System.IO.File.GetLastWriteTime(strFilename)
                Uptodate = (dtPFile >= datime)

                Return True
            Else
                Return False
            End If
        Finally
            ' Closed in Finally because, by default, a SqlConnection runs no other command while a
            ' reader is open on it, and DeleteDokFromDB uses the same connection next.
            Reader.Close()
        End Try
    End Function


    ''' <summary>
    ''' Removes the main row by full path, the same key CheckLastUpdate matched on.
    ''' </summary>
    Private Sub DeleteDokFromDB(ByVal conn As SqlClient.SqlConnection, ByVal Filename As String)
        Dim sSQLcmd As New SqlClient.SqlCommand("DELETE FROM DLM_SldEdgeDoks WHERE filename = @Filename", conn)
        sSQLcmd.Parameters.Add("@Filename", SqlDbType.NVarChar).Value = Filename
        sSQLcmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Fills the revision and approval fields from custom properties. Each revision field prefers
    ''' its DLM_ property and falls back to 'Revision_&lt;rev&gt;_Datum', '_Name' or '_Text'; with
    ''' RevBez 'B' the date is looked up as 'Revision_B_Datum'. The in-work fields are read only
    ''' when no approver is recorded, so an approved file stores them empty.
    ''' </summary>
    Private Sub ReadDLM_RevDataFromFile(ByVal CustomProperties As Dictionary(Of String, SEFileProperty), ByRef DLM_In_Arbeit_am As String, ByRef DLM_In_Arbeit_von As String, ByRef DLM_Revision_am As String, ByRef DLM_Revision_von As String, ByRef DLM_Revision_Text As String, ByRef DLM_Freigegeben_am As String, ByRef DLM_Freigegeben_von As String, ByVal RevBez As String)
        DLM_In_Arbeit_am = "" : DLM_In_Arbeit_von = ""

        DLM_Revision_am = GetCustomPropertyString(CustomProperties, "DLM_Revision_am")

        If DLM_Revision_am = "" Then
            If RevBez <> "" Then
                DLM_Revision_am = GetCustomPropertyString(CustomProperties, "Revision_" + RevBez + "_Datum")
            End If
        End If

        DLM_Revision_von = GetCustomPropertyString(CustomProperties, "DLM_Revision_von")

        If DLM_Revision_von = "" Then
            If RevBez <> "" Then
                DLM_Revision_von = GetCustomPropertyString(CustomProperties, "Revision_" + RevBez + "_Name")
            End If
        End If

        DLM_Revision_Text = GetCustomPropertyString(CustomProperties, "DLM_Revision_Text")


        If DLM_Revision_Text = "" Then
            If RevBez <> "" Then
                DLM_Revision_Text = GetCustomPropertyString(CustomProperties, "Revision_" + RevBez + "_Text")
            End If
        End If

        DLM_Freigegeben_am = GetCustomPropertyString(CustomProperties, "DLM_Freigegeben_am")
        DLM_Freigegeben_von = GetCustomPropertyString(CustomProperties, "DLM_Freigegeben_von")

        If DLM_Freigegeben_von = "" Then
            DLM_In_Arbeit_am = GetCustomPropertyString(CustomProperties, "DLM_In_Arbeit_am")

            DLM_In_Arbeit_von = GetCustomPropertyString(CustomProperties, "DLM_In_Arbeit_von")
        End If
    End Sub

    'Die Hauptbenennung sowie Gewicht checken
    Private Sub ReadBenennDataFromFile(ByVal CustomProperties As Dictionary(Of String, SEFileProperty), ByRef Benennung1 As String, ByRef Benennung2 As String, ByRef Benennung3 As String, ByRef dblGewicht As Double)
        ' The three property names come from the configuration, so changing those settings changes
        ' which custom properties are read.
        Benennung1 = GetCustomPropertyString(CustomProperties, Config.AsString(ConfigItem.PartName1))
        Benennung2 = GetCustomPropertyString(CustomProperties, Config.AsString(ConfigItem.PartName2))
        Benennung3 = GetCustomPropertyString(CustomProperties, Config.AsString(ConfigItem.PartName3))

        Try
            ' The weight is stored as text in the configured decimal culture. An empty or unparseable
            ' weight becomes 0.
            dblGewicht = Double.Parse(GetCustomPropertyString(CustomProperties, "DLM_Gewicht"), FastFinderCommons.Configuration.GetDecimalCulture)
        Catch
            dblGewicht = 0
        End Try
    End Sub

    ''' <summary>
    ''' Copies the Hauptmerkmal C to G properties and the categorization date and author, looked up
    ''' by exact, case-sensitive names.
    ''' </summary>
    Private Sub ReadDLM_KatDataFromFile(ByVal CustomProperties As Dictionary(Of String, SEFileProperty), ByRef Hauptmerkmal_C As String, ByRef Hauptmerkmal_D As String, ByRef Hauptmerkmal_E As String, ByRef Hauptmerkmal_F As String, ByRef Hauptmerkmal_G As String, ByRef DLM_Kategorisiert_am As String, ByRef DLM_Kategorisiert_von As String)
        Hauptmerkmal_C = GetCustomPropertyString(CustomProperties, "Hauptmerkmal C")
        Hauptmerkmal_D = GetCustomPropertyString(CustomProperties, "Hauptmerkmal D")
        Hauptmerkmal_E = GetCustomPropertyString(CustomProperties, "Hauptmerkmal E")
        Hauptmerkmal_F = GetCustomPropertyString(CustomProperties, "Hauptmerkmal F")
        Hauptmerkmal_G = GetCustomPropertyString(CustomProperties, "Hauptmerkmal G")

        DLM_Kategorisiert_am = GetCustomPropertyString(CustomProperties, "DLM_Kategorisiert_am")
        DLM_Kategorisiert_von = GetCustomPropertyString(CustomProperties, "DLM_Kategorisiert_von")
    End Sub

    '''*************************************************************
    ''' <summary>
    ''' Sucht die Ebenen.
    ''' </summary>
    ''' <param name="strPfadname">Pfad zum File.</param>
    ''' <param name="strEbene">Array der Zielstringbuffer. Muss 5 Elemente unterstützen.</param>
    ''' <remarks>
    ''' </remarks>
    '''*************************************************************
    Private Sub GetEbeneFolderName(ByVal strPfadname As String, ByRef strEbene() As String)
        Try
            Dim iLenStdPfad As Integer
            Dim aDes() As String
            Dim iNumEbenen As Integer
            Dim strLowPfadname As String
            Dim sLowStdPfadname As String
            Dim sStdPfadname As String
            Dim i As Integer

            strEbene(0) = ""
            strEbene(1) = ""
            strEbene(2) = ""
            strEbene(3) = ""
            strEbene(4) = ""

            strLowPfadname = strPfadname.ToLower
            iLenStdPfad = 0
            sStdPfadname = Config.AsString(ConfigItem.WatchFolder)
            sLowStdPfadname = sStdPfadname.ToLower

            'Root / Stammverzeichnis
            If strLowPfadname.StartsWith(sLowStdPfadname) Then
                iLenStdPfad = sStdPfadname.Length
            Else
                Return
            End If

            If strPfadname.Length <= iLenStdPfad Then Return 'Pfad ist das Stammverzeichnis

            'Ebene zuordnen (bis zu 5 Ebenengliederungen) des Stammverzeichnisses. 
            'Nur DLM- Ordner in filename's auftrennen
            strEbene(0) = strPfadname.Substring(iLenStdPfad)

            ' Slot 0 first holds the whole remainder below the watched folder, without a leading
            ' separator, and is then overwritten by the split. With watched folder D:\CAD and path
            ' D:\CAD\Proj\Teil the levels are 'Proj' and 'Teil', the last three staying empty.
            If strEbene(0).StartsWith(IO.Path.DirectorySeparatorChar) Then
                strEbene(0) = strEbene(0).Substring(1)
            End If

            iLenStdPfad = 0

            aDes = Split(strEbene(0), IO.Path.DirectorySeparatorChar)
            iNumEbenen = aDes.Length

            If iNumEbenen > 0 Then
                For i = 0 To iNumEbenen - 1
                    strEbene(i) = aDes(i)

                    ' Stops after the fifth level, so deeper folders are not recorded.
                    If i = 4 Then Exit For
                Next
            End If
        Catch ex As Exception
            ' Brings the form to the front so the error box is seen; levels filled so far are
            ' kept.
            Activate()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GetEbeneFolderName")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Results of the last add run, rebuilt by StartAddFiles and shown on the result page.
    ''' </summary>
    Private AddErrorFiles As New ArrayList
    Private AddedFiles As New ArrayList
    ''' <summary>
    ''' -1 means no preview run; PreparePage then shows no preview message.
    ''' </summary>
    Private PreviewsCreatedCount As Integer = -1
    Private PreviewsErrors As New ArrayList

    ''' <summary>
    ''' Success entry kept for each added file, with the ID its row was written under.
    ''' </summary>
    Friend Structure FileSuccess
        Dim ReadOnly Filename As String
        Dim ReadOnly DokId As Guid

        Public Sub New(ByVal Filename As String, ByVal DokID As Guid)
            Me.Filename = Filename
            Me.DokId = DokID
        End Sub
    End Structure

    ''' <summary>
    ''' Error entry pairing a path with its reason text, used for both selection and add failures.
    ''' </summary>
    Friend Structure FileError
        Dim ReadOnly Filename As String
        Dim ReadOnly Message As String

        Public Sub New(ByVal Filename As String, ByVal Message As String)
            Me.Filename = Filename
            Me.Message = Message
        End Sub
    End Structure

    ''' <summary>
    ''' Shows the add errors, then refreshes the result counts and buttons.
    ''' </summary>
    Private Sub ButtonSeeErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSeeErrors.Click
        Dim ErrorsForm As New AddedFilesErrorsForm
        Dim RetryList As ArrayList

        RetryList = ErrorsForm.Execute(AddErrorFiles, Config.AsString(ConfigItem.WatchFolder))

        AddedFilesChanged()
    End Sub

    ''' <summary>
    ''' Both error buttons are enabled only when at least one add failed.
    ''' </summary>
    Private Sub AddedFilesChanged()
        LabelSuccessFiles.Text = AddedFiles.Count.ToString
        LabelFailedFiles.Text = AddErrorFiles.Count.ToString

        ButtonSeeErrors.Enabled = (AddErrorFiles.Count > 0)
        ButtonRetryErrors.Enabled = (AddErrorFiles.Count > 0)
    End Sub

End Class
