' Creates the application's SQL Server database through a page-by-page form. The folder page
' proposes a data folder based on the server name. Leaving that page checks the folder and any
' leftover database files. Showing the progress page then creates the database, its tables and its
' role grants, in that order. Execute holds the SQLDMO server in _Server only while the base form
' runs, so every handler that reads _Server must run inside Execute. The shared members
' MigrateTable, Create_Table and Create_Role work only from DLM.Tables and a connection or server,
' and need no form instance.
Imports FastFinderCommons

Public Class CreateDatabaseForm

#Region "Interna und Instanzkonstruktor"

    ''' <summary>
    ''' PageActive is wired by hand here, while PreparePage and FinishPage use Handles; the progress
    ''' page's work starts from this handler.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie alle Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.
        AddHandler PageActive, AddressOf CreateDatabaseForm_PageActive
    End Sub

    ''' <summary>
    ''' Set only while Execute runs; the page handlers use it for the server name, and CreateRoles
    ''' uses it to reach the new database through SQLDMO.
    ''' </summary>
    Private _Server As SQLDMO.SQLServer
    ''' <summary>
    ''' Overloads the base Execute with a server argument; the Finally clears _Server even if the
    ''' base call throws, so no server reference stays on the form between runs.
    ''' </summary>
    Friend Overloads Function Execute(ByVal Server As SQLDMO.SQLServer) As Boolean
        _Server = Server
        Try
            Return MyBase.Execute()
        Finally
            _Server = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Both names derive from DLM.DatabaseName; they are the physical file names, and without their
    ''' extensions the logical file names, in CREATE DATABASE.
    ''' </summary>
    Private Shared DBFileName As String = DLM.DatabaseName & "_dat.mdf"
    Private Shared DBLogFileName As String = DLM.DatabaseName & "_log.ldf"

#End Region

#Region "Vorbereitung der Seiten"

    ''' <summary>
    ''' Builds a default folder under Program Files from the server name. 'HOST\SQL2' yields the
    ''' instance 'SQL2' and the folder ...\Microsoft SQL Server\MSSQL$SQL2\Data, while a plain
    ''' 'HOST' yields ...\Microsoft SQL Server\MSSQL\Data. IsForward is not checked, so the text box
    ''' is overwritten whenever this runs for the folder page.
    ''' </summary>
    Private Sub CreateDatabaseForm_PreparePage(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage, ByVal IsForward As Boolean) Handles MyBase.PreparePage
        If Page Is PageDBFile Then
            Dim ServerName As String = _Server.Name
            Dim InstanceName As String = ""
            Dim i As Integer
            ' Only a backslash after at least one character counts; a name that starts with a
            ' backslash yields no instance.
            i = ServerName.IndexOf("\")
            If i > 0 Then InstanceName = ServerName.Substring(i + 1)
            Dim Folder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
            Folder = System.IO.Path.Combine(Folder, "Microsoft SQL Server")
            If InstanceName = "" Then
                Folder = System.IO.Path.Combine(System.IO.Path.Combine(Folder, "MSSQL"), "Data")
            Else
                Folder = System.IO.Path.Combine(System.IO.Path.Combine(Folder, "MSSQL$" & InstanceName), "Data")
            End If
            Me.TextBoxDBFolder.Text = Folder
            Me.Label2.Text = String.Format("In diesem Ordner werden die zwei Dateien '{0}' und '{1}' erstellt, in denen die Datenbankinhalte gespeichert werden.", DBFileName, DBLogFileName)
        ElseIf Page Is PageProgress Then
            ResetProgress()
        End If
    End Sub

    ''' <summary>
    ''' Runs when a page is left; setting Cancel keeps the user on the page. For the folder page it
    ''' makes sure the folder exists and offers to remove data or log files with the same names
    ''' before CREATE DATABASE writes them there.
    ''' </summary>
    Private Sub CreateDatabaseForm_FinishPage(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage, ByRef Cancel As Boolean) Handles MyBase.FinishPage
        If Page Is PageDBFile Then
            Dim dbPath As String = Me.TextBoxDBFolder.Text
            If Not System.IO.Directory.Exists(dbPath) Then
                If MsgBox("Der Ordner existiert nicht. Soll der Ordner erstellt werden?", _
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Ordner existiert nicht") = MsgBoxResult.Yes Then
                    Try
                        System.IO.Directory.CreateDirectory(dbPath)
                    Catch ex As Exception
                        MsgBox(String.Format("Der Ordner konnte nicht erstellt werden. Meldung: {0}", ex.Message), MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "Fehler")
                        Cancel = True
                        Exit Sub
                    End Try
                Else
                    Cancel = True
                    Exit Sub
                End If
            End If
            ' If either file exists and the user declines deletion, Cancel stays False and the
            ' page still advances; only a failed delete keeps the user here.
            If (System.IO.File.Exists(System.IO.Path.Combine(dbPath, DBFileName)) OrElse _
                System.IO.File.Exists(System.IO.Path.Combine(dbPath, DBLogFileName))) AndAlso _
                MsgBox(String.Format("Mindestens eine der Datenbankdateien {0} und {1} existieren in dem angegebenen Ordner bereits. Sollen die Dateien unwiederruflich gelöscht werden?", DBFileName, DBLogFileName), _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Löschen bestätigen") = MsgBoxResult.Yes Then
                Try
                    ' File.Delete raises no error for a missing file, so deleting both works when
                    ' only one of them exists.
                    System.IO.File.Delete(System.IO.Path.Combine(dbPath, DBFileName))
                    System.IO.File.Delete(System.IO.Path.Combine(dbPath, DBLogFileName))
                Catch ex As Exception
                    MsgBox(String.Format("Die Dateien konnten nicht gelöscht werden. Meldung: {0}", ex.Message))
                    Cancel = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The progress page runs its three steps as soon as it shows: the database with its two files
    ''' in the chosen folder, the tables, then the roles with their grants. After the last step the
    ''' success page follows; an error is shown and the page stays, with only "Zurück" open.
    ''' </summary>
    Private Sub CreateDatabaseForm_PageActive(ByVal Sender As Object, ByVal Page As System.Windows.Forms.TabPage)
        If Page Is PageProgress Then
            ' Both buttons stay off while the steps run. On success the handler moves on by
            ' setting CurrentPage itself, and on failure it reopens only the way back.
            CanGoNext = False
            CanGoPrevious = False
            Try
                ' CreateDatabase runs before NewDLM.sqlConnection is used, so the tables are
                ' created only after the database exists.
                Dim NewDLM As New DLM
                NewDLM.ServerName = _Server.Name
                CreateDatabase(NewDLM, Me.TextBoxDBFolder.Text)
                Try
                    CreateTables(NewDLM.sqlConnection)
                Finally
                    NewDLM.sqlConnection.Close()
                End Try
                ' Roles go through SQLDMO rather than the SqlClient connection, and they follow
                ' CreateTables because each grant looks a table up by name.
                CreateRoles(_Server)
            Catch ex As Exception
                Utils.ExceptionBox("Unerwarteter Fehler beim Erstellen der Datenbank.", ex)
                CanGoPrevious = True
                Exit Sub
            End Try
            CurrentPage = PageSuccess
        ElseIf Page Is PageSuccess Then
            ' The database exists now; going back would only try to create it again.
            CanGoPrevious = False
        End If
    End Sub

    ''' <summary>
    ''' Step 1: CREATE DATABASE on the server's master database, with the data file DBFileName and
    ''' the log file DBLogFileName in Folder. Names and paths cannot be parameters in this
    ''' statement, so quotes in the path are doubled.
    ''' </summary>
    Private Sub CreateDatabase(ByVal NewDLM As DLM, ByVal Folder As String)
        ' DisplayProgress(True, n) bolds step n's label before the work starts, and
        ' DisplayProgress(False, n) shows its picture afterwards. An exception skips the second
        ' call, so a failed step stays bold with no picture.
        Me.DisplayProgress(True, 1)
        ' The same sign-in as the DLM's connection, but on master, since the database does not
        ' exist yet.
        Dim Builder As New SqlClient.SqlConnectionStringBuilder
        Builder.DataSource = NewDLM.ServerName
        Builder.InitialCatalog = "master"
        Builder.UserID = NewDLM.LoginName
        Builder.Password = ""
        Using conn As New SqlClient.SqlConnection(Builder.ConnectionString)
            conn.Open()
            ' With DatabaseName 'X' and Folder 'C:\Data', the data file gets the logical name
            ' 'X_dat' at C:\Data\X_dat.mdf, and the log file gets 'X_log' at C:\Data\X_log.ldf.
            Dim sql As String = String.Format("CREATE DATABASE [{0}] ON (NAME = N'{1}', FILENAME = N'{2}') LOG ON (NAME = N'{3}', FILENAME = N'{4}')", _
                DLM.DatabaseName, _
                System.IO.Path.GetFileNameWithoutExtension(DBFileName), System.IO.Path.Combine(Folder, DBFileName).Replace("'", "''"), _
                System.IO.Path.GetFileNameWithoutExtension(DBLogFileName), System.IO.Path.Combine(Folder, DBLogFileName).Replace("'", "''"))
            Dim cmd As New SqlClient.SqlCommand(sql, conn)
            cmd.ExecuteNonQuery()
        End Using
        Me.DisplayProgress(False, 1)
    End Sub

    ''' <summary>
    ''' Clears the marks left by an earlier attempt, so returning to the progress page after a
    ''' failure starts with plain labels and no pictures.
    ''' </summary>
    Private Sub ResetProgress()
        Me.LabelStep1.Font = Me.Font
        Me.LabelStep2.Font = Me.Font
        Me.LabelStep3.Font = Me.Font
        Me.PictureBox1.Visible = False
        Me.PictureBox2.Visible = False
        Me.PictureBox3.Visible = False
    End Sub

    ''' <summary>
    ''' Created lazily by the first DisplayProgress call and shared by all three labels; the form
    ''' disposes it in its Disposed handler.
    ''' </summary>
    Private _FontBold As System.Drawing.Font

    Private Sub CreateDatabaseForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not _FontBold Is Nothing Then _FontBold.Dispose()
        _FontBold = Nothing
    End Sub

    ''' <summary>
    ''' A Stage outside 1 to 3 changes nothing but still refreshes. Refresh repaints at once,
    ''' because the steps run on the UI thread and the form would otherwise not redraw until the
    ''' handler returns.
    ''' </summary>
    Private Sub DisplayProgress(ByVal BeginNotEnd As Boolean, ByVal Stage As Integer)
        If _FontBold Is Nothing Then _FontBold = New System.Drawing.Font(Me.Font, FontStyle.Bold)
        Select Case Stage
            Case 1
                If BeginNotEnd Then
                    Me.LabelStep1.Font = _FontBold
                Else
                    Me.PictureBox1.Visible = True
                End If
            Case 2
                If BeginNotEnd Then
                    Me.LabelStep2.Font = _FontBold
                Else
                    Me.PictureBox2.Visible = True
                End If
            Case 3
                If BeginNotEnd Then
                    Me.LabelStep3.Font = _FontBold
                Else
                    Me.PictureBox3.Visible = True
                End If
        End Select
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Adds to an existing table every column of its DLM spec that the table lacks. Each column is
    ''' probed with a SELECT of that column alone, and any SqlException counts as a missing column.
    ''' All missing columns are then added with one ALTER TABLE ... ADD. For example, spec fields A,
    ''' B and C with only B missing give 'ALTER TABLE T ADD B &lt;type of B&gt;'. A name not in
    ''' DLM.Tables, or a table with every column present, runs no ALTER.
    ''' </summary>
    Public Shared Sub MigrateTable(ByVal conn As SqlClient.SqlConnection, ByVal TableName As String)
        For Each table As DLM.TableSpec In DLM.Tables
            If table.Name = TableName Then
                Dim additionalFields As String = ""
                For Each field As DLM.FieldSpec In table.Fields
                    ' ExecuteNonQuery on the SELECT only checks that the column resolves; no rows
                    ' are read.
                    Dim cmd As New System.Data.SqlClient.SqlCommand("SELECT " & field.Name & " FROM " & TableName, conn)
                    Try
                        cmd.ExecuteNonQuery()
                    Catch ex As System.Data.SqlClient.SqlException
                        Dim fieldCreationSpec As String = field.Name & " " & field.TypeSpec
                        If additionalFields = "" Then
                            additionalFields = fieldCreationSpec
                        Else
                            additionalFields &= ", " & fieldCreationSpec
                        End If
                    End Try
                Next
                If additionalFields <> "" Then
                    Dim cmdAdd As New System.Data.SqlClient.SqlCommand("ALTER TABLE " & TableName & " ADD " & additionalFields, conn)
                    cmdAdd.ExecuteNonQuery()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the first entry in DLM.Tables with this name; an unknown name throws
    ''' IndexOutOfRangeException instead of doing nothing.
    ''' </summary>
    Public Shared Sub Create_Table(ByVal conn As SqlClient.SqlConnection, ByVal TableName As String)
        For Each table As DLM.TableSpec In DLM.Tables
            If table.Name = TableName Then
                CreateTable(conn, table)
                Exit Sub
            End If
        Next
        Throw New IndexOutOfRangeException("Tabelle " & TableName & " unbekannt")
    End Sub

    ''' <summary>
    ''' Builds one CREATE TABLE from the field specs in list order. For example, fields Id 'int' and
    ''' Name 'nvarchar(50)' with no MoreArgs give 'CREATE TABLE T (Id int, Name nvarchar(50))'.
    ''' AlterAdd, if set, is applied by a separate ALTER TABLE once the table exists.
    ''' </summary>
    Public Shared Sub CreateTable(ByVal conn As SqlClient.SqlConnection, ByVal TS As DLM.TableSpec)
        Dim sql As String = String.Format("CREATE TABLE {0} (", TS.Name)
        Dim firstField As Boolean = True
        For Each field As DLM.FieldSpec In TS.Fields
            If Not firstField Then sql &= ", "
            firstField = False
            sql &= field.Name & " " & field.TypeSpec
        Next
        ' MoreArgs goes inside the parentheses after a space, not a comma, so any separator it
        ' needs must be part of its own text.
        If Not TS.MoreArgs Is Nothing Then sql &= " " & TS.MoreArgs
        sql &= ")"
        Dim cmd As New SqlClient.SqlCommand(sql, conn)
        cmd.ExecuteNonQuery()
        If Not TS.AlterAdd Is Nothing Then
            Dim sAlter As String = String.Format("ALTER TABLE {0} ADD {1}", TS.Name, TS.AlterAdd)
            Dim CMDAlter As New SqlClient.SqlCommand(sAlter, conn)
            CMDAlter.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Creates every table of DLM.Tables in list order; a failing CREATE stops the loop and reaches
    ''' the caller's Catch.
    ''' </summary>
    Private Sub CreateTables(ByVal conn As SqlClient.SqlConnection)
        Me.DisplayProgress(True, 2)
        For Each TS As DLM.TableSpec In DLM.Tables
            CreateTable(conn, TS)
        Next
        ' Initialisierung der Datenbank
        Try
            Dim cmd As New SqlClient.SqlCommand("INSERT INTO DLM_DBStatus (Version, Zustand, EintragDB) Values(@Version, @Zustand, @EintragDB)", conn)
            With cmd.Parameters
                .Add("@Version", SqlDbType.NVarChar).Value = "0.0.0.0"
                .Add("@Zustand", SqlDbType.NVarChar).Value = "OK"
                .Add("@EintragDB", SqlDbType.DateTime).Value = Now
            End With
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Die Tabelle DLM_DBStatus konnte nicht initialisiert werden.")
        End Try
        Me.DisplayProgress(False, 2)
    End Sub

    ''' <summary>
    ''' Adds each of the three roles to the new database once, then grants it rights on every table
    ''' in DLM.Tables.
    ''' </summary>
    Private Sub CreateRoles(ByVal Server As SQLDMO.SQLServer)
        Me.DisplayProgress(True, 3)
        For Each roleName As String In New String() {"DLM_SldEdgePruefer", _
                        "DLM_SldEdgeViewers", _
                        "DLM_SldEdgeUsers"}
            Dim Role As New SQLDMO.DatabaseRole
            Role.Name = roleName
            Server.Databases.Item(DLM.DatabaseName).DatabaseRoles.Add(Role)
            For Each TS As DLM.TableSpec In DLM.Tables
                CreateRole(Server, TS, Role)
            Next
        Next
        Me.DisplayProgress(False, 3)
    End Sub

    ''' <summary>
    ''' Grants the three roles their rights on the named table only. Unlike CreateRoles, it does not
    ''' add the roles to the database, and a name not in DLM.Tables grants nothing.
    ''' </summary>
    Friend Shared Sub Create_Role(ByVal Server As SQLDMO.SQLServer, ByVal TableName As String)
        For Each roleName As String In New String() {"DLM_SldEdgePruefer", _
                        "DLM_SldEdgeViewers", _
                        "DLM_SldEdgeUsers"}
            Dim Role As New SQLDMO.DatabaseRole
            Role.Name = roleName
            For Each TS As DLM.TableSpec In DLM.Tables
                If TS.Name = TableName Then
                    CreateRole(Server, TS, Role)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps the table name to rights for one role. DLM_SldEdgeViewers loses only the rights inside
    ''' the Role.Name checks; on DLM_SldEdgeDoks, for example, it gets Select and Update, while the
    ''' other two roles get Select, Insert, Delete and Update. The Kategorien tables get Select
    ''' only, and any table not listed gets all four rights for every role.
    ''' </summary>
    Private Shared Sub CreateRole(ByVal Server As SQLDMO.SQLServer, ByVal TS As DLM.TableSpec, _
            ByVal Role As SQLDMO.DatabaseRole)
        Dim table As SQLDMO.Table = Server.Databases.Item(DLM.DatabaseName).Tables.Item(TS.Name)
        Select Case TS.Name
            Case "DLM_SldEdgeDoks"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                If Role.Name <> "DLM_SldEdgeViewers" Then
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, Role.Name)
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, Role.Name)
                End If
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
            Case "DLM_DBStatus"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
            Case "DLM_SldEdgeDoksBenutzDef", "DLM_VerbAssembPart", "DLM_VerbDraftModell"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                If Role.Name <> "DLM_SldEdgeViewers" Then
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, Role.Name)
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, Role.Name)
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
                End If
            Case "DLM_SldEdgeDoksPreview"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                If Role.Name <> "DLM_SldEdgeViewers" Then
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, Role.Name)
                End If
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, Role.Name)
            Case "DLM_OpenDoks"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                If Role.Name <> "DLM_SldEdgeViewers" Then
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, Role.Name)
                    table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
                End If
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, Role.Name)
            Case "DLM_Kategorien_Bauteile", "DLM_Kategorien_Baugruppen", "DLM_Kategorien_Draft"
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
            Case Else
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, Role.Name)
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, Role.Name)
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete, Role.Name)
                table.Grant(SQLDMO.SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert, Role.Name)
        End Select
    End Sub

#End Region

#Region "Ereignisse Standardseiten"

    ''' <summary>
    ''' Opens the dialog at the current text and writes the result back only on OK, so cancelling
    ''' keeps the path already typed.
    ''' </summary>
    Private Sub ButtonSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectFolder.Click
        With Me.FolderBrowserDialog1
            .SelectedPath = Me.TextBoxDBFolder.Text
            If .ShowDialog() = DialogResult.OK Then Me.TextBoxDBFolder.Text = .SelectedPath
        End With
    End Sub

#End Region

End Class
