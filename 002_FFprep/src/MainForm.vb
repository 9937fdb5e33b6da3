' A Windows Forms administration tool for one SQL Server database, reached with integrated
' security, whose name comes from DLM.DatabaseName. It lets an administrator create or remove that
' database and move configuration tables between .xls workbooks and the database. Those tables
' hold sheet formats, title-block property layouts, three categorisation schemas and per-user
' settings. Each task handler first asks GetDLM for a fresh DLM, which checks the database and can
' offer to create it. The handler then calls a Read* or Write* helper and closes the DLM's
' sqlConnection in a Finally. Imports read the first worksheet through XLSReadOpen, while exports
' run XLSCreateOpen, then XLSWrite once per row, then XLSClose. The server name lives in
' TextBoxServer; it is read from and written to ConfigClass when the form loads and closes, and
' UseNewServer enables the admin-only controls.
Option Explicit On

Imports System.Collections.Generic
Imports System.IO
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports System.Data.OleDb

Public Class MainForm
    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the My.Forms default instance, so the form that is shown is the same object that
        ' My.Forms.MainForm returns anywhere else in the program.
        Application.Run(My.Forms.MainForm)
    End Sub

    ''' <summary>
    ''' Sets up the two shared dialogs only after InitializeComponent has run. Because the dialogs
    ''' are Shared fields, every constructed form writes the same settings onto one pair of
    ''' instances.
    ''' </summary>
    Sub New()
        MyBase.New()

        InitializeComponent()

        '
        ' Zum Hinzufügen von Code für den Konstruktor nach dem Aufruf von InitializeComponent wie folgt verwenden
        '
        OpenSolidEdgeFiles.Filter = "Solid Edge Dateien|*.par;*.psm;*.pwd;*.asm;*.dft"
        ' The filter offers five CAD file extensions. Names are checked only for validity, not for
        ' existence, and several files can be picked at once.
        OpenSolidEdgeFiles.CheckFileExists = False
        OpenSolidEdgeFiles.Multiselect = True
        OpenSolidEdgeFiles.Title = "Solid Edge Dateien auswählen"
        OpenSolidEdgeFiles.ValidateNames = True
        WatchFolderBrowser.ShowNewFolderButton = False
    End Sub

    Friend Shared WithEvents OpenSolidEdgeFiles As New System.Windows.Forms.OpenFileDialog
    Friend Shared WithEvents WatchFolderBrowser As New System.Windows.Forms.FolderBrowserDialog

#Region "##3 GUI"
    ''' <summary>
    ''' The state of one workbook that is open for writing: the OLE DB connection, one reusable
    ''' command, the sheet name already wrapped in brackets and padded with spaces, and a counter of
    ''' executed writes. It is a Structure, so XLSWrite changes a copy and returns it. Callers must
    ''' reassign the result, or records_written stays at its old value.
    ''' </summary>
    Private Structure SXLS
        Public FileName As String
        Public TableName As String
        Public Verbdg As OleDb.OleDbConnection
        Public cmd As OleDb.OleDbCommand
        Public records_written As Integer
    End Structure
#End Region

#Region "##5 Main"
    ' 5------------------------------------------------------------------------
    '  Main
    ' ------------------------------------------------------------------------

    ' --- Form events ---

    ''' <summary>
    ''' Initialize tracing and the server connection.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Removing every listener, the default one included, means Trace output goes nowhere
        ' unless a "debug" argument adds the file listener below.
        Trace.Listeners.Clear()

        ' Check command line for debug option
        Dim param As String
        For Each param In My.Application.CommandLineArgs
            If param.ToLower.Equals("debug") Then
                ' File.Create overwrites the previous log on every start. The stream stays open
                ' and attached to the listener for the rest of the process.
                Dim Logfile As FileStream = File.Create(System.Windows.Forms.Application.UserAppDataPath & "\LogFile.txt")
                Trace.Listeners.Add(New TextWriterTraceListener(Logfile))
                ' Erzwingt die Datensicherung nach jeder Trace-Ausgabe, so dass 
                ' die Daten auch beim Absturz des Programmes noch in die Datei 
                ' geschrieben werden
                Trace.AutoFlush = True
            End If
        Next param

        ' Uses the server name saved by the previous session. This runs on Load, so the admin
        ' checks contact the server before the form becomes usable.
        UseNewServer(ConfigClass.ReadServername)
    End Sub

    ' --- Handle button events ---


    ''' <summary>
    ''' Handle change database button click
    ''' </summary>
    Private Sub ButtonDBWechseln_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDBWechseln.Click
        Dim InitialValue As String = TextBoxServer.Text
        Dim NewServerName As String = Utils.InputStringBox("Geben Sie den Namen des Servers an:", True, "Servername", InitialValue)
        ' A Nothing result from the input box ends the handler, and the current server stays in
        ' use.
        If NewServerName Is Nothing Then Return
        UseNewServer(NewServerName)
    End Sub

    ''' <summary>
    ''' Update the servername, check if database exists and if user is admin
    ''' </summary>
    ''' <param name="ServerName">The new servername</param>
    Private Sub UseNewServer(ByVal ServerName As String)
        ' Any failure in IsAdmin, for example a server that cannot be reached, is swallowed and
        ' leaves userIsAdmin False. All admin-only controls are then disabled, and the form still
        ' switches to the new name.
        Dim userIsAdmin As Boolean = False
        Try
            userIsAdmin = IsAdmin(ServerName)
        Catch
        End Try
        ' The name must be in the text box before UpdateCreateDeleteButtonText runs, because that
        ' method and DBExists read TextBoxServer.Text rather than taking a parameter.
        TextBoxServer.Text = ServerName
        Try
            UpdateCreateDeleteButtonText(userIsAdmin)
        Catch
        End Try
        ButtonConfigure.Enabled = userIsAdmin
        GroupBoxExtras.Enabled = userIsAdmin
        BTNBackupIni.Enabled = userIsAdmin
        BTNRestoreIni.Enabled = userIsAdmin
    End Sub

    ''' <summary>
    ''' Create or delete database
    ''' </summary>
    ''' <remarks>
    ''' Check if database exists and if user is admin and update GUI
    ''' </remarks>
    Private Sub ButtonCreateDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCreateDelete.Click
        ' The action depends on the button's Tag, which UpdateCreateDeleteButtonText sets: True
        ' means the database was missing, so it is created, and False means it exists, so it is
        ' removed. The SQLDMO connection uses the Windows login of the current user.
        Dim newserver As New SQLDMO.SQLServer
        newserver.LoginSecure = True
        newserver.Connect(TextBoxServer.Text)
        Try
            If CType(CType(sender, System.Windows.Forms.Button).Tag, Boolean) Then
                'Datenbank wurde noch nicht vorhanden
                Try

                    Dim df As New CreateDatabaseForm
                    ' The Boolean result of the create form is not acted on. The Finally block
                    ' below refreshes the button from the server's real state either way.
                    If df.Execute(newserver) = False Then
                    End If

                Catch ex As Exception
                    Utils.ExceptionBox("Unerwarteter Fehler beim Erstellen der Datenbank.", ex)
                End Try
            Else 'Datenbank ist schon vorhanden
                ' DefaultButton2 makes "No" the default, so pressing Enter does not drop the
                ' database.
                If MsgBox("Alle Daten gehen unwiderruflich verloren! Wollen Sie die Datenbank wirklich vollständig entfernen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Wirklich entfernen?") = MsgBoxResult.Yes Then
                    Try
                        newserver.Databases.Item(DLM.DatabaseName).Remove()
                    Catch ex As Exception
                        Utils.ExceptionBox("Unerwarteter Fehler beim Entfernen der Datenbank.", ex)
                    End Try
                End If
            End If
        Finally
            ' Asks the server again after the action, so the button reflects whether the database
            ' now exists. This also runs after a failed create or remove.
            UpdateCreateDeleteButtonText(IsAdmin(TextBoxServer.Text))
            Try
                newserver.Close()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Update the button that the user can select what to do with the database
    ''' </summary>
    ''' <param name="IsAdmin">If user is admin he can delete the database</param>
    Private Sub UpdateCreateDeleteButtonText(ByVal IsAdmin As Boolean)
        ' The button starts in a neutral, disabled state. If DBExists throws, it stays
        ' "Erstellen/Entfernen" and disabled. If the database exists, only an admin may remove it.
        ' If it is missing, anyone may press "Erstellen", and the create form takes over from
        ' there.
        Try
            ButtonCreateDelete.Text = "Erstellen/Entfernen"
            ButtonCreateDelete.Enabled = False
            If DBExists(TextBoxServer.Text) Then
                ButtonCreateDelete.Text = "Entfernen"
                ButtonCreateDelete.Tag = False
                ButtonCreateDelete.Enabled = IsAdmin
            Else
                ButtonCreateDelete.Text = "Erstellen"
                ButtonCreateDelete.Tag = True
                ButtonCreateDelete.Enabled = True
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Test whether the database exists on the server
    ''' </summary>
    ''' <param name="ServerName">Test this server</param>
    ''' <returns>True if the database exists</returns>
    Private Function DBExists(ByVal ServerName As String) As Boolean
        ' Databases.Item throws when no database has that name, which the inner Catch turns into
        ' False. A failure in Connect is not caught here and propagates to the caller. The inner
        ' Finally closes the server before the value is returned, and the outer Finally restores
        ' the cursor.
        Try
            Cursor = Cursors.WaitCursor

            Dim newserver As New SQLDMO.SQLServer
            newserver.LoginSecure = True
            newserver.Connect(ServerName)
            Try
                Dim tmp As SQLDMO.Database = newserver.Databases.Item(DLM.DatabaseName)
                Return True
            Catch
                Return False
            Finally
                newserver.Close()
            End Try

        Finally
            Cursor = Cursors.Default
        End Try
    End Function


    Private Sub ButtonConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonConfigure.Click
        Try
            ' GetDLM returns Nothing after an error it has already reported, or after the user
            ' cancels, so the handler stops without a second message.
            Dim dlm As DLM = GetDLM()
            If dlm Is Nothing Then Return
            Dim configform As New ConfigForm
            configform.Execute(dlm)

        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Ausnahmefehler", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Example how to write the DLM Table via the SQLDMO.BulkCopy
    ''' </summary>
    Private Sub BTNBackupIni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNBackupIni.Click
        ' Exports the rows of table DLM_Ini2 into a bulk-copy data file in the default format,
        ' through SQLDMO. A Nothing from GetDLM surfaces as an exception at DLM.ServerName and
        ' ends in the outer exception box.
        Try
            'Get the DLM Setterm
            Dim DLM As DLM = GetDLM()
            With SaveFileDialog1
                ' SaveFileDialog1 is shared by several export handlers, so Reset clears the
                ' filter, name and title left behind by the previous one before this handler sets
                ' its own.
                .Reset()
                .Filter = "Backup-Dateien (*.dat)|*.dat"
                .FileName = "BUP_DLM_SldEdge_Konfig.dat"
                .Title = "Datei für die Sicherung auswählen"
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                Dim filename = .FileName
                'Open BulkCopy DataFile
                Dim svr As New SQLDMO.SQLServer
                svr.LoginSecure = True
                svr.Connect(DLM.ServerName)
                Dim bcp As New SQLDMO.BulkCopy
                bcp.DataFilePath = filename
                bcp.DataFileType = SQLDMO.SQLDMO_DATAFILE_TYPE.SQLDMODataFile_Default
                'Write data to BulkCopy
                Try
                ' Once the database with the DLM's name is found, both loops exit, whether or not
                ' the table was found in it. If the database or table is missing, nothing is
                ' exported and no message is shown.
                For Each dbs As SQLDMO.Database In svr.Databases
                    If dbs.Name = DLM.DatabaseName Then
                        For Each tbl As SQLDMO.Table In dbs.Tables
                            If tbl.Name = "DLM_Ini2" Then
                                ' ExportData writes the table's rows to the file named in
                                ' bcp.DataFilePath.
                                tbl.ExportData(bcp)
                                Exit For
                            End If
                        Next tbl
                        Exit For
                    End If
                Next dbs
                Finally
                    svr.Close()
                End Try
            End With
        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Fehler", ex)
        End Try
    End Sub


    ''' Example how to read the DLM Table via the SQLDMO.BulkCopy
    Private Sub BTNRestoreIni_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNRestoreIni.Click
        ' Restores DLM_Ini2 from a file written by BTNBackupIni_Click. First every existing row is
        ' deleted over the DLM's ADO.NET connection, then SQLDMO imports the file into the emptied
        ' table. The DLM connection is closed at the end, including when the user cancels the
        ' dialog.
        Try
            'Get the DLM Setterm
            Dim DLM As DLM = GetDLM()
            With OpenFileDialog2
                .Reset()
                .Filter = "Backup-Dateien(*.dat)|*.dat"
                .FileName = "BUP_DLM_SldEdge_Konfig.dat"
                .Title = "Datei für die Wiederherstellung auswählen"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim filename = .FileName
                    'Open BulkCopy DataFile
                    Dim svr As New SQLDMO.SQLServer
                    svr.LoginSecure = True
                    svr.Connect(DLM.ServerName)
                    Dim bcp As New SQLDMO.BulkCopy
                    bcp.DataFilePath = filename
                    bcp.DataFileType = SQLDMO.SQLDMO_DATAFILE_TYPE.SQLDMODataFile_Default
                    'Read data from BulkCopy
                    Try
                    For Each dbs As SQLDMO.Database In svr.Databases
                        If dbs.Name = DLM.DatabaseName Then
                            For Each tbl As SQLDMO.Table In dbs.Tables
                                If tbl.Name = "DLM_Ini2" Then
                                    ' The DELETE runs on the connection that GetDLM left in the
                                    ' DLM. If it is not open, the handler stops here, before any
                                    ' row is removed.
                                    If DLM.sqlConnection.State <> ConnectionState.Open Then Throw New Exception("Unerwarteter Fehler bei SQLConnection.")
                                    Dim cmd As New SqlClient.SqlCommand("DELETE FROM DLM_Ini2", DLM.sqlConnection)
                                    cmd.ExecuteNonQuery()
                                    tbl.ImportData(bcp)
                                    Exit For
                                End If
                            Next tbl
                            Exit For
                        End If
                    Next dbs
                    Finally
                        svr.Close()
                    End Try
                End If
            End With

            DLM.sqlConnection.Close()

        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Fehler", ex)
        End Try
    End Sub


    ' --- Aufgaben ---

    Private Sub ButtonAddToDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddToDB.Click
        Try
            ' AddToDBForm works on the DLM's connection. The Finally closes it however the form
            ' ends.
            Dim dlm As DLM = GetDLM()
            Try
                Dim atd As New AddToDBForm
                atd.Execute(dlm)
            Finally
                dlm.sqlConnection.Close()
            End Try

        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Ausnahmefehler", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Alle ausgewählten und gleichnamigen Dateien (egal welcher Extension) werden in der Datenbank markiert, dass sie zu löschen sind.
    ''' </summary>
    ''' <param name="sender">-</param>
    ''' <param name="e">-</param>
    ''' <remarks>-</remarks>
    Private Sub ButtonRemoveFromDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemoveFromDB.Click
        Try
            ' Loads the settings stored for ConfigClass.GlobalUser over the same connection and
            ' hands both the settings and the connection to the removal form. The Finally closes
            ' that connection afterwards.
            Dim dlm As DLM = GetDLM()
            Try
                Dim rmfdb As New RemoveFromDBForm
                Dim config As New ConfigClass()
                config.Load(dlm.sqlConnection, ConfigClass.GlobalUser)
                rmfdb.Execute(config, dlm.sqlConnection)
            Finally
                dlm.sqlConnection.Close()
            End Try

        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Ausnahmefehler", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Popup context menu for preview creation.
    ''' </summary>
    ''' <param name="sender">The sending button.</param>
    Private Sub ButtonCreatePreviews_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCreatePreviews.Click
        ' Opens the context menu just below the button, since the point is relative to the button
        ' and offset by its height.
        Dim button As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        ContextMenuPreviews.Show(button, New Drawing.Point(0, button.Height))
    End Sub


    ''' <summary>
    ''' User selected the context menu items 'Fehlende und veraltete Previews erstellen'
    ''' </summary>
    Private Sub MenuItemMissingAndOldPreviewa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemMissingAndOldPreviewa.Click
        ' False limits the run to previews that are missing or out of date.
        CreatePreviews(False)
    End Sub

    ''' <summary>
    ''' User selected the context menu items 'Alle Previews neu erstellen'
    ''' </summary>
    Private Sub MenuItemDoAllPreviews_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDoAllPreviews.Click
        ' True rebuilds every preview.
        CreatePreviews(True)
    End Sub

    ''' <summary>
    ''' Create or update document previews
    ''' </summary>
    ''' <param name="All">Should all previews be updated?</param>
    Private Sub CreatePreviews(ByVal All As Boolean)
        Try
            ' Both menu items end here. The form uses only the DLM's connection, which is closed
            ' afterwards even if the form throws.
            Dim dlm As DLM = GetDLM()
            Try
                Dim MakePreviewsForm As New CreatePreviewsForm
                MakePreviewsForm.Execute(dlm.sqlConnection, All)
            Finally
                dlm.sqlConnection.Close()
            End Try

        Catch ex As Exception
            Utils.ExceptionBox("Unerwarteter Ausnahmefehler", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Bereitet die Blattformate für die Übernahme in die Datenbank auf.
    ''' </summary>
    ''' <param name="sender">_</param>
    ''' <param name="e">_</param>
    ''' <remarks>_</remarks>
    Private Sub ButtonBlattformate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBlattformate.Click
        ' The file is chosen before GetDLM is called, so cancelling never touches the server. The
        ' innermost Try turns a table-creation failure into a message and a Return. The middle
        ' Finally still closes the connection on that Return, and the outer Finally restores the
        ' cursor.
        Dim DLM As DLM
        Dim ReadFilename As String
        With OpenFileDialog2
            With .CustomPlaces
            End With
            ' OpenFileDialog2 is shared with the other import handlers, so Reset clears their
            ' settings first.
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .FileName = "Blattformat.xls"
            .Multiselect = False
            .Title = "Excel-Datei mit Blattformat auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ReadFilename = .FileName
            Else
                Exit Sub
            End If
        End With

        DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                Try
                    ' The result of MaybeCreateBlattformat does not change what happens next:
                    ' ReadBlattformatExcel always deletes all rows before importing.
                    If MaybeCreateBlattformat(DLM) Then
                        'Blattformat Tabelle vorhanden; also löschen wir die Daten und rehinen die Datei ein.
                    Else
                        'Blattformat wurde gerade erstellt und enthält somit keine Daten. Es besteht kein Grund die Daten erst zu löschen.
                    End If
                Catch ex As Exception
                    MsgBox("Die Tabelle 'DLM_Blattformat' konnte nicht erstellt werden. Meldung: " & vbCrLf & vbCrLf & ex.Message() & vbCrLf & DatabaseUsers.CrLf & "Die Blattformate können nicht eingelesen werden.", MsgBoxStyle.Critical, "Fataler Fehler")

                    Return
                End Try

                ReadBlattformatExcel(DLM, ReadFilename)

            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahemfehler beim Einlesen der Blattformate.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Legt bei Bedarf die Tabelle DLM_Blattformat an.
    ''' </summary>
    ''' <param name="DLM">Die Datenbankanbindung.</param>
    ''' <returns>True, falls die Blattformat-Tabelle schon vorhanden ist und somit nur zu aktualisieren.</returns>
    ''' <remarks>_</remarks>
    Private Function MaybeCreateBlattformat(ByVal DLM As DLM) As Boolean
        'Zum Blattformat wurden noch keine Daten eingetragen.
        'Also erstellen wir die Tabelle neu. (Tabelle zuerst löschen falls sie vorhanden war, ist aber nicht vorhanden .)
        Dim cmd As New SqlClient.SqlCommand
        ' Probes the table by selecting VersatzX. An error, meaning the table or column is
        ' missing, leads to creating the table and returning False. For an empty table
        ' ExecuteScalar returns Nothing, so both offset columns are rebuilt as FLOAT and the
        ' result is False. A first-row value of type Int32, such as 5, also rebuilds the columns
        ' but returns True. A Double such as 2.5, or a NULL, which arrives as DBNull, returns True
        ' with no change.
        cmd.Connection = DLM.sqlConnection

        ' Check whether the required columns exist
        cmd.CommandText = ("SELECT VersatzX FROM DLM_Blattformat")
        Dim ReturnedValue As Object = Nothing
        Try
            ReturnedValue = cmd.ExecuteScalar()
        Catch ex As Exception
            ' Column does not exist... Create the table
            Dim server2 As SQLDMO.SQLServer2 = Nothing
            Try
                Try
                    ' SQLDMO is bound late through CreateObject here, and any failure to create or
                    ' connect is replaced by one message about missing rights. That exception
                    ' leaves the function and reaches the handler's creation-failure box.
                    server2 = CreateObject("SQLDMO.SQLServer")
                    server2.LoginSecure = True
                    server2.Connect(DLM.ServerName)
                Catch readEx As Exception
                    Throw New Exception("Sie haben keine Berechtigung zum Erstellen von Tabellen auf dem Server, oder die Berechtigung konnte nicht festgestellt werden. Stellen Sie sicher, daß sie auf dem Server Administrator-Rechte besitzen.")
                End Try

                ' The table itself is created over the DLM's ADO.NET connection, not through
                ' SQLDMO. SQLDMO is needed only for the grants that follow.
                cmd.CommandText = "CREATE TABLE DLM_Blattformat(Template NVARCHAR(63), Blattformat NVARCHAR(63), VersatzX FLOAT, VersatzY FLOAT, " &
                "Schriftkopftabelle NVARCHAR(63), F_01_leer NVARCHAR(15) NULL)"
                cmd.ExecuteNonQuery()

                Try
                    Dim username As String
                    ' Grants select, delete, insert and all object privileges to three roles on
                    ' the table, looked up in the database by the literal name DLM_SldEdge. A
                    ' failing grant only shows a notice, and the new table is kept.
                    For Each username In {"DLM_SldEdgePruefer", "DLM_SldEdgeViewers", "DLM_SldEdgeUsers"}

                        server2.Databases.Item("DLM_SldEdge").Tables.Item("DLM_Blattformat").Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, username)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item("DLM_Blattformat").Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, username)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item("DLM_Blattformat").Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, username)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item("DLM_Blattformat").Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_AllObjectPrivs, username)

                    Next username
                Catch tf As Exception
                    MsgBox("Fehler beim Setzen der Zugriffsberechtigungen für die Tabelle DLM_Blattformat. Auf die Blattformate kann möglicherweise nicht korrekt zugegriffen werden. Meldung: " & tf.Message & DatabaseUsers.CrLf &
                           "Löschen die gegebenenfalls die Tabelle DLM_Blattformat und starten den Vorgang erneut.",
                           MsgBoxStyle.Information, "Hinweis")
                End Try
            Finally
                server2.Close()
            End Try
            ' A table that was just created is empty, so the caller is told that there is nothing
            ' to replace.
            Return False
        End Try

        If ReturnedValue Is Nothing Then
            'Die Spalte VersatzX existiert. Versichern wir uns, daß sie vom Typ FLOAT ist.
            BlattformatTabellendefinitionAendern(cmd)
            ' An empty table returns False after the repair, the same answer as a table that was
            ' just created.
            Return False
        ElseIf ReturnedValue.GetType().Name = "Int32" Then
            'Die Spalte VersatzX existiert, ist aber falschen Typ.
            BlattformatTabellendefinitionAendern(cmd)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fehlerhafte Tabebellenstruktur bei Blattformat reparieren.
    ''' </summary>
    ''' <param name="cmd">Die Befehls-Schnittstelle zur Tabelle DLM_Blattformat der Datenbank.</param>
    ''' <remarks>_</remarks>
    Private Sub BlattformatTabellendefinitionAendern(ByVal cmd As SqlClient.SqlCommand)
        'Die Spalte VersatzX existiert, ist aber falschen Typ.
        cmd.CommandText = "ALTER TABLE DLM_Blattformat DROP COLUMN VersatzX"
        ' Dropping and re-adding a column discards whatever values it held. Both offset columns
        ' come back as nullable FLOAT at the end of the column order. The caller's command object
        ' is reused, so its CommandText is left as the last ALTER statement.
        cmd.ExecuteNonQuery()
        cmd.CommandText = "ALTER TABLE DLM_Blattformat ADD VersatzX FLOAT"
        cmd.ExecuteNonQuery()

        cmd.CommandText = "ALTER TABLE DLM_Blattformat DROP COLUMN VersatzY"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "ALTER TABLE DLM_Blattformat ADD VersatzY FLOAT"
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub ReadBlattformatExcel(ByVal DLM As DLM, ByVal strfilename As String)
        ' All rows are deleted before the workbook is opened. If the file cannot be read,
        ' DLM_Blattformat is still left empty.
        Dim cmd As New SqlClient.SqlCommand("DELETE FROM DLM_Blattformat", DLM.sqlConnection)
        cmd.ExecuteNonQuery()

        Dim OleDbDataReader As System.Data.OleDb.OleDbDataReader
        Try
            ' XLSReadOpen reads the first worksheet and takes its first row as the header. The
            ' columns are then read by position: 0 Template, 1 Blattformat, 2 VersatzX, 3
            ' VersatzY, 4 Schriftkopftabelle.
            OleDbDataReader = XLSReadOpen(strfilename, DLM)
        Catch ex As Exception
            Utils.ExceptionBox("Die Blattformate können nicht eingelesen werden.", ex)
            Return
        End Try
        If OleDbDataReader Is Nothing Then
            MsgBox("Die Blattformate können nicht eingelesen werden.", MsgBoxStyle.Critical, "Fehler")
            Return
        End If

        Dim readFailed As Integer = 0
        Dim readSuccessful As Integer = 0
        Do While OleDbDataReader.Read()
            ' A new command is built for each row because its parameters are added per row.
            ' Reusing one command would add the same parameter names a second time.
            Dim cmdWrite As New SqlClient.SqlCommand("INSERT INTO DLM_Blattformat (Template, Blattformat, VersatzX, VersatzY, Schriftkopftabelle) Values(@Template, @Blattformat, @VersatzX, @VersatzY, @Schriftkopftabelle)", DLM.sqlConnection)
            Try
                With cmdWrite.Parameters
                    ' An empty cell arrives as DBNull, and CStr of DBNull throws, so an empty
                    ' Template or Blattformat is stored as an empty string instead of failing the
                    ' row. Neither value is shortened.
                    Dim Template As String = ""
                    Try
                        Template = CStr(OleDbDataReader.GetValue(0))
                    Catch ex As Exception
                    End Try
                    .Add("@Template", SqlDbType.NVarChar).Value = (Template)

                    Dim Blattformat As String = ""
                    Try
                        Blattformat = CStr(OleDbDataReader.GetValue(1))
                    Catch ex As Exception
                    End Try
                    .Add("@Blattformat", SqlDbType.NVarChar).Value = (Blattformat)

                    ' GetDouble throws on an empty or text cell. Such a row goes to the Catch
                    ' below, is counted as failed and is skipped, and the loop goes on with the
                    ' next row.
                    .Add("@VersatzX", SqlDbType.Float).Value = (OleDbDataReader.GetDouble(2))
                    .Add("@VersatzY", SqlDbType.Float).Value = (OleDbDataReader.GetDouble(3))
                    ' The title-block table name is cut to 63 characters to fit NVARCHAR(63). An
                    ' empty cell here throws in CStr and also counts as a failed row.
                    .Add("@Schriftkopftabelle", SqlDbType.NVarChar).Value = Strings.Left(CStr(OleDbDataReader.GetValue(4)), 63)
                End With
                cmdWrite.ExecuteNonQuery()
                readSuccessful += 1
            Catch
                readFailed += 1
            End Try
        Loop
        OleDbDataReader.Close()

        Dim s As String = ""
        If readFailed > 0 Then
            s = String.Format("{0} Zeilen der Excel-Tabelle enthielten fehlerhafte Daten und konnten nicht in die Datenbank eingefügt werden.", readFailed)
        End If
        ' Worked example: 10 data rows, 2 of them with an empty VersatzX, report 8 rows imported
        ' plus the sentence that 2 rows held bad data.
        MsgBox(String.Format("{0} Daten zum Blattformat wurden in die Tabelle eingelesen. {1}", readSuccessful, s), MsgBoxStyle.Information, "Blattformat")
    End Sub


    ''' <summary>
    ''' Same order as the import: the file is chosen first, then the DLM is fetched, and its
    ''' connection is closed in the Finally.
    ''' </summary>
    Private Sub ButtonBlattformatExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBlattformatExport.Click
        Dim DLM As DLM
        Dim FNameBlattFormat As String
        With SaveFileDialog1
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .FileName = "Blattformat.xls"
            .Title = "Excel-Datei für Blattformat auswählen"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                FNameBlattFormat = .FileName
            Else
                Exit Sub
            End If
        End With
        DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                WriteBlattformatExcel(DLM, FNameBlattFormat)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahemfehler beim Schreiben der Blattformate.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Items gives the sheet's column names and OLE DB column types for a new sheet. RecordI holds
    ''' the key, Template plus Blattformat, that XLSWrite matches to choose between update and
    ''' insert. ValuesBlatt must use the same keys as Items. The sheet column is spelled
    ''' "Schrifkopftabelle", unlike the database column.
    ''' </summary>
    Private Sub WriteBlattformatExcel(ByVal DLM As DLM, ByVal FNameBlattFormat As String)
        Dim RecordI As New Dictionary(Of String, String)
        Dim ItemsBlatt As New Dictionary(Of String, String)

        Dim ValuesBlatt As New Dictionary(Of String, String)

        ItemsBlatt.Clear()
        ItemsBlatt.Add("Template", "char(255)")
        ItemsBlatt.Add("Blattformat", "char(255)")
        ItemsBlatt.Add("VersatzX", "Double")
        ItemsBlatt.Add("VersatzY", "Double")
        ItemsBlatt.Add("Schrifkopftabelle", "char(255)")
        ' XLSCreateOpen deletes any existing file of that name first. It also calls GetDLM itself,
        ' which opens a second database connection and closes it again.
        Dim XLSBlatt As SXLS = XLSCreateOpen(FNameBlattFormat, ItemsBlatt)

        Dim key As String
        Dim part_key As String
        Dim strSchriftkopf As String

        Dim x As Double
        Dim y As Double
        ' The DLM's connection is opened only if it is closed, so one that is already open is
        ' reused as it is.
        If DLM.sqlConnection.State = ConnectionState.Closed Then DLM.sqlConnection.Open()

        Dim cmd As New SqlClient.SqlCommand("SELECT Template, Blattformat, VersatzX, VersatzY, Schriftkopftabelle FROM DLM_Blattformat", DLM.sqlConnection)
        Dim dsReader As SqlClient.SqlDataReader = cmd.ExecuteReader
        Try
            part_key = Nothing
            key = Nothing
            strSchriftkopf = Nothing

            Do While dsReader.Read()
                ' A NULL offset makes CDbl throw, which ends the whole export. The reader is
                ' closed in the Finally, and the exception reaches the handler's exception box.
                x = CDbl(dsReader("VersatzX"))
                y = CDbl(dsReader("VersatzY"))
                ' ToString turns DBNull into an empty string, so an empty database cell is
                ' exported as empty text rather than raising an error.
                strSchriftkopf = dsReader("Schriftkopftabelle").ToString
                part_key = dsReader("Template").ToString
                key = dsReader("Blattformat").ToString

                If Not strSchriftkopf Is Nothing Then
                    RecordI.Clear()
                    RecordI.Add("Template", part_key)
                    RecordI.Add("Blattformat", key)

                    ValuesBlatt.Clear()
                    ValuesBlatt.Add("Template", part_key)
                    ValuesBlatt.Add("Blattformat", key)
                    ValuesBlatt.Add("VersatzX", x.ToString)
                    ValuesBlatt.Add("VersatzY", y.ToString)
                    ValuesBlatt.Add("Schrifkopftabelle", strSchriftkopf)

                    ' Reassigned because SXLS is a Structure. Without it, records_written in
                    ' XLSBlatt stays 0 and the closing message reports 0 rows.
                    XLSBlatt = XLSWrite(XLSBlatt, RecordI, ItemsBlatt, ValuesBlatt)
                Else
                    Throw New Exception
                End If
            Loop
        Finally
            dsReader.Close()
        End Try
        dsReader = Nothing
        ' Closing the connection is what finishes the workbook file. XLSClose also shows how many
        ' writes were made.
        XLSClose(XLSBlatt)

    End Sub

    ''' <summary>
    ''' The file is chosen before GetDLM is called. Only when the table already existed does the
    ''' user have to confirm that its rows will be deleted. A No returns inside the Try, and the
    ''' Finally still closes the connection.
    ''' </summary>
    Private Sub ButtonSchriftkopfvorlagen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSchriftkopfvorlagen.Click
        Dim FNameEigenschaften As String
        Dim TableName As String
        With OpenFileDialog2
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .FileName = "Properties.xls"
            .Multiselect = False
            .Title = "Excel-Datei für Behandlung der Eigenschaften auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                FNameEigenschaften = .FileName
            Else
                Exit Sub
            End If
        End With

        ' The table name is fixed here and passed down, so creation, deletion and insertion all
        ' use the same name.
        TableName = "DLM_Schriftkopf"
        Dim DLM As DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                Try
                    If MaybeCreateSchriftKopf(DLM, TableName) Then
                        'Tabelle vorhanden; also löschen wir die Daten und rehinen die Datei ein.
                        If MsgBox(String.Format("Alle bereits eingetragenen Daten in den Eigenschaftsbeschreibungen werden gelöscht. Möchten Sie den Vorgang fortsetzen?"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Bestätigen") <> MsgBoxResult.Yes Then
                            'Einlesen wurde abgebrochen.
                            Return
                        End If
                    Else
                        'Tabelle wurde gerade erstellt und enthält somit keine Daten. Es besteht kein Grund die Daten erst zu löschen.
                    End If

                Catch ex As Exception
                    MsgBox(String.Format("Die Tabelle konnte nicht erstellt werden. Meldung: {0}{1}", ex.Message(), DatabaseUsers.CrLf), MsgBoxStyle.Critical, "Fataler Fehler")
                    Return
                End Try
                ReadSchriftkopfXExcel(DLM, FNameEigenschaften, TableName)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahemfehler beim Einlesen der Eigenschaftsbeschreibungen.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Legt bei Bedarf das TabelleObjekt in der Datenbank an.
    ''' </summary>
    ''' <param name="DLM">Die Datenbankanbindung.</param>
    ''' <param name="TableName">Der Name der Tabelle</param>
    ''' <returns>True, falls die Tabelle schon vorhanden ist und somit nur zu aktualisieren.</returns>
    ''' <remarks>_</remarks>
    Private Function MaybeCreateSchriftKopf(ByVal DLM As DLM, ByVal TableName As String) As Boolean
        ' Any SqlException from the probe is taken to mean the table is missing, and it is
        ' created. Other exceptions leave the function and reach the caller's "could not be
        ' created" box. True is returned for an existing table even when it has no rows.
        Try
            Dim command As New SqlClient.SqlCommand("SELECT * FROM " & TableName, DLM.sqlConnection)
            command.ExecuteScalar()
            'Tabelle bereits vorhanden
            Return True

        Catch ex As SqlClient.SqlException
            'Tabelle muß neu erstellt werden.

            Dim server2 As SQLDMO.SQLServer2 = Nothing
            Try
                Try
                    ' The same SQLDMO rights check as for DLM_Blattformat: a failure to connect
                    ' becomes a single message about missing administrator rights.
                    server2 = CreateObject("SQLDMO.SQLServer")
                    server2.LoginSecure = True
                    server2.Connect(DLM.ServerName)
                Catch readEx As Exception
                    Throw New Exception("Sie haben keine Berechtigung zum Erstellen von Tabellen auf dem Server, oder die Berechtigung konnte nicht festgestellt werden. Stellen Sie sicher, daß sie auf dem Server Administrator-Rechte besitzen.")
                End Try

                ' The columns match the 16 parameters of the INSERT in ReadSchriftkopfXExcel.
                ' ID_Nr defaults to an empty string and the BIT flags default to 0, but those
                ' defaults apply only when a column is left out of an INSERT.
                Dim strSQL As String = "CREATE TABLE " & TableName & "(Name NVARCHAR(63), ID_Nr NVARCHAR(16) DEFAULT '', Bezeichnung NVARCHAR(63), Ja_Nein BIT DEFAULT 0, UrsprungX FLOAT, UrsprungY FLOAT, Breite FLOAT, Hoehe FLOAT, MaxZeichen FLOAT, L_Z_R NVARCHAR(1), Schriftart NVARCHAR(63), Schriftgrad FLOAT, Fett BIT DEFAULT 0, Kursiv BIT DEFAULT 0, Unterstrichen BIT DEFAULT 0, Farbe FLOAT)"
                Dim cmd As New SqlClient.SqlCommand(strSQL, DLM.sqlConnection)
                cmd.ExecuteNonQuery()

                Try
                    Dim user As String
                    For Each user In {"DLM_SldEdgePruefer", "DLM_SldEdgeViewers", "DLM_SldEdgeUsers"}

                        server2.Databases.Item("DLM_SldEdge").Tables.Item(TableName).Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, user)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item(TableName).Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, user)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item(TableName).Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, user)
                        server2.Databases.Item("DLM_SldEdge").Tables.Item(TableName).Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_AllObjectPrivs, user)

                    Next user
                Catch ex2 As Exception
                    MsgBox(String.Format("Fehler beim Setzen der Zugriffsberechtigungen für die Tabelle {0}.  Meldung: {1}{2}", TableName, ex2.Message, DatabaseUsers.CrLf), MsgBoxStyle.Information, "Hinweis")
                End Try
            Finally
                server2.Close()
            End Try
            Return False
        End Try
    End Function

    Private Sub ReadSchriftkopfXExcel(ByVal DLM As DLM, ByVal Filename As String, ByVal TableName As String)
        ' Every row is deleted before the workbook is opened, so an unreadable file leaves the
        ' table empty.
        Dim cmd As New SqlClient.SqlCommand("DELETE FROM " & TableName, DLM.sqlConnection)
        cmd.ExecuteNonQuery()

        Dim OleDbDataReader As System.Data.OleDb.OleDbDataReader

        Try
            OleDbDataReader = XLSReadOpen(Filename, DLM)
        Catch ex As Exception
            MsgBox(ex.Message & DatabaseUsers.CrLf & "Die Eigenschaften Vorlagen können nicht eingelesen werden.", MsgBoxStyle.Critical, "Fehler")
            Return
        End Try
        If OleDbDataReader Is Nothing Then
            MsgBox("Die Eigenschaften Vorlagen können nicht eingelesen werden.", MsgBoxStyle.Critical, "Fehler")
            Return
        End If
        Dim i As Integer ' ReaderColumn
        Dim readSuccessful As Integer = 0

        ' Zeilen starts at 1 and goes up before each row is read, so the first data row is
        ' reported as row 2, the sheet row below the header. The third data row is reported as row
        ' 4.
        Dim Zeilen As Integer = 1
        While OleDbDataReader.Read()
            Dim cmdWrite As New SqlClient.SqlCommand("INSERT INTO " & TableName & " (Name, ID_Nr, Bezeichnung, Ja_Nein, UrsprungX, UrsprungY, Breite, Hoehe, MaxZeichen, L_Z_R, Schriftart, Schriftgrad, Fett, Kursiv, Unterstrichen, Farbe) Values(@Name, @ID_Nr, @Bezeichnung, @Ja_Nein, @UrsprungX, @UrsprungY, @Breite, @Hoehe, @MaxZeichen, @L_Z_R, @Schriftart, @Schriftgrad, @Fett, @Kursiv, @Unterstrichen, @Farbe)", DLM.sqlConnection)
            Try
                With cmdWrite.Parameters

                    Zeilen += 1
                    i = 0
                    ' Columns are read by position, A to P, in the INSERT's order, and i tracks
                    ' the current column for the error message. GetString throws on an empty or
                    ' numeric cell, so such a cell fails the row.
                    .Add("@Name", SqlDbType.NVarChar).Value = OleDbDataReader.GetString(i)

                    i += 1
                    ' GetValue accepts a number or an empty cell. A DBNull is inserted as SQL
                    ' NULL, because the column is named explicitly and so its default does not
                    ' apply.
                    .Add("@ID_Nr", SqlDbType.NVarChar).Value = OleDbDataReader.GetValue(i)

                    i += 1
                    .Add("@Bezeichnung", SqlDbType.NVarChar).Value = OleDbDataReader.GetString(i)

                    i += 1
                    ' The flag cells go through s2b, so text such as "Wahr" or "FALSCH" and real
                    ' Boolean cells are all accepted.
                    .Add("@Ja_Nein", SqlDbType.Bit).Value = s2b(OleDbDataReader.GetValue(i))

                    i += 1
                    .Add("@UrsprungX", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@UrsprungY", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@Breite", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@Hoehe", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@MaxZeichen", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@L_Z_R", SqlDbType.NVarChar).Value = OleDbDataReader.GetString(i)

                    i += 1
                    .Add("@Schriftart", SqlDbType.NVarChar).Value = OleDbDataReader.GetString(i)

                    i += 1
                    .Add("@Schriftgrad", SqlDbType.Float).Value = OleDbDataReader.GetDouble(i)

                    i += 1
                    .Add("@Fett", SqlDbType.Bit).Value = s2b(OleDbDataReader.GetValue(i))

                    i += 1
                    .Add("@Kursiv", SqlDbType.Bit).Value = s2b(OleDbDataReader.GetValue(i))

                    i += 1
                    .Add("@Unterstrichen", SqlDbType.Bit).Value = s2b(OleDbDataReader.GetValue(i))

                    i += 1
                    Try
                        ' Swaps the lowest and third bytes of the colour and keeps the middle
                        ' byte. Bits above 24 are dropped. Example: 0x123456 (1193046) gives
                        ' 0x560000 Or 0x3400 Or 0x12, which is 0x563412 (5649426). The export
                        ' applies the same swap, and the swap undoes itself, so a round trip
                        ' restores the value.
                        Dim fc1 As Integer = CInt(OleDbDataReader.GetDouble(i))
                        Dim fc2 As Integer = (fc1 And &HFF) << 16
                        Dim fc3 As Integer = (fc1 And &HFF00)
                        Dim fc4 As Integer = (fc1 And &HFF0000) >> 16
                        fc1 = fc2 Or fc3 Or fc4
                        .Add("@Farbe", SqlDbType.Float).Value = fc1
                    Catch ex As Exception
                        ' An empty cell, a non-numeric cell or a value too large for CInt is
                        ' stored as colour 0 rather than failing the row.
                        .Add("@Farbe", SqlDbType.Float).Value = 0
                    End Try
                End With
                cmdWrite.ExecuteNonQuery()
                readSuccessful += 1
            Catch ex As Exception
                ' Unlike the sheet-format import, each failing row shows its own dialog with the
                ' row and column letter, Chr(Asc("A") + i), and the loop continues. For example, i
                ' = 4 names column E.
                Utils.ExceptionBox(String.Format("Zeile {0}, Spalte {1} wurde nicht eingelesen", Zeilen, Chr(Asc("A") + i)), ex)
            End Try
        End While

        OleDbDataReader.Close()
        MsgBox(String.Format("{0} Zeilen zur Eigenschaftsbehandlung wurden eingelesen.", readSuccessful), MsgBoxStyle.Information, "Eigenschaftsbehandlung eingelesen")
    End Sub

    ''' <summary>
    ''' Converts a cell value to a Boolean. For strings the checks run in order: "wahr" and "falsch"
    ''' exactly, then a leading w or t for True and f for False, all without regard to case. "TRUE"
    ''' gives True, "False" gives False, and "ja" or an empty string give False. Boolean values pass
    ''' through. Any other type, such as a numeric cell holding 1, gives False.
    ''' </summary>
    Private Function s2b(ByVal s As Object) As Boolean
        If TypeOf s Is String Then
            If s.ToLower = "wahr" Then Return True
            If s.ToLower = "falsch" Then Return False
            If s.ToLower.StartsWith("w") Then Return True
            If s.ToLower.StartsWith("f") Then Return False
            If s.ToLower.StartsWith("t") Then Return True
        ElseIf TypeOf s Is Boolean Then
            Return CBool(s)
        End If
        Return False
    End Function

    ''' <summary>
    ''' The same pattern as the other exports: the file is chosen first, then the DLM is fetched,
    ''' and its connection is closed in the Finally.
    ''' </summary>
    Private Sub ButtonEigenschaftenExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEigenschaftenExport.Click
        Dim DLM As DLM
        Dim FNameEigenschaften As String
        With SaveFileDialog1
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .FileName = "Properties.xls"
            .Title = "Excel-Datei der Eigenschaften auswählen"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                FNameEigenschaften = .FileName
            Else
                Exit Sub
            End If
        End With

        DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                WriteEigenschaftenExcel(DLM, FNameEigenschaften)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahemfehler beim Schreiben der Blattformate.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The sheet's column order equals the order in which ReadSchriftkopfXExcel reads by position,
    ''' so an exported file can be imported again. Some names differ from the database: Art holds
    ''' ID_Nr, Meta holds Bezeichnung, Anzeigen holds Ja_Nein, Höhe holds Hoehe, AnzahlZeichen holds
    ''' MaxZeichen and Bündigkeit holds L_Z_R.
    ''' </summary>
    Private Sub WriteEigenschaftenExcel(ByVal DLM As DLM, ByVal FNameEigenschaften As String)
        Dim RecordI As New Dictionary(Of String, String)
        Dim ItemsEig As New Dictionary(Of String, String)
        Dim ValuesEig As New Dictionary(Of String, String)

        ItemsEig.Clear()
        ItemsEig.Add("Name", "char(255)")
        ItemsEig.Add("Art", "char(255)")
        ItemsEig.Add("Meta", "char(255)")
        ItemsEig.Add("Anzeigen", "char(255)")
        ItemsEig.Add("UrsprungX", "Double")
        ItemsEig.Add("UrsprungY", "Double")
        ItemsEig.Add("Breite", "Double")
        ItemsEig.Add("Höhe", "Double")
        ItemsEig.Add("AnzahlZeichen", "Double")
        ItemsEig.Add("Bündigkeit", "char(255)")
        ItemsEig.Add("Schriftart", "char(255)")
        ItemsEig.Add("Schriftgrad", "Double")
        ItemsEig.Add("Fett", "char(255)")
        ItemsEig.Add("Kursiv", "char(255)")
        ItemsEig.Add("Unterstrichen", "char(255)")
        ItemsEig.Add("Farbe", "Double")


        ' Any existing file of this name is deleted inside XLSCreateOpen before the new sheet is
        ' made.
        Dim XLSEig As SXLS = XLSCreateOpen(FNameEigenschaften, ItemsEig)

        Dim key As String
        Dim fc1 As Integer, fc2 As Integer, fc3 As Integer, fc4 As Integer
        Dim x As Double
        If DLM.sqlConnection.State = ConnectionState.Closed Then DLM.sqlConnection.Open()

        Dim cmd As New SqlClient.SqlCommand("SELECT * FROM DLM_Schriftkopf", DLM.sqlConnection)
        Dim dsReader As SqlClient.SqlDataReader = cmd.ExecuteReader
        Try
            Do While dsReader.Read()
                key = dsReader("Name").ToString

                If Not key Is Nothing Then
                    RecordI.Clear()
                    RecordI.Add("Name", key)
                    ' A row is matched on Name plus Bezeichnung, so two database rows that share
                    ' both values end up in one sheet row.
                    RecordI.Add("Meta", dsReader("Bezeichnung").ToString)

                    ValuesEig.Clear()
                    ValuesEig.Add("Name", key)
                    ValuesEig.Add("Art", dsReader("ID_Nr").ToString)
                    ValuesEig.Add("Meta", dsReader("Bezeichnung").ToString)
                    ' A BIT value turns into "True" or "False" here. On import s2b maps these back
                    ' through their leading t or f.
                    ValuesEig.Add("Anzeigen", dsReader("Ja_Nein").ToString)
                    x = CDbl(dsReader("UrsprungX"))
                    ValuesEig.Add("UrsprungX", x.ToString)
                    x = CDbl(dsReader("UrsprungY"))
                    ValuesEig.Add("UrsprungY", x.ToString)
                    x = CDbl(dsReader("Breite"))
                    ValuesEig.Add("Breite", x.ToString)
                    x = CDbl(dsReader("Hoehe"))
                    ValuesEig.Add("Höhe", x.ToString)
                    x = CDbl(dsReader("MaxZeichen"))
                    ValuesEig.Add("AnzahlZeichen", x.ToString)
                    ValuesEig.Add("Bündigkeit", dsReader("L_Z_R").ToString)
                    ValuesEig.Add("Schriftart", dsReader("Schriftart").ToString)
                    x = CDbl(dsReader("Schriftgrad"))
                    ValuesEig.Add("Schriftgrad", x.ToString)
                    ValuesEig.Add("Fett", dsReader("Fett").ToString)
                    ValuesEig.Add("Kursiv", dsReader("Kursiv").ToString)
                    ValuesEig.Add("Unterstrichen", dsReader("Unterstrichen").ToString)
                    ' The same byte swap as the import, which undoes it. A NULL colour makes CInt
                    ' throw and ends the export.
                    fc1 = CInt(dsReader("Farbe"))
                    fc2 = (fc1 And &HFF) << 16
                    fc3 = (fc1 And &HFF00)
                    fc4 = (fc1 And &HFF0000) >> 16
                    fc1 = fc2 Or fc3 Or fc4
                    ValuesEig.Add("Farbe", fc1.ToString)
                    XLSEig = XLSWrite(XLSEig, RecordI, ItemsEig, ValuesEig)
                Else
                    Throw New Exception
                End If
            Loop
        Finally
            dsReader.Close()
        End Try
        dsReader = Nothing
        XLSClose(XLSEig)

    End Sub


    ''' <summary>
    ''' Kategorien Erstellung(Kategorien_*.xls) einlesen
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ButtonKategoriesierungschema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonKategoriesierungschema.Click
        ' The category group is taken from the chosen file's name, which must be exactly one of
        ' the three names below. Any other name is refused before the database is touched.
        With OpenFileDialog2
            .Reset()
            .Filter = "Excel-Tabelle Kategorien (Kategorien_*.xls)|Kategorien_*.xls"
            .Multiselect = False
            .Title = "Excel-Tabelle mit Kategorienschema auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim KatGruppe As KatType
                Select Case Path.GetFileName(.FileName)
                    Case "Kategorien_Bauteile.xls"
                        KatGruppe = KatType.Bauteile
                    Case "Kategorien_Baugruppen.xls"
                        KatGruppe = KatType.Baugruppen
                    Case "Kategorien_Zeichnungen.xls"
                        KatGruppe = KatType.Zeichnungen
                    Case Else
                        MsgBox("Es wurde eine falsche Datei ausgewählt. Die Datei muß 'Kategorien_Bauteile/Baugruppen/Zeichnungen.xls' heißen.", MsgBoxStyle.Critical, "Fehler")
                        Return
                End Select

                Try
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        ' Only the cursor and the error box are handled here. ReadKategorienExcel
                        ' fetches and closes its own DLM.
                        ReadKategorienExcel(.FileName, KatGruppe)
                    Catch ex As Exception
                        Utils.ExceptionBox("Fehler beim Einlesen der Kategorien.", ex)
                    Finally
                    End Try
                Finally
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End With

    End Sub

    ''' <summary>
    ''' Rebuilds one category table from a workbook. Columns 0 to 4 hold the level texts A to E,
    ''' followed by one alias column for each value of DLM.Hauptwert. Each level keeps a counter. A
    ''' text that differs from the same column in the previous row raises that level's counter,
    ''' resets all deeper levels to -1 and inserts one row with the full key tuple.
    ''' </summary>
    Private Sub ReadKategorienExcel(ByVal strfilename As String, ByVal iKatGruppe As KatType)

        ' DefaultButton2 makes "No" the default, because continuing drops the existing table.
        If MsgBox("Sofern ein Kategorisierungsschema bereits in der Datenbank eingetragen ist, wird dieses überschrieben! Möchten Sie fortfahren?",
                    MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Vorhandene Einträge überschreiben?") = MsgBoxResult.No Then
            Return
        End If
        Dim DLM As DLM = GetDLM()

        Me.Cursor = Cursors.WaitCursor
        ' DeleteAllKat drops and recreates the table before the workbook is read, so a read
        ' failure leaves the category table empty.
        Try
            'Tabelle löschen
            DeleteAllKat(DLM.sqlConnection, iKatGruppe)

            'Daten einlesen
            Dim OleDbDataReader As OleDb.OleDbDataReader = Nothing
            Try
                OleDbDataReader = XLSReadOpen(strfilename, DLM)
                ' These hold the current key tuple, the current row's texts and the previous row's
                ' texts. Keys start at -1, so the first new text at a level gives key 0.
                Dim aiKatKey() As Integer = {-1, -1, -1, -1, -1}
                Dim aiKatValue() As String = {"", "", "", "", ""}
                Dim aiKatValueLast() As String = {"", "", "", "", ""}

                Dim i As Integer
                Dim o As Object
                Dim iHauptWertCountMax As Integer

                Dim iHauptWert As String()
                Dim iCol As Integer, iIndx As Integer
                Do While OleDbDataReader.Read
                    Try
                        i = 0
                        Do
                            ' An empty cell is stored as an empty string, and an empty level is
                            ' skipped below. A sheet with fewer than five columns throws here,
                            ' which aborts the import through the row Catch.
                            o = OleDbDataReader.GetValue(i)
                            If o Is System.DBNull.Value Then
                                aiKatValue(i) = ""
                            Else
                                aiKatValue(i) = Trim(CStr(o))
                            End If
                            i += 1
                        Loop Until i = 5

                        'read Hauptwerte
                        iHauptWertCountMax = [Enum].GetValues(GetType(DLM.Hauptwert)).Length
                        ' Re-dimensioned for every row, so alias slots left empty by this row stay
                        ' Nothing and are inserted as NULL.
                        ReDim iHauptWert(iHauptWertCountMax - 1)

                        iCol = 5  'aiKatValue(4)
                        iIndx = iCol + iHauptWertCountMax - 1
                        For i = iCol To iIndx
                            Try
                                ' Alias columns beyond the sheet's width throw, and the Catch
                                ' treats them as empty. A sheet with fewer alias columns is
                                ' therefore still accepted.
                                o = OleDbDataReader.GetValue(i)
                            Catch
                                o = DBNull.Value
                            End Try

                            If Not (TypeOf (o) Is System.DBNull) Then
                                iHauptWert(i - iCol) = Trim(CStr(o))
                            End If

                        Next i

                        'eintragen
                        i = 0
                        Do
                            ' Worked example. The rows "Schrauben", then "",M6, then "",M8, then
                            ' "Muttern" insert (0,-1,-1,-1,-1), (0,0,-1,-1,-1), (0,1,-1,-1,-1) and
                            ' (1,-1,-1,-1,-1). A row "Schrauben",M6 after "Schrauben" inserts only
                            ' M6, because column A did not change.
                            If (aiKatValue(i) <> "") Then
                                If aiKatValue(i) <> aiKatValueLast(i) Then
                                    aiKatKey(i) += 1
                                    iIndx = i + 1
                                    Do While iIndx < 5
                                        aiKatKey(iIndx) = -1
                                        aiKatValueLast(iIndx) = ""
                                        iIndx += 1
                                    Loop
                                    ' Every level inserted from one row receives that row's alias
                                    ' array.
                                    AddLineKat(DLM.sqlConnection, iKatGruppe, aiKatKey(0), aiKatKey(1), aiKatKey(2), aiKatKey(3), aiKatKey(4), aiKatValue(i), iHauptWert)
                                End If
                            End If
                            i += 1
                        Loop Until i = 5

                        'Sub-Kat für den nächsten Bedarf kopieren
                        i = 0
                        ' Empty cells are copied into the previous-row texts as well. If column A
                        ' is left blank and a later row repeats the same parent text, that text
                        ' counts as new and gets a new key.
                        Do
                            aiKatValueLast(i) = aiKatValue(i)
                            i += 1
                        Loop Until i = 5
                    Catch ex As Exception
                        ' One bad row shows the error and ends the whole import. Rows inserted
                        ' before it remain, and the success message is skipped.
                        ExceptionBoxForm.Display("Fehler beim Eintrag der Kategorien.", ex)
                        Return
                    End Try
                Loop

                OleDbDataReader.Close()

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler")
            Finally
                OleDbDataReader.Close()
            End Try

            If iKatGruppe = KatType.Baugruppen Then
                MsgBox("Das Kategorienschema für Baugruppen wurde in die Tabelle eingelesen.", MsgBoxStyle.Information, "Einlesen Kategorienschema Baugruppen")
            ElseIf iKatGruppe = KatType.Bauteile Then
                MsgBox("Das Kategorienschema für Bauteile wurde in die Tabelle eingelesen.", MsgBoxStyle.Information, "Einlesen Kategorienschema Bauteile")
            Else
                MsgBox("Das Kategorienschema für Zeichnungen wurde in die Tabelle eingelesen.", MsgBoxStyle.Information, "Einlesen Kategorienschema Zeichnungen")
            End If

        Catch ex As Exception
            Utils.ExceptionBox("Fehler beim Einlesen der Kategorien.", ex)
        Finally
            ' GetDLM returns Nothing after its own error message, so the connection is closed only
            ' when a DLM exists.
            If DLM IsNot Nothing Then DLM.sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' TableName Zuordnung
    ''' </summary>
    ''' <param name="KatGruppe">TableName Zuordnung </param>
    ''' <returns></returns>
    ''' <remarks>_</remarks>
    Private Function KatTableName(ByVal KatGruppe As KatType) As String

        ' Maps a category group to its table name. The Zeichnungen group uses the table
        ' DLM_Kategorien_Draft. Any other value gives an empty name.
        Select Case KatGruppe
            Case KatType.Baugruppen
                Return "DLM_Kategorien_Baugruppen"
            Case KatType.Bauteile
                Return "DLM_Kategorien_Bauteile"
            Case KatType.Zeichnungen
                Return "DLM_Kategorien_Draft"
            Case Else
                Return ""
        End Select

    End Function


    ''' <summary>
    ''' Kategorien Tabelle löschen
    ''' </summary>
    ''' <param name="connDLM">Verbindung zur Datenbank</param>
    ''' <param name="iKatGruppe">Angabe der Tabelle als Katalog-Typ.</param>
    ''' <remarks>_</remarks>
    Private Sub DeleteAllKat(ByVal connDLM As SqlClient.SqlConnection, ByVal iKatGruppe As KatType)
        ' Drops the category table, ignoring only SqlException number 3701 and rethrowing every
        ' other error. It then creates the table again through CreateDatabaseForm and adds its
        ' role. The role step connects through SQLDMO to the server named in TextBoxServer, not
        ' the DLM's server.
        Dim strTableName As String = KatTableName(iKatGruppe)

        Try
            Dim cmd As New SqlClient.SqlCommand("DROP TABLE " & strTableName, connDLM)
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            If ex.Number = 3701 Then
            Else
                Throw ex
            End If
        End Try

        'Die Tabellenstruktur (Strings) kann nicht verändert werden, wenn hier Primärschlüssel verwendet werden:
        'Deshalb MigrateTable nicht sinnvoll.

        CreateDatabaseForm.Create_Table(connDLM, strTableName)

        Dim newserver As New SQLDMO.SQLServer
        newserver.LoginSecure = True
        newserver.Connect(TextBoxServer.Text)
        CreateDatabaseForm.Create_Role(newserver, strTableName)
        newserver.Close()

    End Sub

    ''' <summary>
    ''' Fügt eine Zeile in die Kategorientabelle ein.
    ''' </summary>
    ''' <param name="connDLM">Verbindung zur Datenbank</param>
    ''' <param name="KatGruppe">Angabe der Tabelle als Katalog-Typ.</param>
    ''' <param name="intKatA">Wert der Hauptkategorie A</param>
    ''' <param name="intKatB">Wert der Hauptkategorie B</param>
    ''' <param name="intKatC">Wert der Hauptkategorie C</param>
    ''' <param name="intKatD">Wert der Hauptkategorie D</param>
    ''' <param name="intKatE">Wert der Hauptkategorie E</param>
    ''' <param name="strBezeichnung">Bezeichnung</param>
    ''' <param name="Aliase">_</param>
    ''' <remarks>_</remarks>
    Private Sub AddLineKat(ByVal connDLM As SqlClient.SqlConnection, ByVal KatGruppe As KatType,
                           ByVal intKatA As Integer, ByVal intKatB As Integer, ByVal intKatC As Integer,
                           ByVal intKatD As Integer, ByVal intKatE As Integer, ByVal strBezeichnung As String,
                           ByVal Aliase() As String)
        ' Inserts one category row. Column names and parameters come from
        ' DLM.HauptwertDescrColumn, taken in enum order, so Aliase(i) lands in the column of the
        ' i-th Hauptwert value. The assert on the array length runs only in debug builds.
        Dim iHauptWert As DLM.Hauptwert
        Dim iHauptWertCountMax As Integer = [Enum].GetValues(GetType(DLM.Hauptwert)).Length
        Debug.Assert(iHauptWertCountMax = Aliase.Length)

        'TableName Zuordnung
        Dim strTableName As String = KatTableName(KatGruppe)

        ' MigrateTable is called before every single insert. Whatever it changes, the table is in
        ' that state before the INSERT runs.
        CreateDatabaseForm.MigrateTable(connDLM, strTableName)

        'insert neue Zeile
        Dim cmd As SqlClient.SqlCommand
        Dim strColumns As String = ""
        Dim strColumnsV As String = ""
        For Each iHauptWert In [Enum].GetValues(GetType(DLM.Hauptwert))
            strColumns = strColumns & ", " & DLM.HauptwertDescrColumn(iHauptWert)
            strColumnsV = strColumnsV & ", @" & DLM.HauptwertDescrColumn(iHauptWert)
        Next iHauptWert
        ' Example of the statement's shape: INSERT INTO DLM_Kategorien_Bauteile (Kategorie_A, …,
        ' Bezeichnung, <one column per Hauptwert>) Values(@Kategorie_A, …, @Bezeichnung, @<same
        ' names>).
        cmd = New SqlClient.SqlCommand("INSERT INTO " & strTableName &
                                       " (Kategorie_A, Kategorie_B, Kategorie_C, Kategorie_D, Kategorie_E, Bezeichnung" & strColumns &
                                       ") Values(@Kategorie_A, @Kategorie_B, @Kategorie_C, @Kategorie_D, @Kategorie_E, @Bezeichnung" & strColumnsV & ")", connDLM)


        With cmd.Parameters
            .Add("@Kategorie_A", SqlDbType.Int).Value = (intKatA)
            .Add("@Kategorie_B", SqlDbType.Int).Value = (intKatB)
            .Add("@Kategorie_C", SqlDbType.Int).Value = (intKatC)
            .Add("@Kategorie_D", SqlDbType.Int).Value = (intKatD)
            .Add("@Kategorie_E", SqlDbType.Int).Value = (intKatE)
            ' The name is cut to 63 characters, and each alias below to 123.
            .Add("@Bezeichnung", SqlDbType.NVarChar).Value = Strings.Left(strBezeichnung, 63)

            Dim i As Integer = 0
            Dim objValue As Object
            For Each iHauptWert In [Enum].GetValues(GetType(DLM.Hauptwert))
                objValue = System.DBNull.Value
                ' A Nothing alias, from an empty or missing cell, is stored as NULL.
                If Not (Aliase(i) Is Nothing) Then objValue = Strings.Left(Aliase(i), 123)
                .Add("@" & DLM.HauptwertDescrColumn(iHauptWert), SqlDbType.NVarChar).Value = (objValue)
                i += 1
            Next iHauptWert
        End With
        cmd.ExecuteNonQuery()
    End Sub
    Private Sub ButtonKategorisierungExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonKategorisierungExport.Click
        ' Opens the export menu just below the button.
        ContextMenuKategorie.Show(ButtonKategorisierungExport, New Drawing.Point(0, ButtonKategorisierungExport.Height))
    End Sub


    ' User hat einen der drei Kategorisierungsexporte ausgewählt.
    Private Sub MenuItemBaugruppen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemBaugruppen.Click
        KategorisierungExport("Kategorien_Baugruppen.xls")
    End Sub
    Private Sub MenuItemBauteile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemBauteile.Click
        KategorisierungExport("Kategorien_Bauteile.xls")
    End Sub
    Private Sub MenuItemZeichnungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemZeichnungen.Click
        KategorisierungExport("Kategorien_Zeichnungen.xls")
    End Sub

    ''' <summary>
    ''' The category group comes from the suggested file name that the menu item passes in, not from
    ''' what the user types in the dialog. The saved file may therefore have any name. The Case Else
    ''' branch applies only to other names passed in.
    ''' </summary>
    Private Sub KategorisierungExport(ByVal FileName As String)
        With SaveFileDialog1
            .Reset()
            .Filter = "Excel Datei|*.xls"
            .FileName = FileName
            .Title = "Excel-Tabelle mit Kategorienschema auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim iKatGruppe As KatType
                Select Case FileName
                    Case "Kategorien_Bauteile.xls"
                        iKatGruppe = KatType.Bauteile
                    Case "Kategorien_Baugruppen.xls"
                        iKatGruppe = KatType.Baugruppen
                    Case "Kategorien_Zeichnungen.xls"
                        iKatGruppe = KatType.Zeichnungen
                    Case Else
                        MsgBox("Es wurde eine falsche Datei ausgewählt. Die Datei muß 'Kategorien_Bauteile/Baugruppen/Zeichnungen.xls' heißen.", MsgBoxStyle.Critical, "Fehler")
                        Return
                End Select

                Try
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        ' The path actually chosen in the dialog is used for the file itself.
                        WriteKategorisierungExportExcel(.FileName, iKatGruppe)
                    Catch ex As Exception
                        Utils.ExceptionBox("Fehler beim Einlesen der Kategorien.", ex)
                    Finally
                    End Try
                Finally
                    Me.Cursor = Cursors.Default
                End Try

            End If
        End With

    End Sub


    ''' <summary>
    ''' Does the reverse of ReadKategorienExcel. Sorting by the five keys puts a parent before its
    ''' children, because -1 sorts before 0: (0,-1,…) comes before (0,0,…). Each row's name goes
    ''' into the column of its deepest level with a key above -1, and the other level columns stay
    ''' empty, which is the layout the import expects.
    ''' </summary>
    Private Sub WriteKategorisierungExportExcel(ByVal FNameKategorie As String, ByVal iKatGruppe As KatType)
        Dim RecordI As New Dictionary(Of String, String)
        Dim ItemsKategorie As New Dictionary(Of String, String)
        Dim ValuesKategorie As New Dictionary(Of String, String)

        ItemsKategorie.Clear()
        ItemsKategorie.Add("Kat_A", "char(255)")
        ItemsKategorie.Add("Kat_B", "char(255)")
        ItemsKategorie.Add("Kat_C", "char(255)")
        ItemsKategorie.Add("Kat_D", "char(255)")
        ItemsKategorie.Add("Kat_E", "char(255)")
        ItemsKategorie.Add("Alias_a", "char(255)")
        ItemsKategorie.Add("Alias_b", "char(255)")
        ItemsKategorie.Add("Alias_c", "char(255)")
        ItemsKategorie.Add("Alias_d", "char(255)")
        ItemsKategorie.Add("Alias_e", "char(255)")
        ItemsKategorie.Add("Alias_f", "char(255)")
        ItemsKategorie.Add("Alias_g", "char(255)")

        ' The sheet gets five level columns and seven alias columns, Alias_a to Alias_g, which are
        ' read below by those exact database column names.
        Dim XLSKategorie As SXLS = XLSCreateOpen(FNameKategorie, ItemsKategorie)

        'Daten eintragen
        Dim DLM As DLM = GetDLM()

        ' This method gets its own DLM and closes the connection in its Finally, because the
        ' calling handler does not hold one.
        Dim strDesc As String
        Dim iKatA As Integer, iKatB As Integer, iKatC As Integer, iKatD As Integer, iKatE As Integer
        Dim aiKatHauptwert() As Integer
        Dim aiKatValue() As String
        Dim i As Integer
        If DLM.sqlConnection.State = ConnectionState.Closed Then DLM.sqlConnection.Open()

        Dim cmd As New SqlClient.SqlCommand("SELECT * FROM " & KatTableName(iKatGruppe) &
                                            " ORDER BY Kategorie_A, Kategorie_B, Kategorie_C, Kategorie_D, Kategorie_E", DLM.sqlConnection)
        Dim dsReader As SqlClient.SqlDataReader = cmd.ExecuteReader

        Try
            Do While dsReader.Read()
                iKatA = CInt(dsReader("Kategorie_A"))
                iKatB = CInt(dsReader("Kategorie_B"))
                iKatC = CInt(dsReader("Kategorie_C"))
                iKatD = CInt(dsReader("Kategorie_D"))
                iKatE = CInt(dsReader("Kategorie_E"))

                strDesc = dsReader("Bezeichnung").ToString

                If Not strDesc Is Nothing Then

                    aiKatHauptwert = New Integer() {-1, -1, -1, -1, -1}
                    aiKatHauptwert(0) = iKatA
                    aiKatHauptwert(1) = iKatB
                    aiKatHauptwert(2) = iKatC
                    aiKatHauptwert(3) = iKatD
                    aiKatHauptwert(4) = iKatE

                    aiKatValue = New String() {"", "", "", "", ""}
                    ' Searches from level E down. For example, (0,1,-1,-1,-1) stops at i = 1, so
                    ' the name goes into Kat_B.
                    i = 4
                    Do
                        If aiKatHauptwert(i) > -1 Then
                            aiKatValue(i) = strDesc
                            Exit Do
                        End If
                        i -= 1
                    Loop Until i < 0

                    RecordI.Clear()
                    RecordI.Add("Kat_A", aiKatValue(0))
                    RecordI.Add("Kat_B", aiKatValue(1))
                    RecordI.Add("Kat_C", aiKatValue(2))
                    RecordI.Add("Kat_D", aiKatValue(3))
                    RecordI.Add("Kat_E", aiKatValue(4))

                    ValuesKategorie.Clear()
                    ValuesKategorie.Add("Kat_A", aiKatValue(0))
                    ValuesKategorie.Add("Kat_B", aiKatValue(1))
                    ValuesKategorie.Add("Kat_C", aiKatValue(2))
                    ValuesKategorie.Add("Kat_D", aiKatValue(3))
                    ValuesKategorie.Add("Kat_E", aiKatValue(4))

                    ' A NULL alias is exported as an empty cell, and the import reads an empty
                    ' cell back as NULL.
                    ValuesKategorie.Add("Alias_a", dsReader("Alias_a").ToString)
                    ValuesKategorie.Add("Alias_b", dsReader("Alias_b").ToString)
                    ValuesKategorie.Add("Alias_c", dsReader("Alias_c").ToString)
                    ValuesKategorie.Add("Alias_d", dsReader("Alias_d").ToString)
                    ValuesKategorie.Add("Alias_e", dsReader("Alias_e").ToString)
                    ValuesKategorie.Add("Alias_f", dsReader("Alias_f").ToString)
                    ValuesKategorie.Add("Alias_g", dsReader("Alias_g").ToString)

                    XLSKategorie = XLSWrite(XLSKategorie, RecordI, ItemsKategorie, ValuesKategorie)
                Else
                    Throw New Exception
                End If
            Loop
        Finally
            dsReader.Close()
            DLM.sqlConnection.Close()
        End Try
        dsReader = Nothing
        XLSClose(XLSKategorie)
    End Sub

    Private Sub ButtonUserEinlesen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUserEinlesen.Click
        ' Fülle Menu mit allen vorhandenen Usern
        Dim DLM As DLM = GetDLM()

        ' Lists every distinct user that has rows in DLM_Ini2, and offers them as import targets.
        Dim sqlcmd As String = "Select DISTINCT Benutzer FROM DLM_Ini2"
        Dim cmd As New SqlClient.SqlCommand(sqlcmd, DLM.sqlConnection)

        ' Clearing the menu also drops the items from the last opening together with their
        ' handlers. Each item is then wired again to UserEinlesen.
        ContextMenuUserName.MenuItems.Clear()
        Dim username As String
        Dim MenuItem As MenuItem
        Dim dsReader As SqlClient.SqlDataReader = cmd.ExecuteReader
        Do While dsReader.Read()
            username = dsReader("Benutzer").ToString
            ' Empty user names are skipped. NULL arrives through ToString as an empty string, so
            ' it is skipped as well.
            If Not username.Equals("") Then
                ContextMenuUserName.MenuItems.Add(username)
            End If
        Loop
        dsReader.Close()
        DLM.sqlConnection.Close()
        dsReader = Nothing

        For Each MenuItem In ContextMenuUserName.MenuItems
            AddHandler MenuItem.Click, AddressOf UserEinlesen
        Next MenuItem

        ContextMenuUserName.Show(ButtonUserEinlesen, New Drawing.Point(0, ButtonUserEinlesen.Height))
    End Sub

    Private Sub UserEinlesen(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FNameUser As String
        ' The chosen menu item's text is the user name whose settings are replaced.
        Dim menuitem As MenuItem = CType(sender, MenuItem)
        With OpenFileDialog2
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .Multiselect = False
            .FileName = "User.xls"
            .Title = "Excel-Datei der Benutzereinstellungen auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                FNameUser = .FileName
            Else
                Exit Sub
            End If
        End With

        Dim DLM As DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                ReadUserExcel(DLM, FNameUser, menuitem.Text)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahmefehler beim Lesen der Benutzereinstellungen.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Loads the user's current settings, overlays each sheet row (name, type, value) and saves
    ''' them all at the end, only if every row succeeded. Names are matched to ConfigItem names
    ''' exactly. Rows with an unknown name or a type other than Integer, Boolean or String are
    ''' counted as read but change nothing.
    ''' </summary>
    Friend Sub ReadUserExcel(ByVal DLM As DLM, ByVal FNameUser As String, ByVal UserName As String)
        Dim config As New ConfigClass()
        config.Load(DLM.sqlConnection, UserName)

        Dim allValues As ConfigItem() = [Enum].GetValues(GetType(ConfigItem))
        Dim names As String() = [Enum].GetNames(GetType(ConfigItem))

        Dim key As Integer
        Dim strName As String
        Dim strType As String
        Dim strvalue As String

        Dim Reader As OleDb.OleDbDataReader = Nothing
        Dim readSuccessful As Integer = 0
        Try
            Reader = XLSReadOpen(FNameUser, DLM)
            Do While Reader.Read()
                Try
                    strName = Reader.GetString(0)
                    strType = Reader.GetString(1)
                    Try
                        ' A value cell that cannot be read as text, such as an empty or numeric
                        ' cell, becomes an empty string.
                        strvalue = Reader.GetString(2)
                    Catch ex As Exception
                        strvalue = ""
                    End Try
                    key = Array.IndexOf(names, strName)
                    If key >= 0 Then
                        Dim item As ConfigItem = allValues(key)
                        ' An Integer row with an empty or non-numeric value makes CInt throw. That
                        ' shows the error and returns before Save, so none of the file's rows are
                        ' stored.
                        If strType.Equals("Integer") Then
                            config.AsInteger(item) = CInt(strvalue)
                        ElseIf strType.Equals("Boolean") Then
                            ' Only the exact text "True" gives True. "true", "1" or "Wahr" all
                            ' give False.
                            If strvalue.Equals("True") Then
                                config.AsBoolean(item) = True
                            Else
                                config.AsBoolean(item) = False
                            End If
                        ElseIf strType.Equals("String") Then
                            config.AsString(item) = strvalue
                        End If
                    End If
                    readSuccessful += 1
                Catch ex As Exception
                    ExceptionBoxForm.Display("Fehler beim Eintrag der Benutzereinstellungen.", ex)
                    Return
                End Try
            Loop
            Reader.Close()
            ' Save runs only after the whole sheet has been read, so a partial import is never
            ' written back.
            config.Save(DLM.sqlConnection)

            MsgBox(String.Format("{0} Zeilen aus " & FNameUser & " wurden für " & UserName & " übernommen.", readSuccessful), MsgBoxStyle.Information, UserName & " konfigurieren.")
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "Fehler")
        Finally
            Reader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' The same pattern as the other exports: the file is chosen first, then the DLM is fetched,
    ''' and its connection is closed in the Finally.
    ''' </summary>
    Private Sub ButtonUserExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUserExport.Click
        Dim DLM As DLM
        Dim FNameUser As String
        With SaveFileDialog1
            .Reset()
            .Filter = "Alle Excel-Dateien (*.xls)|*.xls"
            .FileName = "User.xls"
            .Title = "Excel-Datei der Benutzereinstellungen auswählen"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                FNameUser = .FileName
            Else
                Exit Sub
            End If
        End With
        DLM = GetDLM()
        If DLM Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                WriteUserExcel(DLM, FNameUser)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Ausnahemfehler beim Schreiben der Benutzereinstellungen.", ex)
            Finally
                DLM.sqlConnection.Close()
            End Try

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exports only the rows of the current login, DLM.LoginName, comparing case-insensitively. The
    ''' import, by contrast, can target any listed user, so an export from one account can be loaded
    ''' into another. Each row's type is the first non-NULL of AsBoolean, AsInteger and AsString.
    ''' </summary>
    Private Sub WriteUserExcel(ByVal DLM As DLM, ByVal FNameUser As String)
        Dim RecordI As New Dictionary(Of String, String)
        Dim ItemsUser As New Dictionary(Of String, String)
        Dim names As String()
        Dim allValues As ConfigItem()
        Dim Reader As SqlClient.SqlDataReader
        Dim cmd As SqlClient.SqlCommand
        Dim values As New Dictionary(Of String, String)
        ItemsUser.Clear()
        ItemsUser.Add("Name", "char(255)")
        ItemsUser.Add("Type", "char(255)")
        ItemsUser.Add("Wert", "char(255)")
        Dim XLSUser As SXLS = XLSCreateOpen(FNameUser, ItemsUser)
        Dim sqlcmd As String = "Select Benutzer, Name, AsBoolean, AsInteger, AsString, AsObject FROM DLM_Ini2"
        sqlcmd = sqlcmd & " WHERE  lower(Benutzer) = lower(@LoginName) ORDER BY Benutzer"
        cmd = New SqlClient.SqlCommand(sqlcmd, DLM.sqlConnection)
        cmd.Parameters.Add("@LoginName", SqlDbType.NVarChar).Value = DLM.LoginName
        Reader = cmd.ExecuteReader

        allValues = [Enum].GetValues(GetType(ConfigItem))
        names = [Enum].GetNames(GetType(ConfigItem))
        Dim username As String
        Do While Reader.Read
            Dim strName As String = Reader("Name").ToString
            username = Reader("Benutzer").ToString

            Dim key As Integer = System.Array.IndexOf(names, strName)
            If key >= 0 Then
                Dim item As ConfigItem = allValues(key)

                Dim o As Object = Nothing
                Dim strType As String = "Object"
                ' A Boolean becomes "True" or "False" through CStr, which matches the import's
                ' exact "True" check.
                If Not (Convert.IsDBNull(Reader("AsBoolean"))) Then
                    o = Reader("AsBoolean")
                    strType = "Boolean"
                ElseIf Not (Convert.IsDBNull(Reader("AsInteger"))) Then
                    o = Reader("AsInteger")
                    strType = "Integer"
                ElseIf Not (Convert.IsDBNull(Reader("AsString"))) Then
                    o = Reader("AsString")
                    strType = "String"
                ElseIf Not (Convert.IsDBNull(Reader("AsObject"))) Then
                    ' non-scalar type
                    Continue Do
                Else
                    ' A row whose four value columns are all NULL keeps the type "Object", so the
                    ' check below skips it, just like the rows that hold AsObject.
                    o = Nothing
                End If

                If Not strType.Equals("Object") Then
                    RecordI.Clear()
                    RecordI.Add("Name", strName)

                    values.Clear()
                    values.Add("Name", strName)
                    values.Add("Type", strType)
                    values.Add("Wert", CStr(o))
                    XLSUser = XLSWrite(XLSUser, RecordI, ItemsUser, values)
                End If
            End If
        Loop
        Reader.Close()
        XLSClose(XLSUser)
    End Sub

    ''' <summary>
    ''' Stellt die Verbindung zur Datenbank auf dem ausgewählten Server her und legt die Datenbank bei Bedarf an.
    ''' </summary>
    ''' <returns>Die Datenbankanbindung oder Nothing bei Fehler oder Abbruch.</returns>
    Private Function GetDLM() As DLM
        ' Builds a DLM for the server in the text box and probes it with GetRevision. On a
        ' SqlException it checks whether the database exists. If it does, the original error is
        ' rethrown, passed through by the When filter, and reported by the outer Catch. If it is
        ' missing, an admin is offered creation and others are told they lack the rights. Callers
        ' close the returned connection.
        Dim newDLM As New DLM
        Try
            Dim ServerName As String = TextBoxServer.Text
            newDLM.ServerName = ServerName
            Try
                Dim Revision As DateTime = newDLM.GetRevision()
            Catch sqlEx As SqlClient.SqlException
                Dim server As New SQLDMO.SQLServer
                server.LoginSecure = True
                Try
                    server.Connect(ServerName)
                    Dim i As Integer
                    ' SQLDMO collections are indexed from 1.
                    For i = 1 To server.Databases.Count
                        If server.Databases.Item(i).Name = DLM.DatabaseName Then Throw sqlEx
                    Next i
                    If IsAdmin(ServerName) Then
                        If MsgBox(String.Format("Die FastFinder-Datenbank '{1}' konnte auf dem ausgewählten SQL-Server '{0}' nicht gefunden werden. Soll die Datenbank jetzt angelegt werden?", ServerName, DLM.DatabaseName), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Datenbank nicht gefunden") = MsgBoxResult.Yes Then
                            Try
                                Dim df As New CreateDatabaseForm
                                ' After a successful creation, control falls through to Return
                                ' newDLM, so the caller gets the same DLM, built before the
                                ' database existed.
                                If Not df.Execute(server) Then
                                    Return Nothing
                                End If
                            Catch createEx As Exception
                                Utils.ExceptionBox("Unerwarteter Fehler beim Erstellen der Datenbank.", createEx)
                                Return Nothing
                            Finally
                                Try
                                    server.Close()
                                Catch
                                End Try
                            End Try
                        Else
                            Return Nothing
                        End If
                    Else
                        ' Users without rights get only this notice, and Nothing is returned.
                        MsgBox(String.Format("Die FastFinder-Datenbank '{0}' konnte auf dem ausgewählten Server '{1}' nicht gefunden werden. Zum Erstellen der Datenbank sind jedoch Administrator-Rechte erforderlich, die Sie nicht besitzen.", DLM.DatabaseName, ServerName), MsgBoxStyle.Exclamation, "Datenbank nicht gefunden")
                        Return Nothing
                    End If
                Catch probeEx As SqlClient.SqlException When probeEx Is sqlEx
                    ' Rethrowing here keeps the original SqlException away from the generic
                    ' connection-failure Catch below.
                    Throw
                Catch connectEx As Exception
                    MsgBox(String.Format("Mit dem Server '{0}' konnte keine Verbindung aufgebaut werden. Möglicherweise existiert der Server nicht, oder Sie haben keine Zugriffsrechte. (Meldung: {1})", ServerName, connectEx.Message), MsgBoxStyle.Critical, "Keine Verbindung zum Server")
                    Return Nothing
                Finally
                    Try
                        server.Close()
                    Catch
                    End Try
                End Try
            End Try
            Return newDLM
        Catch ex As Exception
            Utils.ExceptionBox("Fehler beim Aufbau der Verbindung mit dem Server.", ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Test whether user has administrator rights
    ''' </summary>
    ''' <param name="ServerName">Test this server</param>
    ''' <returns>True if user has administrator rights</returns>
    Private Function IsAdmin(ByVal ServerName As String) As Boolean
        ' The principal policy must be set before Thread.CurrentPrincipal is read. Otherwise the
        ' principal is not a WindowsPrincipal and the CType fails. Membership in the local
        ' Administrators group is enough to count as admin, without contacting the server.
        AppDomain.CurrentDomain.SetPrincipalPolicy(System.Security.Principal.PrincipalPolicy.WindowsPrincipal)
        Dim principal As System.Security.Principal.WindowsPrincipal = CType(System.Threading.Thread.CurrentPrincipal, System.Security.Principal.WindowsPrincipal)
        Dim userName As String = Environment.UserName
        If principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator) Then
            Return True
        End If

        Dim server As New SQLDMO.SQLServer
        Me.Cursor = Cursors.WaitCursor
        Try
            server.LoginSecure = True
            server.Connect(ServerName)
            ' Next comes the server sysadmin role, then db_owner in the tool's database. A missing
            ' database or user gives False. A failure in Connect propagates to the caller.
            If server.Issysadmin Then
                Return True
            End If
            Try
                Dim database As SQLDMO.Database = server.Databases.Item(DLM.DatabaseName)
                Dim login As String = server.TrueLogin
                Dim dbUser As SQLDMO.User = database.Users.Item(login)
                Return dbUser.IsMember("db_owner")
            Catch ex As Exception
                Return False
            End Try
        Finally
            Me.Cursor = Cursors.Default
            server.Close()
        End Try
    End Function

    ''' <summary>
    ''' Opens a worksheet with HDR=YES, so the first row supplies column names and is not returned
    ''' as data. If no name is given, the first table row of the schema is used. Nothing is returned
    ''' when no sheet exists or the SELECT fails. CloseConnection makes the reader's Close also
    ''' close the OLE DB connection.
    ''' </summary>
    Private Function XLSReadOpen(ByVal FileName As String, ByVal dlmData As DLM, Optional ByVal Tablename As String = "") As OleDb.OleDbDataReader
        Dim config As New ConfigClass()
        config.Load(dlmData.sqlConnection, dlmData.LoginName)
        Dim connectionString As String = XLSConnectionString(FileName, True)
        Dim connection As New OleDb.OleDbConnection(connectionString)
        connection.Open()

        If Tablename = "" Then
            Try
                Dim schemaTable As DataTable = connection.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                If schemaTable.Rows.Count > 0 Then
                    Tablename = CStr(schemaTable.Rows(0)("TABLE_NAME"))
                Else
                    connection.Close()
                    Return Nothing
                End If
            Catch ex As Exception
                connection.Close()
                Return Nothing
            End Try
        End If

        ' Worksheets are addressed with a trailing "$", for example Blatt1 becomes [Blatt1$].
        ' Sheet names from the schema may already have one.
        If Not Tablename.EndsWith("$") Then Tablename &= "$"

        Dim reader As OleDb.OleDbDataReader = Nothing
        Try
            Dim cmd As New OleDb.OleDbCommand("Select * From [" & Tablename & "]", connection)
            reader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            connection.Close()
            Return Nothing
        End Try
        Return reader
    End Function

    Private Function XLSCreateOpen(ByVal FileName As String, ByVal Items As Dictionary(Of String, String)) As SXLS
        Dim XLS As New SXLS
        XLS.cmd = Nothing
        XLS.Verbdg = Nothing
        XLS.TableName = ""
        XLS.records_written = 0
        XLS.FileName = FileName

        Try
            ' The old file is deleted so the export starts empty. If deletion fails, for example
            ' because the file is locked, the existing first sheet is reused, and XLSWrite updates
            ' matching rows in it.
            File.Delete(FileName)
        Catch ex As Exception
        End Try

        Dim xlsDLM As DLM = GetDLM()
        Dim config As New ConfigClass()
        config.Load(xlsDLM.sqlConnection, xlsDLM.LoginName)
        xlsDLM.sqlConnection.Close()
        ' False means the connection string has no HDR setting, which differs from the one used by
        ' XLSReadOpen.
        Dim connectionString As String = XLSConnectionString(FileName, False)
        Dim connection As New OleDb.OleDbConnection(connectionString)
        connection.Open()

        If connection.State <> ConnectionState.Open Then
            Return XLS
        End If

        XLS.Verbdg = connection
        XLS.cmd = connection.CreateCommand()
        If XLS.TableName = "" Then
            Try
                Dim schemaTable As DataTable = XLS.Verbdg.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                If schemaTable.Rows.Count > 0 Then
                    XLS.TableName = schemaTable.Rows(0)("TABLE_NAME").ToString()
                    If Not XLS.TableName.EndsWith("$") Then XLS.TableName = XLS.TableName & "$"
                Else
                    ' A new sheet is named after the file without its extension. Its columns come
                    ' from Items in insertion order, with the dictionary values used as column
                    ' types, for example CREATE TABLE [Blattformat]([Template] char(255), …,
                    ' [VersatzX] Double, …).
                    XLS.TableName = Path.GetFileNameWithoutExtension(FileName)
                    Dim sql As String = "CREATE TABLE [" & XLS.TableName & "]("
                    Dim first As Boolean = True
                    For Each item As KeyValuePair(Of String, String) In Items
                        If first Then
                            sql = sql & "[" & item.Key & "] " & item.Value
                            first = False
                        Else
                            sql = sql & ", [" & item.Key & "] " & item.Value
                        End If
                    Next item
                    sql &= ")"
                    XLS.cmd.CommandText = sql
                    XLS.cmd.ExecuteNonQuery()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                XLS.Verbdg.Close()
                Return Nothing
            End Try
        End If

        If Not XLS.TableName.EndsWith("$") Then XLS.TableName = XLS.TableName & "$"
        ' The name is stored already bracketed and padded with spaces, so XLSWrite can concatenate
        ' "SELECT * FROM" & TableName & "WHERE …" with no extra separators. For example,
        ' Blattformat.xls gives " [Blattformat$] ".
        XLS.TableName = " [" & XLS.TableName & "] "
        Return XLS
    End Function

    ''' <summary>
    ''' Upserts one sheet row. The rows are matched by the Index pairs, all Values are inserted if
    ''' none match, and otherwise all Values are updated. Every value, numbers included, is written
    ''' as a double-quoted string literal, with embedded quotes doubled. For example, a value like
    ''' 12" M6 becomes "12"" M6".
    ''' </summary>
    Private Function XLSWrite(ByVal XLS As SXLS, ByVal Index As Dictionary(Of String, String), ByVal Items As Dictionary(Of String, String), ByVal Values As Dictionary(Of String, String)) As SXLS
        Dim whereClause As String = "WHERE ["
        Dim first As Boolean = True
        Dim item As KeyValuePair(Of String, String)

        For Each item In Index
            If first Then
                ' For Index {Template: "A4", Blattformat: "Quer"} this builds WHERE [Template] =
                ' "A4" AND [Blattformat] = "Quer".
                whereClause = whereClause & item.Key & "] = """ & Replace(item.Value, """", """""") & """"
                first = False
            Else
                whereClause = whereClause & " AND [" & item.Key & "] = """ & Replace(item.Value, """", """""") & """"
            End If
        Next item

        Dim selectSql As String = "SELECT * FROM" & XLS.TableName & whereClause
        XLS.cmd.CommandText = selectSql
        Dim found As Object = XLS.cmd.ExecuteScalar()

        ' ExecuteScalar returns Nothing only when no row matches. A matching row whose first cell
        ' is empty returns DBNull, which still counts as found and leads to an UPDATE.
        If found Is Nothing Then
            Dim columns As String = "("
            Dim valueList As String = " VALUES("
            first = True
            For Each item In Values
                If first Then
                    columns = columns & "[" & item.Key & "]"
                    valueList = valueList & """" & Replace(item.Value, """", """""") & """"
                    first = False
                Else
                    columns = columns & ", [" & item.Key & "]"
                    valueList = valueList & ", """ & Replace(item.Value, """", """""") & """"
                End If
            Next item
            columns &= ")"
            valueList &= ")"
            Dim insertSql As String = "INSERT INTO" & XLS.TableName & columns & valueList
            XLS.cmd.CommandText = insertSql
        Else
            Dim setClause As String = "SET "
            first = True
            For Each item In Values
                If first Then
                    setClause = setClause & "[" & item.Key & "] = """ & Replace(item.Value, """", """""") & """ "
                    first = False
                Else
                    setClause = setClause & ", [" & item.Key & "] = """ & Replace(item.Value, """", """""") & """ "
                End If
            Next item
            Dim updateSql As String = "UPDATE" & XLS.TableName & setClause & whereClause
            XLS.cmd.CommandText = updateSql
        End If

        XLS.cmd.ExecuteNonQuery()
        ' Updates count as well as inserts, so the closing message reports writes, not distinct
        ' rows.
        XLS.records_written += 1
        Return XLS
    End Function

    ''' <summary>
    ''' Closing the connection completes the file, and the message shows the write count and the
    ''' bracketed sheet name. If Close throws, False is returned without a message. The callers
    ''' shown here ignore the result.
    ''' </summary>
    Private Function XLSClose(ByVal XLS As SXLS) As Boolean
        Try
            XLS.Verbdg.Close()
            MsgBox(String.Format("{0} Zeilen in " & XLS.FileName & ":" & XLS.TableName & " wurden geschrieben.", XLS.records_written), MsgBoxStyle.Information, Path.GetFileName(XLS.FileName) & " schreiben.")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the OLE DB connection string for an .xls file. It uses the ACE 12.0 or Jet 4.0
    ''' provider, and the one enumerated last wins because the loop never stops early. Provider
    ''' names are traced, which reaches the log only in debug mode.
    ''' </summary>
    Public Function XLSConnectionString(ByVal XLSFileName As String, Optional ByVal withHeader As Boolean = False) As String
        Dim reader As OleDb.OleDbDataReader = OleDb.OleDbEnumerator.GetRootEnumerator()
        Dim provider As String = ""
        Dim found As Boolean = False

        Trace.WriteLine("OLE DB - installed Providers")
        Trace.Indent()
        Do While reader.Read()
            Dim providerName As String = CStr(reader(0))
            Trace.WriteLine(providerName)
            If providerName.Equals("Microsoft.ACE.OLEDB.12.0") OrElse providerName.Equals("Microsoft.Jet.OLEDB.4.0") Then
                provider = providerName
                found = True
            End If
        Loop
        reader.Close()
        Trace.Unindent()
        Trace.WriteLine("Using : " & provider)

        ' With neither provider installed, no .xls import or export can proceed.
        If Not found Then Throw New Exception("Es steht kein Excel OLE DB zur Verfügung!")

        ' "Excel 8.0" selects the .xls workbook format that every reader and writer here uses.
        Dim excelVersion As String = "Excel 8.0"
        If withHeader Then
            ' The extended properties are quoted because they contain a semicolon themselves. The
            ' result is: Provider=Microsoft.Jet.OLEDB.4.0;Data Source=f.xls;Extended
            ' Properties="Excel 8.0;HDR=YES".
            Return "Provider=" & provider & ";Data Source=" & XLSFileName & ";Extended Properties=""" & excelVersion & ";HDR=YES"""
        Else
            Return "Provider=" & provider & ";Data Source=" & XLSFileName & ";Extended Properties=" & excelVersion & ";"
        End If
    End Function

    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves whatever the text box holds, even a server that could not be reached, so
        ' MainForm_Load starts with it next time.
        ConfigClass.WriteServername(TextBoxServer.Text)
    End Sub

    Private Sub ButtonSchliessen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSchliessen.Click
        Close()
    End Sub
#End Region

End Class
