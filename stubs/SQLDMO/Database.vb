' Stands in for SQL-DMO (SQL Distributed Management Objects, the COM objects that manage Microsoft SQL Server):
' databases, their tables, users and roles, and the bulk copy of a table to a file and back.
' All work is T-SQL sent through System.Data.SqlClient.

Namespace SQLDMO

    Public Class Databases
        Inherits NamedList(Of Database)

        Friend Sub New(ByVal Server As SQLServer2)
            MyBase.New("Databases", Function(D, N) Same(D.Name, N))
            For Each Row In Server.Run("master", "SELECT name FROM sys.databases")
                Items.Add(New Database With {.Server = Server, .Name = CStr(Row(0))})
            Next
        End Sub
    End Class

    Public Class _Database
        Friend Server As SQLServer2
        Public Property Name As String

        Public Sub Remove()
            Server.Release(Name)
            Server.Run("master", "DROP DATABASE " & SQLServer2.Q(Name))
        End Sub

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Me)
            End Get
        End Property

        Public ReadOnly Property Users As Users
            Get
                Return New Users(Me)
            End Get
        End Property

        Public ReadOnly Property DatabaseRoles As DatabaseRoles
            Get
                Return New DatabaseRoles(Me)
            End Get
        End Property

        ''' <summary>Runs Sql in this database (see SQLServer2.Run).</summary>
        Friend Function Run(ByVal Sql As String, ByVal ParamArray Args() As Object) As List(Of Object())
            Return Server.Run(Name, Sql, Args)
        End Function
    End Class

    Public Class Database
        Inherits _Database
    End Class

    Public Class Tables
        Inherits NamedList(Of Table)

        Friend Sub New(ByVal Db As _Database)
            MyBase.New("Tables", Function(T, N) Same(T.Name, N))
            ' The list holds only the user tables that sys.tables returns. SQL-DMO's Tables
            ' collection also holds the system tables, marked by their SystemObject property.
            For Each Row In Db.Run("SELECT name FROM sys.tables")
                Items.Add(New Table With {.Db = Db, .Name = CStr(Row(0))})
            Next
        End Sub
    End Class

    Public Class Table
        Friend Db As _Database
        Public Property Name As String

        ''' <summary>Grants the privileges (SELECT, INSERT, UPDATE, DELETE) on this table to a user or role.</summary>
        Public Sub Grant(ByVal Privileges As SQLDMO_PRIVILEGE_TYPE, ByVal GranteeNames As String)
            Dim Names As New List(Of String)
            ' Only the SELECT, INSERT, UPDATE and DELETE bits become privileges, so AllObjectPrivs
            ' (63) grants just these four here. In SQL-DMO, it also grants REFERENCES on a table.
            For Each P As SQLDMO_PRIVILEGE_TYPE In {SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Select, SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Insert,
                                                   SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Update, SQLDMO_PRIVILEGE_TYPE.SQLDMOPriv_Delete}
                If (Privileges And P) <> 0 Then Names.Add(P.ToString().Substring(11).ToUpperInvariant())
            Next
            If Names.Count > 0 Then Db.Run("GRANT " & String.Join(", ", Names) & " ON " & SQLServer2.Q(Name) & " TO " & SQLServer2.Q(GranteeNames))
        End Sub

        ' Data file of ExportData/ImportData (the stand-in's own text format, UTF-8): a header line of
        ' "<type>:<column>" fields, then one line per row; fields are tab-separated, \ tab CR LF are escaped
        ' as \\ \t \r \n, NULL is \N, binary is base64. <type> indexes FieldTypes/DbTypes.
        Private Shared ReadOnly FieldTypes As Type() = {GetType(String), GetType(Boolean), GetType(Byte), GetType(Short), GetType(Integer),
            GetType(Long), GetType(Single), GetType(Double), GetType(Decimal), GetType(DateTime), GetType(Guid), GetType(Byte())}
        Private Shared ReadOnly DbTypes As DbType() = {DbType.String, DbType.Boolean, DbType.Byte, DbType.Int16, DbType.Int32,
            DbType.Int64, DbType.Single, DbType.Double, DbType.Decimal, DbType.DateTime, DbType.Guid, DbType.Binary}

        ''' <summary>Writes all rows of this table to Bcp.DataFilePath; returns the number of rows.</summary>
        Public Function ExportData(ByVal Bcp As BulkCopy) As Integer
            Dim Count As Integer = 0
            Using Cmd As New SqlCommand("SELECT * FROM " & SQLServer2.Q(Name), Db.Server.Conn(Db.Name)),
                  R As SqlDataReader = Cmd.ExecuteReader(), W As New StreamWriter(Bcp.DataFilePath, False, New UTF8Encoding(False))
                Dim Kinds(R.FieldCount - 1) As Integer
                Dim Fields(R.FieldCount - 1) As String
                For i As Integer = 0 To R.FieldCount - 1
                    Kinds(i) = Math.Max(0, Array.IndexOf(FieldTypes, R.GetFieldType(i)))
                    Fields(i) = Kinds(i) & ":" & Escape(R.GetName(i))
                Next
                W.Write(String.Join(vbTab, Fields) & vbLf)
                While R.Read()
                    For i As Integer = 0 To R.FieldCount - 1
                        Dim V As Object = R.GetValue(i)
                        If IsDBNull(V) Then
                            Fields(i) = "\N"
                        ElseIf TypeOf V Is Byte() Then
                            Fields(i) = Convert.ToBase64String(CType(V, Byte()))
                        ElseIf TypeOf V Is DateTime Then
                            Fields(i) = CDate(V).ToString("o", CultureInfo.InvariantCulture)
                        ElseIf TypeOf V Is Double OrElse TypeOf V Is Single Then
                            Fields(i) = CType(V, IFormattable).ToString("R", CultureInfo.InvariantCulture)
                        Else
                            Fields(i) = Escape(Convert.ToString(V, CultureInfo.InvariantCulture))
                        End If
                    Next
                    W.Write(String.Join(vbTab, Fields) & vbLf)
                    Count += 1
                End While
            End Using
            Return Count
        End Function

        ''' <summary>Appends the rows of Bcp.DataFilePath (written by ExportData) to this table; returns their number.</summary>
        Public Function ImportData(ByVal Bcp As BulkCopy) As Integer
            Dim Lines As String() = File.ReadAllText(Bcp.DataFilePath, Encoding.UTF8).Split(ChrW(10))
            Dim Head As String() = Lines(0).Split(ChrW(9))
            Dim Kinds(Head.Length - 1) As Integer
            Dim Cols(Head.Length - 1) As String, Pars(Head.Length - 1) As String
            For i As Integer = 0 To Head.Length - 1
                Dim k As Integer = Head(i).IndexOf(":"c)
                Kinds(i) = CInt(Head(i).Substring(0, k))
                Cols(i) = SQLServer2.Q(Unescape(Head(i).Substring(k + 1)))
                Pars(i) = "@p" & i
            Next
            Dim Sql As String = "INSERT INTO " & SQLServer2.Q(Name) & " (" & String.Join(", ", Cols) & ") VALUES (" & String.Join(", ", Pars) & ")"
            Dim Count As Integer = 0
            For Each Line As String In Lines.Skip(1).Take(Lines.Length - 2)   ' the last element follows the final line feed
                Dim Fields As String() = Line.Split(ChrW(9))
                Using Cmd As New SqlCommand(Sql, Db.Server.Conn(Db.Name))
                    For i As Integer = 0 To Head.Length - 1
                        Dim T As Type = FieldTypes(Kinds(i))
                        Dim V As Object
                        If Fields(i) = "\N" Then
                            V = DBNull.Value
                        ElseIf T Is GetType(Byte()) Then
                            V = Convert.FromBase64String(Fields(i))
                        ElseIf T Is GetType(DateTime) Then
                            V = DateTime.Parse(Fields(i), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                        ElseIf T Is GetType(Guid) Then
                            V = New Guid(Fields(i))
                        Else
                            V = Convert.ChangeType(Unescape(Fields(i)), T, CultureInfo.InvariantCulture)
                        End If
                        Cmd.Parameters.Add(New SqlParameter(Pars(i), V) With {.DbType = DbTypes(Kinds(i))})
                    Next
                    Cmd.ExecuteNonQuery()
                End Using
                Count += 1
            Next
            Return Count
        End Function

        Private Shared Function Escape(ByVal S As String) As String
            Return S.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Private Shared Function Unescape(ByVal S As String) As String
            Dim B As New StringBuilder(S.Length)
            Dim i As Integer = 0
            While i < S.Length
                If S(i) = "\"c AndAlso i + 1 < S.Length Then
                    i += 1
                    B.Append(If(S(i) = "t"c, vbTab, If(S(i) = "r"c, vbCr, If(S(i) = "n"c, vbLf, S(i).ToString()))))
                Else
                    B.Append(S(i))
                End If
                i += 1
            End While
            Return B.ToString()
        End Function
    End Class

    ''' <summary>Names the data file of Table.ExportData/ImportData.</summary>
    Public Class BulkCopy
        Public Property DataFilePath As String
        ''' <summary>The stand-in writes and reads its own text format whatever the type (see Table).</summary>
        Public Property DataFileType As SQLDMO_DATAFILE_TYPE = SQLDMO_DATAFILE_TYPE.SQLDMODataFile_Default
    End Class

    ''' <summary>Database users; Item finds a user by its name or by its login.</summary>
    Public Class Users
        Inherits NamedList(Of User)
        Private ReadOnly Db As _Database

        Friend Sub New(ByVal Db As _Database)
            MyBase.New("Users", Function(U, N) Same(U.Name, N) OrElse Same(U.Login, N))
            Me.Db = Db
            For Each Row In Db.Run("SELECT dp.name, sp.name FROM sys.database_principals dp LEFT JOIN sys.server_principals sp ON dp.sid = sp.sid WHERE dp.type IN ('S','U')")
                Items.Add(New User With {.Db = Db, .Name = CStr(Row(0)), .Login = If(IsDBNull(Row(1)), Nothing, CStr(Row(1)))})
            Next
        End Sub

        Public Sub Add(ByVal User As _User)
            Db.Run("CREATE USER " & SQLServer2.Q(User.Name) & " FOR LOGIN " & SQLServer2.Q(User.Login))
            ' The new user is not added to this snapshot, so only a later fetch of Users lists it.
            ' In SQL-DMO, Add also puts the object into the collection it was called on.
            User.Db = Db
        End Sub
    End Class

    Public Class _User
        Friend Db As _Database
        Public Property Name As String
        Public Property Login As String

        Public Function IsMember(ByVal Role As String) As Boolean
            Return SQLServer2.IsOne(Db.Run("SELECT IS_ROLEMEMBER(@role, @user)", "@role", Role, "@user", Name)(0)(0))
        End Function

        Public Sub Remove()
            Db.Run("DROP USER " & SQLServer2.Q(Name))
        End Sub
    End Class

    Public Class User
        Inherits _User
    End Class

    Public Class UserClass
        Inherits User
    End Class

    Public Class DatabaseRoles
        Inherits NamedList(Of DatabaseRole)
        Private ReadOnly Db As _Database

        Friend Sub New(ByVal Db As _Database)
            MyBase.New("DatabaseRoles", Function(R, N) Same(R.Name, N))
            Me.Db = Db
            For Each Row In Db.Run("SELECT name FROM sys.database_principals WHERE type = 'R'")
                Items.Add(New DatabaseRole With {.Db = Db, .Name = CStr(Row(0))})
            Next
        End Sub

        Public Sub Add(ByVal Role As DatabaseRole)
            Db.Run("CREATE ROLE " & SQLServer2.Q(Role.Name))
            ' As with Users.Add, the role shows up only in a freshly fetched DatabaseRoles.
            ' SQL-DMO adds it to this collection at once.
            Role.Db = Db
        End Sub
    End Class

    Public Class DatabaseRole
        Friend Db As _Database
        Public Property Name As String

        Public Sub AddMember(ByVal User As String)
            Db.Run("ALTER ROLE " & SQLServer2.Q(Name) & " ADD MEMBER " & SQLServer2.Q(User))
        End Sub

        Public Sub DropMember(ByVal User As String)
            Db.Run("ALTER ROLE " & SQLServer2.Q(Name) & " DROP MEMBER " & SQLServer2.Q(User))
        End Sub
    End Class

End Namespace
