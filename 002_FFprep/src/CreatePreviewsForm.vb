' Creates preview images for Solid Edge documents listed in the database and stores them, one
' document per timer tick, while a modal progress dialog is shown. A public Execute either queries
' the documents itself or takes a caller's list, and both reach the private Execute. That method
' asks whether Solid Edge should be restarted for each preview, starts it, resets the progress
' display and blocks in ShowDialog. Timer1_Tick takes the first list entry, renders it through
' Solid Edge, shows and saves the image, and re-arms the timer, closing the form once the list is
' empty. Counts and errors accumulate in fields that the ByRef overload hands back.
Imports System.IO
Imports System.Threading
Imports AddToDBForm.FileSuccess
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class CreatePreviewsForm

    'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
    Public Sub New()
        MyBase.New()

        'Dieser Punkt ist für die Initialisierung unter Windows Form erforderlich
        InitializeComponent()

        'Alle Initialisierungen nach dem Aufruf von Init Component hinzufügen
    End Sub

    ''' <summary>
    ''' Work queue of FileSuccess entries. It is the very list passed to the private Execute,
    ''' consumed from the front by Timer1_Tick, and set to Nothing after the dialog closes.
    ''' </summary>
    Private TODOList As ArrayList
    Private seApp As SolidEdgeFramework.Application
    Private conn As SqlConnection

    Private PreviewsCreatedCount As Integer
    ''' <summary>
    ''' Collects one FileError per document whose preview failed or for which Solid Edge could not
    ''' be started.
    ''' </summary>
    Private PreviewsErrors As New ArrayList

    Private StartTime As Date
    ''' <summary>
    ''' Set from the user's answer in the private Execute; when True, each tick starts Solid Edge
    ''' before rendering and quits it afterwards.
    ''' </summary>
    Private RestartSE As Boolean

    Public Overloads Sub Execute(ByVal conn As SqlConnection, ByVal CreateAll As Boolean)
        Dim sSQL As String
        ' With CreateAll every document is selected. Otherwise the left join keeps documents
        ' without a preview row (their NULL status becomes 'UPDATE') and those whose StandPreview
        ' is anything but 'OK'.
        If CreateAll Then
            sSQL = "SELECT DokID, Filename FROM DLM_SldEdgeDoks"
        Else
            sSQL = "SELECT DLM_SldEdgeDoks.DokID, DLM_SldEdgeDoks.Filename FROM DLM_SldEdgeDoks LEFT JOIN DLM_SldEdgeDoksPreview ON (DLM_SldEdgeDoks.DokID = DLM_SldEdgeDoksPreview.DokID) WHERE ISNULL(DLM_SldEdgeDoksPreview.StandPreview, 'UPDATE') <> 'OK'"
        End If
        Cursor = Cursors.WaitCursor
        Dim FilesToPreview As New ArrayList
        Try
            Dim cmd As New SqlCommand(sSQL, conn)
            Dim dr As SqlDataReader = cmd.ExecuteReader
            Try
                Do While dr.Read
                    FilesToPreview.Add(New AddToDBForm.FileSuccess(dr.Item("Filename"), dr.Item("DokId")))
                Loop
            Finally
                ' Closing the reader in Finally frees the connection for the inserts made later
                ' through AddPreview on the same connection.
                dr.Close()
            End Try
        Finally
            Cursor.Current = Cursors.Default
        End Try
        Execute(conn, FilesToPreview)
    End Sub

    Private Overloads Sub Execute(ByVal conn As SqlConnection, ByVal Files As ArrayList)

        ' Cancel leaves without starting Solid Edge or showing the dialog; No is the default
        ' button.
        Select Case MsgBox("Solid Edge nach jedem erstellten Preview neu starten?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2)
            Case MsgBoxResult.Yes
                RestartSE = True
            Case MsgBoxResult.No
                RestartSE = False
            Case MsgBoxResult.Cancel
                Exit Sub
        End Select

        ' In restart mode Solid Edge is started here only to confirm it can be launched, then
        ' quit, since each tick starts its own instance.
        If RestartSE Then
            If Not starte_SE(seApp) Then
                Exit Sub
            End If
            ' Running pending finalizers releases unreferenced runtime wrappers of Solid Edge
            ' objects before Quit is requested.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            seApp.Quit()
        Else
            If Not starte_SE(seApp) Then
                Exit Sub
            End If
        End If

        Me.conn = conn
        PreviewsCreatedCount = 0
        ProgressBar1.Value = 0
        ProgressBar1.Minimum = 0
        ' Maximum equals the number of documents because each tick adds one to Value.
        ProgressBar1.Maximum = Files.Count
        LabelFilesRemaining.Text = ""
        LabelTimeRemaining.Text = ""
        LabelFilename.Text = ""

        TODOList = Files
        StartTime = Now

        Timer1.Enabled = True
        ' ShowDialog blocks until the form closes. Timer1_Tick closes it once the queue is empty,
        ' or Button3 closes it earlier; the timer does the work meanwhile.
        Me.ShowDialog()

        Me.conn = Nothing
        TODOList = Nothing

    End Sub

    Public Overloads Sub Execute(ByVal conn As SqlConnection, ByVal Files As ArrayList, ByRef SuccessCount As Integer, ByRef Errors As ArrayList)
        ' The list is cloned because the private Execute removes entries from the list it
        ' receives, so the caller's list stays intact.
        Execute(conn, CType(Files.Clone, ArrayList))
        SuccessCount = PreviewsCreatedCount
        ' Errors receives a shallow copy, so later additions to PreviewsErrors don't change what
        ' the caller holds.
        Errors = PreviewsErrors.Clone
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Resumes processing after a pause.
        Timer1.Enabled = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Pauses processing; a tick already running still finishes its document.
        Timer1.Enabled = False
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling first keeps further ticks from firing while one document is processed; the
        ' timer is re-armed on both outcomes below.
        Timer1.Enabled = False
        Try
            If TODOList.Count > 0 Then
                'Nächstes holen
                Dim s As AddToDBForm.FileSuccess = CType(TODOList.Item(0), AddToDBForm.FileSuccess)
                TODOList.RemoveAt(0)

                'Anzeige
                LabelFilename.Text = s.Filename
                ' Count + 1 includes the document just dequeued, so with three entries before this
                ' tick the label shows 3.
                LabelFilesRemaining.Text = String.Format("Verbleibende Dokumente: {0}", TODOList.Count + 1)
                ProgressBar1.Value += 1

                'Bearbeiten
                Me.Refresh()

                Dim toc As Integer
                If RestartSE Then
                    ' A Boolean True converts to -1 and False to 0, so the If below treats any
                    ' nonzero value as success; outside restart mode 1 is used.
                    toc = CType(starte_SE(seApp), Integer)
                Else
                    toc = 1
                End If
                If toc Then
                    Try
                        ' Any exception from rendering, display or storing is recorded for this
                        ' file, and processing continues with the next one.
                        Dim ByteArray() As Byte = FastFinderCommons.DLM.CreatePreview(s.Filename, seApp)
                        'Anzeigen:
                        Dim bm As Bitmap = New Bitmap(New IO.MemoryStream(ByteArray, False))
                        Dim oldImage As Image = PictureBox1.Image
                        PictureBox1.Image = bm
                        ' The previous image is disposed only after the PictureBox holds the new
                        ' one, so the control never paints a disposed bitmap.
                        If Not oldImage Is Nothing Then oldImage.Dispose()
                        'Eintragen:
                        FastFinderCommons.DLM.AddPreview(ByteArray, s.DokId, s.Filename, conn)
                        ' Counted only after AddPreview returns, so a failure to store is reported
                        ' as an error rather than a success.
                        PreviewsCreatedCount += 1
                    Catch ex As Exception
                        PreviewsErrors.Add(New AddToDBForm.FileError(s.Filename, ex.Message))
                    End Try
                    LabelTimeRemaining.Text = "Verbleibende Zeit: " & AddToDBForm.TimeRemainingString(StartTime, ProgressBar1)
                    Timer1.Enabled = True

                    If RestartSE = True Then
                        GC.Collect()
                        GC.WaitForPendingFinalizers()
                        seApp.Quit()
                    End If

                Else
                    PreviewsErrors.Add(New AddToDBForm.FileError(s.Filename, "Solid Edge konnte nicht gestartet werden."))
                    Timer1.Enabled = True
                End If
            Else
                Me.Close()
            End If
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Launches edge.exe and polls once per second, up to 60 times, for the running Solid Edge
    ''' object. Returns False if the launch or the final attach throws.
    ''' </summary>
    Private Function starte_SE(ByRef SEAppObj As SolidEdgeFramework.Application) As Boolean
        Try
            Dim p As Process = Process.Start("edge.exe")
            Dim i As Integer = 1
            For i = i To 60
                System.Threading.Thread.Sleep(1000)
                Try
                    SEAppObj = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
                    Exit For
                Catch ex As Exception
                End Try
            Next
            ' If polling never succeeded and no object was held before, this last GetObject throws
            ' and the Catch reports failure.
            If SEAppObj Is Nothing Then
                SEAppObj = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
            End If
            SEAppObj.Visible = True
            ' Turning alerts off keeps Solid Edge dialogs from halting unattended rendering.
            SEAppObj.DisplayAlerts = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Attaches to an already running Solid Edge, asking the user to start it and retrying while
    ''' Retry is chosen; Cancel yields Nothing.
    ''' </summary>
    Private Function Get_SolidEdge() As Object
        'Versucht, Solid Edge zu finden.
RetryLoxser:
        Cursor.Current = Cursors.WaitCursor
        Try
            Return GetObject(, "SolidEdge.Application")
        Catch ex As Exception
            Dim yn As MsgBoxResult = MsgBox("Die Verbindung zu Solid Edge konnte nicht hergestellt werden. Bitte starten Sie Solid Edge.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "Solid Edge nicht gefunden")
            If yn = MsgBoxResult.Retry Then
                GoTo RetryLoxser
            Else
                Return Nothing
            End If
        Finally
            ' This runs on every attempt, so the wait cursor is set again each time control jumps
            ' back to the label.
            Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Starts Solid Edge into a local variable and sets its alert and visibility options; the
    ''' instance is not stored in the field seApp.
    ''' </summary>
    Private Sub _CreatePreviews()
        'Abbruch, falls etwas nicht geklappt hat!
        Dim seApp As SolidEdgeFramework.Application = Nothing

        If Not starte_SE(seApp) Then
            Exit Sub
        End If

        seApp.DisplayAlerts = False
        If Not seApp.Visible Then
            seApp.Visible = True
        End If

    End Sub

    Private Sub CreatePreviewsForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stopping the timer on close keeps a pending tick from running after the dialog has
        ' ended.
        Timer1.Enabled = False
    End Sub

End Class
