' Stand-in for Microsoft SQL Server: runs T-SQL against SQLite. Statements that SQLite understands once names,
' strings and a few functions are rewritten go straight through; CREATE/ALTER/DROP TABLE, databases, logins,
' users, roles and grants are carried out here against the database file and the catalogue in master.db.

Friend Class Engine

    Public Shared DataDir As String
    Public Shared MasterFile As String
    Public Shared SysAdmin As String
    ''' <summary>One request at a time touches SQLite, so sessions never meet a locked file.</summary>
    Private Shared ReadOnly Gate As New Object()

    Private ReadOnly Login As String
    Private ReadOnly Db As String
    Private ReadOnly Pars As Dictionary(Of String, Object)
    Private Cn As SqliteConnection
    Private C As String                 ' schema of the catalogue in Cn: "main" in master, else "cat"
    Private ReadOnly Declared As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Private Sub New(ByVal login As String, ByVal db As String, ByVal pars As Dictionary(Of String, Object))
        Me.Login = login : Me.Db = db : Me.Pars = pars
    End Sub

#Region "Start, catalogue and entry points"

    Public Shared Sub Init(ByVal dataDir As String, ByVal sysadmin As String)
        Engine.DataDir = dataDir
        Engine.SysAdmin = sysadmin
        MasterFile = Path.Combine(dataDir, "master.db")
        Directory.CreateDirectory(dataDir)
        For Each t As Type In {GetType(NoCaseCollation), GetType(LowerFunction), GetType(UpperFunction), GetType(LikeFunction)}
            SqliteFunction.RegisterFunction(t)
        Next
        Dim e As New Engine(sysadmin, "master", Nothing)
        e.Cn = OpenFile(MasterFile) : e.C = "main"
        Try
            For Each sql As String In {
                "CREATE TABLE IF NOT EXISTS sys_databases (name TEXT COLLATE NOCASE PRIMARY KEY, database_id INTEGER, filename TEXT, owner TEXT COLLATE NOCASE)",
                "CREATE TABLE IF NOT EXISTS sys_server_principals (principal_id INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE UNIQUE, type TEXT, sid TEXT)",
                "CREATE TABLE IF NOT EXISTS sys_server_role_members (role_principal_id INTEGER, member_principal_id INTEGER, PRIMARY KEY (role_principal_id, member_principal_id))",
                "CREATE TABLE IF NOT EXISTS sys_database_principals (db TEXT COLLATE NOCASE, principal_id INTEGER, name TEXT COLLATE NOCASE, type TEXT, sid TEXT, PRIMARY KEY (db, principal_id), UNIQUE (db, name))",
                "CREATE TABLE IF NOT EXISTS sys_database_role_members (db TEXT COLLATE NOCASE, role_principal_id INTEGER, member_principal_id INTEGER, PRIMARY KEY (db, role_principal_id, member_principal_id))",
                "CREATE TABLE IF NOT EXISTS sys_database_permissions (db TEXT COLLATE NOCASE, major_name TEXT COLLATE NOCASE, grantee_principal_id INTEGER, permission_name TEXT, state TEXT, PRIMARY KEY (db, major_name, grantee_principal_id, permission_name))",
                "CREATE TABLE IF NOT EXISTS sys_columns (db TEXT COLLATE NOCASE, tbl TEXT COLLATE NOCASE, name TEXT COLLATE NOCASE, type TEXT, PRIMARY KEY (db, tbl, name))",
                "INSERT OR IGNORE INTO sys_server_principals (principal_id, name, type) VALUES (3, 'sysadmin', 'R')"}
                e.Exec(sql)
            Next
            If e.Scalar("SELECT principal_id FROM sys_server_principals WHERE name = @0", sysadmin) Is Nothing Then
                e.Exec("INSERT INTO sys_server_principals (principal_id, name, type, sid) VALUES (@0, @1, 'U', @2)", e.NextServerId(), sysadmin, NewSid())
            End If
            e.Exec("INSERT OR IGNORE INTO sys_server_role_members SELECT 3, principal_id FROM sys_server_principals WHERE name = @0", sysadmin)
            If e.Scalar("SELECT name FROM sys_databases WHERE name = 'master'") Is Nothing Then e.AddDatabase("master", 1, MasterFile)
            e.Exec("UPDATE sys_databases SET filename = @0 WHERE name = 'master'", MasterFile)
        Finally
            e.Cn.Dispose()
        End Try
    End Sub

    Private Shared Function OpenFile(ByVal file As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & file)
        cn.Open()
        ' SQL Server enforces foreign keys (and their ON DELETE CASCADE) always; SQLite only when asked.
        Using cmd As New SqliteCommand("PRAGMA foreign_keys = ON", cn)
            cmd.ExecuteNonQuery()
        End Using
        Return cn
    End Function

    ''' <summary>The database's name as the catalogue spells it (and its file), or Nothing when there is none of that name.</summary>
    Public Shared Function FindDatabase(ByVal name As String, Optional ByRef file As String = Nothing) As String
        SyncLock Gate
            Using cn As SqliteConnection = OpenFile(MasterFile), cmd As New SqliteCommand("SELECT name, filename FROM sys_databases WHERE name = @n", cn)
                cmd.Parameters.Add(New SqliteParameter("@n", name))
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    If Not r.Read() Then Return Nothing
                    file = r.GetString(1)
                    Return r.GetString(0)
                End Using
            End Using
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs a batch: one Result per statement until the first error, which comes back in err. A session's open
    ''' transaction (tx) holds its database open across requests; without one each batch opens it.
    ''' </summary>
    Public Shared Function Execute(ByVal login As String, ByVal db As String, ByVal sql As String,
                                   ByVal pars As Dictionary(Of String, Object), ByRef err As SqlError,
                                   Optional ByVal tx As SqliteConnection = Nothing) As List(Of Result)
        Dim results As New List(Of Result)
        SyncLock Gate
            Dim e As New Engine(login, db, pars)
            Try
                Dim statements As List(Of List(Of Tok)) = SplitStatements(Lex(sql))
                If statements.Count = 0 Then Return results
                If tx Is Nothing Then
                    e.Open()
                Else
                    e.Cn = tx
                    e.C = If(String.Equals(db, "master", StringComparison.OrdinalIgnoreCase), "main", "cat")
                End If
                ' SQL Server cuts a batch short only on batch-aborting errors. For many statement
                ' errors, such as a duplicate key (2627) or a NULL in a NOT NULL column (515), it
                ' reports the error and runs the statements after it. Here the first error ends
                ' the batch.
                For Each statement As List(Of Tok) In statements
                    results.Add(e.Statement(statement))
                Next
            Catch ex As SqlError
                err = ex
            Catch ex As SqliteException
                err = MapError(ex, Nothing)
            Catch ex As Exception
                err = New SqlError(50000, ex.Message)
            Finally
                If e.Cn IsNot Nothing AndAlso tx Is Nothing Then e.Cn.Dispose()
            End Try
        End SyncLock
        Return results
    End Function

    ''' <summary>Opens the database file, with the catalogue attached as "cat" unless it is master.</summary>
    Private Sub Open()
        Dim file As String = Nothing
        If FindDatabase(Db, file) Is Nothing Then Throw New SqlError(911, "Database '" & Db & "' does not exist. Make sure that the name is entered correctly.")
        Cn = OpenFile(file)
        C = "main"
        If Not String.Equals(Db, "master", StringComparison.OrdinalIgnoreCase) Then
            Exec("ATTACH DATABASE @0 AS cat", MasterFile)
            C = "cat"
        End If
    End Sub

    ''' <summary>Begins a transaction (TM_BEGIN_XACT) on the database opened for it, which the session then hands to Execute.</summary>
    Public Shared Function BeginTransaction(ByVal login As String, ByVal db As String) As SqliteConnection
        SyncLock Gate
            Dim e As New Engine(login, db, Nothing)
            e.Open()
            e.Exec("BEGIN")
            Return e.Cn
        End SyncLock
    End Function

    ''' <summary>Commits or rolls back a session's transaction and closes its database.</summary>
    Public Shared Sub EndTransaction(ByVal tx As SqliteConnection, ByVal commit As Boolean)
        SyncLock Gate
            Try
                Using cmd As New SqliteCommand(If(commit, "COMMIT", "ROLLBACK"), tx)
                    cmd.ExecuteNonQuery()
                End Using
            Finally
                tx.Dispose()
            End Try
        End SyncLock
    End Sub

    ''' <summary>SQLite's message for a failed statement as the SQL Server error with the number callers test.</summary>
    Private Shared Function MapError(ByVal ex As SqliteException, ByVal drop As String) As SqlError
        Dim lines As String() = ex.Message.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim msg As String = lines(lines.Length - 1)
        Dim m As Match = Regex.Match(msg, "^(no such table|no such column|table|index|UNIQUE constraint failed|NOT NULL constraint failed|duplicate column name|no such function|ambiguous column name):? ""?(.+?)""?( already exists)?$")
        Dim what As String = If(m.Success, m.Groups(2).Value.Trim(""""c), "")
        Select Case If(m.Success, m.Groups(1).Value, "")
            Case "no such table"
                If drop IsNot Nothing Then Return New SqlError(3701, "Cannot drop the table '" & drop & "', because it does not exist or you do not have permission.", 11)
                Return New SqlError(208, "Invalid object name '" & what & "'.")
            Case "no such column"
                If drop IsNot Nothing Then Return New SqlError(4924, "ALTER TABLE DROP COLUMN failed because column '" & what & "' does not exist in table '" & drop & "'.")
                Return New SqlError(207, "Invalid column name '" & what & "'.")
            Case "table", "index" : Return New SqlError(2714, "There is already an object named '" & what & "' in the database.")
            Case "UNIQUE constraint failed"
                Dim table As String = what.Split("."c)(0)
                Return New SqlError(2627, "Violation of PRIMARY KEY or UNIQUE KEY constraint on (" & what & "). Cannot insert duplicate key in object 'dbo." & table & "'.", 14)
            Case "NOT NULL constraint failed"
                Dim parts As String() = what.Split("."c)
                Return New SqlError(515, "Cannot insert the value NULL into column '" & parts(parts.Length - 1) & "', table '" & parts(0) & "'; column does not allow nulls.")
            Case "duplicate column name" : Return New SqlError(2705, "Column names in each table must be unique. Column name '" & what & "' is specified more than once.")
            Case "no such function" : Return New SqlError(195, "'" & what & "' is not a recognized built-in function name.", 15)
            Case "ambiguous column name" : Return New SqlError(209, "Ambiguous column name '" & what & "'.")
        End Select
        m = Regex.Match(msg, "near ""(.*)"": syntax error")
        If m.Success Then Return New SqlError(102, "Incorrect syntax near '" & m.Groups(1).Value & "'.", 15)
        If msg = "incomplete input" Then Return New SqlError(102, "Incorrect syntax near the end of the statement.", 15)
        If msg.Contains("NOT NULL column") Then Return New SqlError(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified.")
        If msg.Contains("Insufficient parameters") Then Return New SqlError(137, "Must declare a scalar variable that the statement uses.", 15)
        Return New SqlError(50000, msg)
    End Function

#End Region

#Region "Helpers on the open connection"

    Private Function Command(ByVal sql As String, ByVal args As Object()) As SqliteCommand
        Dim cmd As New SqliteCommand(sql.Replace("{c}", C), Cn)
        For i As Integer = 0 To args.Length - 1
            cmd.Parameters.Add(New SqliteParameter("@" & i, If(args(i), DBNull.Value)))
        Next
        Return cmd
    End Function

    Private Sub Exec(ByVal sql As String, ByVal ParamArray args As Object())
        Using cmd As SqliteCommand = Command(sql, args)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The first value of the first row, or Nothing when there is no row or it is NULL.</summary>
    Private Function Scalar(ByVal sql As String, ByVal ParamArray args As Object()) As Object
        Using cmd As SqliteCommand = Command(sql, args)
            Dim v As Object = cmd.ExecuteScalar()
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Using
    End Function

    Private Function Count(ByVal sql As String, ByVal ParamArray args As Object()) As Long
        Return Convert.ToInt64(Scalar(sql, args))
    End Function

    Private Shared Function NewSid() As String
        Return Guid.NewGuid().ToString("N").ToUpperInvariant()
    End Function

    Private Function NextServerId() As Long
        Return Count("SELECT IFNULL(MAX(principal_id), 255) + 1 FROM {c}.sys_server_principals WHERE principal_id >= 256")
    End Function

    Private Function NextDbId() As Long
        Return Count("SELECT IFNULL(MAX(principal_id), 4) + 1 FROM {c}.sys_database_principals WHERE db = @0 AND principal_id BETWEEN 5 AND 16383", Db)
    End Function

    Private Function LoginSid(ByVal name As String) As Object
        Return Scalar("SELECT sid FROM {c}.sys_server_principals WHERE name = @0 AND type <> 'R'", name)
    End Function

    ''' <summary>A new database's catalogue rows: the database, its public and db_owner roles and dbo, the creator's user.</summary>
    Private Sub AddDatabase(ByVal name As String, ByVal id As Long, ByVal file As String)
        Exec("INSERT INTO {c}.sys_databases (name, database_id, filename, owner) VALUES (@0, @1, @2, @3)", name, id, file, Login)
        Exec("INSERT INTO {c}.sys_database_principals (db, principal_id, name, type, sid) VALUES (@0, 0, 'public', 'R', NULL), (@0, 1, 'dbo', 'S', @1), (@0, 16384, 'db_owner', 'R', NULL)",
             name, LoginSid(Login))
    End Sub

    ''' <summary>Login names compare by the part after the domain: "user" and "DOMAIN\user" are the same person.</summary>
    Private Shared Function BareName(ByVal login As String) As String
        Return login.Substring(login.LastIndexOf("\"c) + 1).ToLowerInvariant()
    End Function

    Private Function IsSysadmin(ByVal login As String) As Boolean
        If login Is Nothing Then Return False
        If BareName(login) = BareName(SysAdmin) Then Return True
        Return Count("SELECT COUNT(*) FROM {c}.sys_server_role_members m JOIN {c}.sys_server_principals r ON r.principal_id = m.role_principal_id " &
                     "JOIN {c}.sys_server_principals p ON p.principal_id = m.member_principal_id WHERE r.name = 'sysadmin' AND p.name = @0", login) > 0
    End Function

    Private Function IsSrvRoleMember(ByVal role As String, ByVal login As String) As Boolean
        If String.Equals(role, "sysadmin", StringComparison.OrdinalIgnoreCase) AndAlso IsSysadmin(login) Then Return True
        Return Count("SELECT COUNT(*) FROM {c}.sys_server_role_members m JOIN {c}.sys_server_principals r ON r.principal_id = m.role_principal_id " &
                     "JOIN {c}.sys_server_principals p ON p.principal_id = m.member_principal_id WHERE r.name = @0 AND p.name = @1", role, login) > 0
    End Function

    ''' <summary>IS_ROLEMEMBER: user is a database user's name (or a login's); Nothing means the connected login.
    ''' db_owner also holds dbo, sysadmins and the database's creator.</summary>
    Private Function IsRoleMember(ByVal role As String, ByVal user As String) As Boolean
        Dim byLogin As String = "SELECT dp.principal_id FROM {c}.sys_database_principals dp JOIN {c}.sys_server_principals sp ON sp.sid = dp.sid WHERE dp.db = @0 AND sp.name = @1"
        Dim id As Object = Nothing
        Dim loginName As String = If(user, Login)
        If user IsNot Nothing Then
            id = Scalar("SELECT principal_id FROM {c}.sys_database_principals WHERE db = @0 AND name = @1", Db, user)
            If id IsNot Nothing Then
                loginName = TryCast(Scalar("SELECT sp.name FROM {c}.sys_database_principals dp JOIN {c}.sys_server_principals sp ON sp.sid = dp.sid WHERE dp.db = @0 AND dp.principal_id = @1", Db, id), String)
            End If
        End If
        If id Is Nothing Then id = Scalar(byLogin, Db, loginName)
        If String.Equals(role, "db_owner", StringComparison.OrdinalIgnoreCase) Then
            If (id IsNot Nothing AndAlso Convert.ToInt64(id) = 1) OrElse IsSysadmin(loginName) OrElse
               (loginName IsNot Nothing AndAlso Count("SELECT COUNT(*) FROM {c}.sys_databases WHERE name = @0 AND owner = @1", Db, loginName) > 0) Then Return True
        End If
        If id Is Nothing Then Return False
        Return Count("SELECT COUNT(*) FROM {c}.sys_database_role_members m JOIN {c}.sys_database_principals r ON r.db = m.db AND r.principal_id = m.role_principal_id " &
                     "WHERE m.db = @0 AND r.name = @1 AND m.member_principal_id = @2", Db, role, id) > 0
    End Function

    ''' <summary>The declared SQL Server types of a table's columns, from the catalogue.</summary>
    Private Function DeclaredTypes(ByVal table As String) As Dictionary(Of String, String)
        Dim types As Dictionary(Of String, String) = Nothing
        If Declared.TryGetValue(table, types) Then Return types
        types = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using cmd As SqliteCommand = Command("SELECT name, type FROM {c}.sys_columns WHERE db = @0 AND tbl = @1", {Db, table}), r As SqliteDataReader = cmd.ExecuteReader()
            While r.Read()
                types(r.GetString(0)) = r.GetString(1)
            End While
        End Using
        Declared(table) = types
        Return types
    End Function

#End Region

#Region "Statements"

    Private Function Statement(ByVal toks As List(Of Tok)) As Result
        Dim c As New Cur(toks)
        Dim first As String = toks(0).Text.ToUpperInvariant()
        Dim second As String = If(toks.Count > 1, toks(1).Text.ToUpperInvariant(), "")
        ' No statement here checks the caller's permissions, so any login may run all of them. SQL
        ' Server refuses, for example, CREATE LOGIN without ALTER ANY LOGIN, or CREATE DATABASE
        ' without CREATE ANY DATABASE.
        Select Case first & " " & second
            Case "CREATE DATABASE" : CreateDatabase(c)
            Case "DROP DATABASE" : DropDatabase(c)
            Case "CREATE LOGIN" : CreateLogin(c)
            Case "DROP LOGIN" : DropLogin(c)
            Case "ALTER SERVER" : AlterServerRole(c)
            Case "CREATE USER" : CreateUser(c)
            Case "DROP USER" : DropUser(c)
            Case "CREATE ROLE" : CreateRole(c)
            Case "ALTER ROLE" : AlterRole(c)
            Case "CREATE TABLE" : CreateTable(c)
            Case "ALTER TABLE" : AlterTable(c)
            Case "DROP TABLE" : DropTable(c)
            Case Else
                If first = "GRANT" Then
                    Grant(c)
                Else
                    Return Query(toks, first)
                End If
        End Select
        If Not c.AtEnd Then Throw c.Unexpected()
        Return New Result
    End Function

    ''' <summary>SELECT, INSERT, UPDATE, DELETE and anything else SQLite takes once translated.</summary>
    Private Function Query(ByVal toks As List(Of Tok), ByVal first As String) As Result
        Dim res As New Result
        Using cmd As New SqliteCommand(Translate(toks), Cn)
            For Each p As KeyValuePair(Of String, Object) In Pars
                cmd.Parameters.Add(New SqliteParameter(p.Key, p.Value))
            Next
            Using r As SqliteDataReader = cmd.ExecuteReader()
                If r.FieldCount = 0 Then
                    Select Case first
                        Case "INSERT" : res.CurCmd = &HC3
                        Case "DELETE" : res.CurCmd = &HC4
                        Case "UPDATE" : res.CurCmd = &HC5
                    End Select
                    If res.CurCmd <> 0 Then res.Count = r.RecordsAffected
                    Return res
                End If
                Dim schema As DataTable = r.GetSchemaTable()
                Dim declaredCols(r.FieldCount - 1) As Col
                res.Cols = New List(Of Col)
                For i As Integer = 0 To r.FieldCount - 1
                    Dim table As String = Convert.ToString(schema.Rows(i)("BaseTableName"))
                    Dim column As String = Convert.ToString(schema.Rows(i)("BaseColumnName"))
                    Dim type As String = Nothing
                    If table <> "" AndAlso Convert.ToString(schema.Rows(i)("BaseCatalogName")) = "main" Then DeclaredTypes(table).TryGetValue(column, type)
                    If type IsNot Nothing Then declaredCols(i) = ColFromType(type)
                    res.Cols.Add(declaredCols(i))
                Next
                While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i As Integer = 0 To r.FieldCount - 1
                        row(i) = r.GetValue(i)
                    Next
                    res.Rows.Add(row)
                End While
                For i As Integer = 0 To res.Cols.Count - 1
                    Dim col As Col = If(declaredCols(i), ColFromValues(res.Rows, i))
                    col.Name = r.GetName(i)
                    res.Cols(i) = col
                    For Each row As Object() In res.Rows
                        row(i) = ToClr(row(i), col)
                        ' A value longer than the declared size (SQLite does not cut) widens the column to MAX.
                        Dim length As Integer = If(TypeOf row(i) Is String, CStr(row(i)).Length, If(TypeOf row(i) Is Byte(), CType(row(i), Byte()).Length, 0))
                        If col.Size >= 0 AndAlso length > col.Size Then col.Size = -1
                    Next
                Next
                res.Count = res.Rows.Count
                res.CurCmd = &HC1
            End Using
        End Using
        Return res
    End Function

    Private Sub CreateDatabase(ByVal c As Cur)
        c.Expect("CREATE") : c.Expect("DATABASE")
        Dim name As String = c.TakeName()
        Dim file As String = Nothing
        If c.Accept("ON") Then
            ' The first FILENAME of the data files counts; the log file (LOG ON) is not kept.
            While Not c.AtEnd AndAlso Not c.Peek().IsWord("LOG")
                Dim t As Tok = c.Take()
                If file Is Nothing AndAlso t.IsWord("FILENAME") AndAlso c.Accept("=") Then file = CStr(c.TakeValue(Pars))
            End While
        End If
        ' Everything after the file list is skipped unread, such as COLLATE or WITH options, and
        ' so are SIZE or FILEGROWTH inside it. SQL Server applies them. Here a database's text
        ' always compares through the NOCASE collation.
        c.Pos = c.Toks.Count
        If Scalar("SELECT name FROM {c}.sys_databases WHERE name = @0", name) IsNot Nothing Then
            Throw New SqlError(1801, "Database '" & name & "' already exists. Choose a different database name.")
        End If
        Dim target As String = If(file Is Nothing, Path.Combine(DataDir, name & ".db"), MapPath(file))
        If IO.File.Exists(target) Then
            Throw New SqlError(5170, "Cannot create file '" & target & "' because it already exists. Change the file path or the file name, and retry the operation.")
        End If
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        Using cn As SqliteConnection = OpenFile(target), cmd As New SqliteCommand("PRAGMA user_version = 1", cn)
            cmd.ExecuteNonQuery()
        End Using
        AddDatabase(name, Count("SELECT MAX(MAX(database_id) + 1, 5) FROM {c}.sys_databases"), target)
    End Sub

    ''' <summary>FILENAME as a path here: backslashes become slashes; a drive path "C:\x\y.mdf" goes under the data
    ''' folder as "C/x/y.mdf", a UNC path "\\srv\share\y.mdf" as "srv/share/y.mdf", a relative path relative to the
    ''' data folder; an absolute Unix path stays as it is.</summary>
    Private Shared Function MapPath(ByVal file As String) As String
        Dim p As String = file.Replace("\"c, "/"c)
        If Regex.IsMatch(p, "^[A-Za-z]:") Then
            p = DataDir & "/" & Char.ToUpperInvariant(p(0)) & "/" & p.Substring(2)
        ElseIf p.StartsWith("//") Then
            p = DataDir & "/" & p.TrimStart("/"c)
        ElseIf Not p.StartsWith("/") Then
            p = DataDir & "/" & p
        End If
        Return Path.GetFullPath(p)
    End Function

    Private Sub DropDatabase(ByVal c As Cur)
        c.Expect("DROP") : c.Expect("DATABASE")
        Do
            Dim name As String = c.TakeName()
            Dim file As String = TryCast(Scalar("SELECT filename FROM {c}.sys_databases WHERE name = @0", name), String)
            If String.Equals(name, "master", StringComparison.OrdinalIgnoreCase) Then
                Throw New SqlError(3708, "Cannot drop the database 'master' because it is a system database.")
            ElseIf file Is Nothing Then
                Throw New SqlError(3701, "Cannot drop the database '" & name & "', because it does not exist or you do not have permission.", 11)
            ElseIf String.Equals(name, Db, StringComparison.OrdinalIgnoreCase) Then
                Throw New SqlError(3702, "Cannot drop database """ & name & """ because it is currently in use.")
            End If
            For Each table As String In {"sys_databases WHERE name", "sys_database_principals WHERE db", "sys_database_role_members WHERE db",
                                         "sys_database_permissions WHERE db", "sys_columns WHERE db"}
                Exec("DELETE FROM {c}." & table & " = @0", name)
            Next
            IO.File.Delete(file)
            IO.File.Delete(file & "-journal")
        Loop While c.Accept(",")
    End Sub

    Private Sub CreateLogin(ByVal c As Cur)
        c.Expect("CREATE") : c.Expect("LOGIN")
        Dim name As String = c.TakeName()
        Dim type As String = "S"
        If c.Accept("FROM") Then
            c.Expect("WINDOWS") : type = "U"
        Else
            ' WITH PASSWORD = ... : any login may connect, so the password is not kept.
            c.Expect("WITH") : c.Expect("PASSWORD") : c.Expect("=") : c.TakeValue(Pars)
        End If
        ' Options after the password or WINDOWS, such as DEFAULT_DATABASE or CHECK_POLICY, are
        ' skipped without effect. SQL Server stores them with the login.
        c.Pos = c.Toks.Count
        If LoginSid(name) IsNot Nothing Then Throw New SqlError(15025, "The server principal '" & name & "' already exists.")
        Exec("INSERT INTO {c}.sys_server_principals (principal_id, name, type, sid) VALUES (@0, @1, @2, @3)", NextServerId(), name, type, NewSid())
    End Sub

    Private Sub DropLogin(ByVal c As Cur)
        c.Expect("DROP") : c.Expect("LOGIN")
        Dim name As String = c.TakeName()
        Dim id As Object = Scalar("SELECT principal_id FROM {c}.sys_server_principals WHERE name = @0 AND type <> 'R'", name)
        If id Is Nothing Then Throw New SqlError(15151, "Cannot drop the login '" & name & "', because it does not exist or you do not have permission.")
        Exec("DELETE FROM {c}.sys_server_role_members WHERE member_principal_id = @0", id)
        Exec("DELETE FROM {c}.sys_server_principals WHERE principal_id = @0", id)
    End Sub

    ''' <summary>ALTER SERVER ROLE [role] ADD|DROP MEMBER [login]</summary>
    Private Sub AlterServerRole(ByVal c As Cur)
        c.Expect("ALTER") : c.Expect("SERVER") : c.Expect("ROLE")
        Dim role As String = c.TakeName()
        Dim add As Boolean = c.Accept("ADD")
        If Not add Then c.Expect("DROP")
        c.Expect("MEMBER")
        Dim member As String = c.TakeName()
        Dim roleId As Object = Scalar("SELECT principal_id FROM {c}.sys_server_principals WHERE name = @0 AND type = 'R'", role)
        If roleId Is Nothing Then Throw New SqlError(15151, "Cannot alter the server role '" & role & "', because it does not exist or you do not have permission.")
        Dim memberId As Object = Scalar("SELECT principal_id FROM {c}.sys_server_principals WHERE name = @0 AND type <> 'R'", member)
        If memberId Is Nothing Then Throw New SqlError(15151, "Cannot " & If(add, "add", "drop") & " the principal '" & member & "', because it does not exist or you do not have permission.")
        If add Then
            Exec("INSERT OR IGNORE INTO {c}.sys_server_role_members VALUES (@0, @1)", roleId, memberId)
        Else
            Exec("DELETE FROM {c}.sys_server_role_members WHERE role_principal_id = @0 AND member_principal_id = @1", roleId, memberId)
        End If
    End Sub

    Private Function DbPrincipal(ByVal name As String, Optional ByVal type As String = Nothing) As Object
        Return Scalar("SELECT principal_id FROM {c}.sys_database_principals WHERE db = @0 AND name = @1 AND (@2 IS NULL OR type = @2)", Db, name, type)
    End Function

    ''' <summary>CREATE USER [user] [FOR|FROM LOGIN [login] | WITHOUT LOGIN]; without a clause the login of the same name.</summary>
    Private Sub CreateUser(ByVal c As Cur)
        c.Expect("CREATE") : c.Expect("USER")
        Dim name As String = c.TakeName()
        Dim login As String = name
        If c.Accept("FOR") OrElse c.Accept("FROM") Then
            c.Expect("LOGIN") : login = c.TakeName()
        ElseIf c.Accept("WITHOUT") Then
            c.Expect("LOGIN") : login = Nothing
        End If
        ' WITH DEFAULT_SCHEMA and any other trailing options are skipped. SQL Server records the
        ' user's default schema.
        c.Pos = c.Toks.Count
        Dim sid As Object = Nothing, type As String = "S"
        If login IsNot Nothing Then
            sid = LoginSid(login)
            If sid Is Nothing Then Throw New SqlError(15007, "'" & login & "' is not a valid login or you do not have permission.")
            type = CStr(Scalar("SELECT type FROM {c}.sys_server_principals WHERE sid = @0", sid))
        End If
        If DbPrincipal(name) IsNot Nothing Then Throw New SqlError(15023, "User, group, or role '" & name & "' already exists in the current database.")
        If sid IsNot Nothing AndAlso Scalar("SELECT name FROM {c}.sys_database_principals WHERE db = @0 AND sid = @1", Db, sid) IsNot Nothing Then
            Throw New SqlError(15063, "The login already has an account under a different user name.")
        End If
        Exec("INSERT INTO {c}.sys_database_principals (db, principal_id, name, type, sid) VALUES (@0, @1, @2, @3, @4)", Db, NextDbId(), name, type, sid)
    End Sub

    Private Sub DropUser(ByVal c As Cur)
        c.Expect("DROP") : c.Expect("USER")
        Dim name As String = c.TakeName()
        Dim id As Object = DbPrincipal(name)
        If id Is Nothing OrElse Convert.ToInt64(id) < 5 OrElse CStr(Scalar("SELECT type FROM {c}.sys_database_principals WHERE db = @0 AND principal_id = @1", Db, id)) = "R" Then
            Throw New SqlError(15151, "Cannot drop the user '" & name & "', because it does not exist or you do not have permission.")
        End If
        Exec("DELETE FROM {c}.sys_database_role_members WHERE db = @0 AND member_principal_id = @1", Db, id)
        Exec("DELETE FROM {c}.sys_database_permissions WHERE db = @0 AND grantee_principal_id = @1", Db, id)
        Exec("DELETE FROM {c}.sys_database_principals WHERE db = @0 AND principal_id = @1", Db, id)
    End Sub

    Private Sub CreateRole(ByVal c As Cur)
        c.Expect("CREATE") : c.Expect("ROLE")
        Dim name As String = c.TakeName()
        ' The AUTHORIZATION owner is read and dropped, and no owner is stored for the role. SQL
        ' Server makes that principal the role's owner.
        If c.Accept("AUTHORIZATION") Then c.TakeName()
        If DbPrincipal(name) IsNot Nothing Then Throw New SqlError(15023, "User, group, or role '" & name & "' already exists in the current database.")
        Exec("INSERT INTO {c}.sys_database_principals (db, principal_id, name, type) VALUES (@0, @1, @2, 'R')", Db, NextDbId(), name)
    End Sub

    ''' <summary>ALTER ROLE [role] ADD|DROP MEMBER [user]</summary>
    Private Sub AlterRole(ByVal c As Cur)
        c.Expect("ALTER") : c.Expect("ROLE")
        Dim role As String = c.TakeName()
        Dim add As Boolean = c.Accept("ADD")
        If Not add Then c.Expect("DROP")
        c.Expect("MEMBER")
        Dim member As String = c.TakeName()
        Dim roleId As Object = DbPrincipal(role, "R")
        If roleId Is Nothing Then Throw New SqlError(15151, "Cannot alter the role '" & role & "', because it does not exist or you do not have permission.")
        Dim memberId As Object = DbPrincipal(member)
        If memberId Is Nothing Then Throw New SqlError(15151, "Cannot " & If(add, "add", "drop") & " the principal '" & member & "', because it does not exist or you do not have permission.")
        If add Then
            Exec("INSERT OR IGNORE INTO {c}.sys_database_role_members VALUES (@0, @1, @2)", Db, roleId, memberId)
        Else
            Exec("DELETE FROM {c}.sys_database_role_members WHERE db = @0 AND role_principal_id = @1 AND member_principal_id = @2", Db, roleId, memberId)
        End If
    End Sub

    ''' <summary>GRANT SELECT, INSERT, UPDATE, DELETE | ALL ON [table] TO [grantee], ... - recorded, not enforced.</summary>
    Private Sub Grant(ByVal c As Cur)
        c.Expect("GRANT")
        Dim privs As New List(Of String)
        Do
            Dim p As String = c.Take().Text.ToUpperInvariant()
            If p = "ALL" Then
                c.Accept("PRIVILEGES")
                privs.AddRange({"SELECT", "INSERT", "UPDATE", "DELETE", "REFERENCES"})
            Else
                privs.Add(p)
            End If
        Loop While c.Accept(",")
        c.Expect("ON")
        If c.Accept("OBJECT") Then c.Expect(":") : c.Expect(":")
        Dim table As String = c.TakeName()
        c.Expect("TO")
        Dim grantees As New List(Of String)
        Do
            grantees.Add(c.TakeName())
        Loop While c.Accept(",")
        ' A trailing WITH GRANT OPTION is skipped, and the permission is stored with state 'G'.
        ' SQL Server records such a grant with state 'W' and lets the grantee grant it on.
        c.Pos = c.Toks.Count
        If Count("SELECT COUNT(*) FROM main.sqlite_master WHERE type IN ('table', 'view') AND name = @0 COLLATE NOCASE", table) = 0 Then
            Throw New SqlError(15151, "Cannot find the object '" & table & "', because it does not exist or you do not have permission.")
        End If
        For Each grantee As String In grantees
            Dim id As Object = DbPrincipal(grantee)
            If id Is Nothing Then Throw New SqlError(15151, "Cannot find the user '" & grantee & "', because it does not exist or you do not have permission.")
            For Each p As String In privs
                Exec("INSERT OR IGNORE INTO {c}.sys_database_permissions VALUES (@0, @1, @2, @3, 'G')", Db, table, id, p)
            Next
        Next
    End Sub

#End Region

#Region "Tables"

    Private Class ColSpec
        Public Name, SqlType, Storage, DefaultSql As String
        Public NotNull, Pk, Unique, Identity As Boolean
        Public Seed As Long = 1, Incr As Long = 1
        Public Extra As String = ""
    End Class

    Private Shared ReadOnly ColumnWords As String() = {"NOT", "NULL", "CONSTRAINT", "PRIMARY", "UNIQUE", "IDENTITY", "COLLATE", "REFERENCES", "CHECK", "ROWGUIDCOL", "DEFAULT"}

    ''' <summary>name type[(n|MAX[,s])] [NULL|NOT NULL] [DEFAULT x] [PRIMARY KEY] [UNIQUE] [IDENTITY(seed,incr)] ...</summary>
    Private Function ParseColumn(ByVal item As List(Of Tok)) As ColSpec
        Dim c As New Cur(item)
        Dim s As New ColSpec With {.Name = c.TakeName()}
        Dim typeTok As Tok = c.Take()
        Dim type As String = typeTok.Text.ToUpperInvariant()
        If c.Accept("(") Then
            type &= "(" & c.Take().Text.ToUpperInvariant()
            If c.Accept(",") Then type &= "," & c.Take().Text
            c.Expect(")")
            type &= ")"
        End If
        Dim col As Col = ColFromType(type)
        If col Is Nothing OrElse Not typeTok.IsName Then Throw New SqlError(2715, "Column, parameter, or variable: Cannot find data type " & typeTok.Text & ".")
        s.SqlType = type
        s.Storage = StorageOf(col)
        While Not c.AtEnd
            If c.Accept("NOT") Then
                c.Expect("NULL") : s.NotNull = True
            ElseIf c.Accept("NULL") OrElse c.Accept("ROWGUIDCOL") Then
            ElseIf c.Accept("CONSTRAINT") OrElse c.Accept("COLLATE") Then
                ' The COLLATE name is read and ignored, because ColumnSql gives every TEXT column
                ' NOCASE. A case-sensitive collation that SQL Server would honour therefore
                ' compares case-insensitively here.
                c.TakeName()
            ElseIf c.Accept("PRIMARY") Then
                c.Expect("KEY") : s.Pk = True
                If Not c.Accept("CLUSTERED") Then c.Accept("NONCLUSTERED")
            ElseIf c.Accept("UNIQUE") Then
                s.Unique = True
                If Not c.Accept("CLUSTERED") Then c.Accept("NONCLUSTERED")
            ElseIf c.Accept("IDENTITY") Then
                s.Identity = True
                If c.Accept("(") Then
                    s.Seed = CLng(Translate(c.TakeItem())) : c.Expect(",")
                    s.Incr = CLng(Translate(c.TakeItem())) : c.Expect(")")
                End If
            ElseIf c.Accept("DEFAULT") Then
                Dim expr As New List(Of Tok)
                Dim depth As Integer = 0
                While Not c.AtEnd AndAlso Not (depth = 0 AndAlso c.Peek().Kind = TK.Word AndAlso ColumnWords.Contains(c.Peek().Text.ToUpperInvariant()))
                    If c.Peek().IsOp("(") Then depth += 1
                    If c.Peek().IsOp(")") Then depth -= 1
                    expr.Add(c.Take())
                End While
                s.DefaultSql = Translate(expr)
            Else
                ' REFERENCES / CHECK: SQLite reads them as they are.
                s.Extra = " " & Translate(item.GetRange(c.Pos, item.Count - c.Pos))
                c.Pos = item.Count
            End If
        End While
        Return s
    End Function

    Private Shared Function ColumnSql(ByVal s As ColSpec, ByVal inTable As Boolean) As String
        Dim sql As String = Tok.QuoteName(s.Name) & " " & s.Storage
        If s.Storage = "TEXT" Then sql &= " COLLATE NOCASE"
        If s.NotNull AndAlso Not s.Identity Then sql &= " NOT NULL"
        If s.DefaultSql IsNot Nothing Then sql &= " DEFAULT (" & s.DefaultSql & ")"
        If inTable AndAlso s.Pk Then sql &= " PRIMARY KEY"
        ' In SQLite a UNIQUE column may hold any number of NULLs. A SQL Server UNIQUE constraint
        ' allows only one NULL.
        If inTable AndAlso s.Unique Then sql &= " UNIQUE"
        Return sql & s.Extra
    End Function

    ''' <summary>An IDENTITY column that is not the table's only key is numbered by a trigger after each insert.</summary>
    Private Sub IdentityTrigger(ByVal table As String, ByVal s As ColSpec)
        Dim t As String = Tok.QuoteName(table), col As String = Tok.QuoteName(s.Name)
        ' The next value is the column's MAX plus the increment, with the seed used only on an
        ' empty table: seed 1 and increment 1 give IFNULL(NULL, 0) + 1 = 1. After the highest row
        ' is deleted, its value is handed out again. SQL Server's identity counter does not step
        ' back on delete. Also, an explicit value on insert is kept here. SQL Server refuses one
        ' unless IDENTITY_INSERT is ON.
        Exec("CREATE TRIGGER " & Tok.QuoteName(table & "_identity_" & s.Name) & " AFTER INSERT ON " & t & " FOR EACH ROW WHEN NEW." & col &
             " IS NULL BEGIN UPDATE " & t & " SET " & col & " = (SELECT IFNULL(MAX(" & col & "), " & (s.Seed - s.Incr) & ") + " & s.Incr &
             " FROM " & t & ") WHERE rowid = NEW.rowid; END")
    End Sub

    Private Sub RecordColumn(ByVal table As String, ByVal s As ColSpec)
        Exec("INSERT OR REPLACE INTO {c}.sys_columns (db, tbl, name, type) VALUES (@0, @1, @2, @3)", Db, table, s.Name, s.SqlType)
    End Sub

    ''' <summary>[CONSTRAINT name] PRIMARY KEY|UNIQUE [CLUSTERED|NONCLUSTERED] (columns): gives the key's columns.</summary>
    Private Shared Function ParseKey(ByVal c As Cur, ByRef name As String, ByRef primary As Boolean) As List(Of String)
        name = Nothing
        If c.Accept("CONSTRAINT") Then name = c.TakeName()
        primary = c.Accept("PRIMARY")
        If primary Then c.Expect("KEY") Else c.Expect("UNIQUE")
        If Not c.Accept("CLUSTERED") Then c.Accept("NONCLUSTERED")
        Return c.TakeNameList()
    End Function

    Private Shared Function NameList(ByVal names As List(Of String)) As String
        Return "(" & String.Join(", ", names.Select(Function(n) Tok.QuoteName(n))) & ")"
    End Function

    Private Sub CreateTable(ByVal c As Cur)
        c.Expect("CREATE") : c.Expect("TABLE")
        Dim table As String = c.TakeName()
        c.Expect("(")
        Dim cols As New List(Of ColSpec)
        Dim keys As New List(Of String)
        Dim pkCols As List(Of String) = Nothing, pkName As String = Nothing
        Do
            Dim item As List(Of Tok) = c.TakeItem()
            If item.Count = 0 Then Throw c.Unexpected()
            Dim word As String = item(0).Text.ToUpperInvariant()
            If item(0).Kind = TK.Word AndAlso (word = "CONSTRAINT" OrElse word = "PRIMARY" OrElse word = "UNIQUE") Then
                Dim name As String = Nothing, primary As Boolean
                Dim names As List(Of String) = ParseKey(New Cur(item), name, primary)
                If primary Then
                    pkCols = names : pkName = name
                Else
                    keys.Add(If(name Is Nothing, "", "CONSTRAINT " & Tok.QuoteName(name) & " ") & "UNIQUE " & NameList(names))
                End If
            ElseIf item(0).Kind = TK.Word AndAlso (word = "FOREIGN" OrElse word = "CHECK") Then
                keys.Add(Translate(item))
            Else
                cols.Add(ParseColumn(item))
            End If
        Loop While c.Accept(",")
        c.Expect(")")
        c.Pos = c.Toks.Count                    ' storage options (ON [PRIMARY], TEXTIMAGE_ON ...) do not apply
        Dim tablePk As Boolean = pkCols IsNot Nothing
        If Not tablePk Then
            Dim pk As ColSpec = cols.FirstOrDefault(Function(x) x.Pk)
            If pk IsNot Nothing Then pkCols = New List(Of String) From {pk.Name}
        End If
        Dim ident As ColSpec = cols.FirstOrDefault(Function(x) x.Identity)
        ' An IDENTITY column that is the key (or there is no other key) is SQLite's own auto-numbered row id.
        Dim identIsKey As Boolean = ident IsNot Nothing AndAlso
            (pkCols Is Nothing OrElse (pkCols.Count = 1 AndAlso String.Equals(pkCols(0), ident.Name, StringComparison.OrdinalIgnoreCase)))
        Dim parts As New List(Of String)
        For Each s As ColSpec In cols
            ' On this path SQLite's AUTOINCREMENT numbers from 1 in steps of 1, so the parsed Seed
            ' and Incr have no effect. SQL Server starts at the seed: IDENTITY(100, 10) gives 100,
            ' 110, 120.
            parts.Add(If(identIsKey AndAlso s Is ident, Tok.QuoteName(s.Name) & " INTEGER PRIMARY KEY AUTOINCREMENT", ColumnSql(s, True)))
        Next
        If tablePk AndAlso Not identIsKey Then
            parts.Add(If(pkName Is Nothing, "", "CONSTRAINT " & Tok.QuoteName(pkName) & " ") & "PRIMARY KEY " & NameList(pkCols))
        End If
        parts.AddRange(keys)
        Try
            Exec("CREATE TABLE " & Tok.QuoteName(table) & " (" & String.Join(", ", parts) & ")")
        Catch ex As SqliteException
            Throw MapError(ex, Nothing)
        End Try
        If ident IsNot Nothing AndAlso Not identIsKey Then IdentityTrigger(table, ident)
        For Each s As ColSpec In cols
            RecordColumn(table, s)
        Next
    End Sub

    ''' <summary>ALTER TABLE t ADD col type [, col type] | ADD CONSTRAINT n PRIMARY KEY|UNIQUE (cols) | DROP COLUMN c [, c]</summary>
    Private Sub AlterTable(ByVal c As Cur)
        c.Expect("ALTER") : c.Expect("TABLE")
        Dim table As String = c.TakeName()
        If Count("SELECT COUNT(*) FROM main.sqlite_master WHERE type = 'table' AND name = @0 COLLATE NOCASE", table) = 0 Then
            Throw New SqlError(4902, "Cannot find the object """ & table & """ because it does not exist or you do not have permissions.")
        End If
        Try
            If c.Accept("ADD") Then
                Dim w As String = c.Peek().Text.ToUpperInvariant()
                If c.Peek().Kind = TK.Word AndAlso (w = "CONSTRAINT" OrElse w = "PRIMARY" OrElse w = "UNIQUE") Then
                    ' SQLite cannot add a key to a table; a unique index holds the same rule.
                    Dim name As String = Nothing, primary As Boolean
                    Dim names As List(Of String) = ParseKey(c, name, primary)
                    If name Is Nothing Then name = If(primary, "PK_", "UQ_") & table
                    ' A unique index lets key columns hold NULL, even several rows of NULL. SQL
                    ' Server refuses a PRIMARY KEY on a nullable column, and a UNIQUE constraint
                    ' there admits one NULL.
                    Exec("CREATE UNIQUE INDEX " & Tok.QuoteName(name) & " ON " & Tok.QuoteName(table) & " " & NameList(names))
                    Return
                End If
                Do
                    Dim s As ColSpec = ParseColumn(c.TakeItem())
                    Exec("ALTER TABLE " & Tok.QuoteName(table) & " ADD COLUMN " & ColumnSql(s, False))
                    If s.Pk OrElse s.Unique Then
                        Exec("CREATE UNIQUE INDEX " & Tok.QuoteName(If(s.Pk, "PK_", "UQ_") & table & "_" & s.Name) & " ON " & Tok.QuoteName(table) & " (" & Tok.QuoteName(s.Name) & ")")
                    End If
                    If s.Identity Then IdentityTrigger(table, s)
                    RecordColumn(table, s)
                Loop While c.Accept(",")
            Else
                c.Expect("DROP") : c.Expect("COLUMN")
                Do
                    Dim name As String = c.TakeName()
                    Try
                        Exec("ALTER TABLE " & Tok.QuoteName(table) & " DROP COLUMN " & Tok.QuoteName(name))
                    Catch ex As SqliteException
                        Throw MapError(ex, table)
                    End Try
                    Exec("DELETE FROM {c}.sys_columns WHERE db = @0 AND tbl = @1 AND name = @2", Db, table, name)
                Loop While c.Accept(",")
            End If
        Catch ex As SqliteException
            Throw MapError(ex, Nothing)
        End Try
    End Sub

    Private Sub DropTable(ByVal c As Cur)
        c.Expect("DROP") : c.Expect("TABLE")
        Do
            Dim table As String = c.TakeName()
            Try
                Exec("DROP TABLE " & Tok.QuoteName(table))
            Catch ex As SqliteException
                Throw MapError(ex, table)
            End Try
            Exec("DELETE FROM {c}.sys_columns WHERE db = @0 AND tbl = @1", Db, table)
            Exec("DELETE FROM {c}.sys_database_permissions WHERE db = @0 AND major_name = @1", Db, table)
        Loop While c.Accept(",")
    End Sub

#End Region

#Region "Translation to SQLite"

    ''' <summary>Tokens as SQLite SQL: [names] and N'..' rewritten, "dbo." dropped, sys.* views read from the catalogue,
    ''' ISNULL as IFNULL, IS_SRVROLEMEMBER/IS_ROLEMEMBER/SUSER_SNAME answered from the catalogue and session.</summary>
    Private Function Translate(ByVal toks As List(Of Tok)) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        While i < toks.Count
            Dim t As Tok = toks(i)
            Dim nextIsDot As Boolean = i + 2 < toks.Count AndAlso toks(i + 1).IsOp(".") AndAlso toks(i + 2).IsName
            Dim isCall As Boolean = t.Kind = TK.Word AndAlso i + 1 < toks.Count AndAlso toks(i + 1).IsOp("(")
            Dim name As String = t.Text.ToUpperInvariant()
            If t.IsName AndAlso nextIsDot AndAlso name = "SYS" Then
                sb.Append(t.Space).Append(SysView(toks(i + 2).Text))
                i += 3
                Continue While
            ElseIf t.IsName AndAlso nextIsDot AndAlso name = "DBO" Then
                toks(i + 2).Space = t.Space
                i += 2
                Continue While
            ElseIf isCall AndAlso name = "ISNULL" Then
                sb.Append(t.Space).Append("IFNULL")
            ElseIf isCall AndAlso (name = "IS_SRVROLEMEMBER" OrElse name = "IS_ROLEMEMBER" OrElse name = "SUSER_SNAME") Then
                Dim args As New List(Of String)
                Dim c As New Cur(toks) With {.Pos = i + 2}
                While Not c.Accept(")")
                    args.Add(Convert.ToString(c.TakeValue(Pars)))
                    c.Accept(",")
                End While
                Dim arg2 As String = If(args.Count > 1, args(1), Nothing)
                Select Case name
                    ' Any argument is read but not used, so SUSER_SNAME(sid) still gives the
                    ' connected login. SQL Server gives the name of the login that has that sid.
                    Case "SUSER_SNAME" : sb.Append(t.Space).Append(Tok.QuoteStr(Login))
                    ' A role name the catalogue lacks gives 0 here. SQL Server's IS_SRVROLEMEMBER
                    ' returns NULL for a role that is not valid.
                    Case "IS_SRVROLEMEMBER" : sb.Append(t.Space).Append(If(IsSrvRoleMember(args(0), If(arg2, Login)), "1", "0"))
                    ' As with IS_SRVROLEMEMBER, an unknown role gives 0 here. SQL Server's
                    ' IS_ROLEMEMBER returns NULL for a role that is not valid.
                    Case Else : sb.Append(t.Space).Append(If(IsRoleMember(args(0), arg2), "1", "0"))
                End Select
                i = c.Pos
                Continue While
            ElseIf t.Kind = TK.Param Then
                sb.Append(t.Space).Append(t.Text.ToLowerInvariant())
            Else
                sb.Append(t.Space).Append(t.Sql())
            End If
            i += 1
        End While
        Return sb.ToString()
    End Function

    ''' <summary>The catalogue views, with the columns callers read.</summary>
    Private Function SysView(ByVal view As String) As String
        Dim inDb As String = " WHERE db = " & Tok.QuoteStr(Db) & ")"
        Select Case view.ToLowerInvariant()
            ' This view carries a filename column, which SQL Server's sys.databases does not have;
            ' there, file paths are in sys.master_files.
            Case "databases" : Return "(SELECT name, database_id, filename FROM " & C & ".sys_databases)"
            Case "server_principals" : Return "(SELECT name, type, sid, principal_id FROM " & C & ".sys_server_principals)"
            Case "server_role_members" : Return "(SELECT role_principal_id, member_principal_id FROM " & C & ".sys_server_role_members)"
            Case "database_principals" : Return "(SELECT name, type, sid, principal_id FROM " & C & ".sys_database_principals" & inDb
            Case "database_role_members" : Return "(SELECT role_principal_id, member_principal_id FROM " & C & ".sys_database_role_members" & inDb
            ' major_name holds the table's name. SQL Server's sys.database_permissions has no
            ' major_name column and names the object by the numeric major_id instead.
            Case "database_permissions" : Return "(SELECT major_name, grantee_principal_id, permission_name, state FROM " & C & ".sys_database_permissions" & inDb
            Case "tables" : Return "(SELECT name FROM main.sqlite_master WHERE type = 'table' AND substr(name, 1, 7) <> 'sqlite_' AND substr(name, 1, 4) <> 'sys_')"
        End Select
        Throw New SqlError(208, "Invalid object name 'sys." & view & "'.")
    End Function

#End Region

End Class

#Region "SQLite functions: SQL Server's case-insensitive text rules"

''' <summary>Text columns compare as SQL Server's default collation does: case-insensitive, trailing blanks ignored.</summary>
<SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
Public Class NoCaseCollation
    Inherits SqliteFunction
    Public Overrides Function Compare(ByVal a As String, ByVal b As String) As Integer
        Return CultureInfo.InvariantCulture.CompareInfo.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), CompareOptions.IgnoreCase)
    End Function
End Class

<SqliteFunction(Name:="lower", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class LowerFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        Return If(TypeOf args(0) Is String, CStr(args(0)).ToLowerInvariant(), args(0))
    End Function
End Class

<SqliteFunction(Name:="upper", Arguments:=1, FuncType:=FunctionType.Scalar)>
Public Class UpperFunction
    Inherits SqliteFunction
    Public Overrides Function Invoke(ByVal args As Object()) As Object
        Return If(TypeOf args(0) Is String, CStr(args(0)).ToUpperInvariant(), args(0))
    End Function
End Class

''' <summary>x LIKE pattern [ESCAPE e] with T-SQL's wildcards (% _ [set] [^set]), case-insensitive.</summary>
<SqliteFunction(Name:="like", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Public Class LikeFunction
    Inherits SqliteFunction
    Private Shared ReadOnly Cache As New Dictionary(Of String, Regex)

    Public Overrides Function Invoke(ByVal args As Object()) As Object
        If TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
        Dim pattern As String = Convert.ToString(args(0), CultureInfo.InvariantCulture)
        Dim escape As String = If(args.Length > 2, Convert.ToString(args(2), CultureInfo.InvariantCulture), "")
        Dim re As Regex = Nothing
        If Not Cache.TryGetValue(escape & vbNullChar & pattern, re) Then
            Dim sb As New StringBuilder("^")
            Dim i As Integer = 0
            While i < pattern.Length
                Dim ch As Char = pattern(i)
                If escape <> "" AndAlso ch = escape(0) AndAlso i + 1 < pattern.Length Then
                    i += 1 : sb.Append(Regex.Escape(pattern(i)))
                ElseIf ch = "%"c Then
                    sb.Append(".*")
                ElseIf ch = "_"c Then
                    sb.Append(".")
                ElseIf ch = "["c AndAlso pattern.IndexOf("]"c, i + 1) > i + 1 Then
                    Dim e As Integer = pattern.IndexOf("]"c, i + 1)
                    Dim body As String = pattern.Substring(i + 1, e - i - 1)
                    Dim negate As Boolean = body.StartsWith("^")
                    If negate Then body = body.Substring(1)
                    sb.Append("[").Append(If(negate, "^", "")).Append(body.Replace("\", "\\").Replace("[", "\[")).Append("]")
                    i = e
                Else
                    sb.Append(Regex.Escape(ch))
                End If
                i += 1
            End While
            re = New Regex(sb.Append("$").ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
            Cache(escape & vbNullChar & pattern) = re
        End If
        Return If(re.IsMatch(Convert.ToString(args(1), CultureInfo.InvariantCulture)), 1L, 0L)
    End Function
End Class

#End Region
