' Stands in for SQL-DMO (SQL Distributed Management Objects, the COM objects that manage Microsoft SQL Server):
' the server object, its logins and server roles. All work is T-SQL sent through System.Data.SqlClient.

Namespace SQLDMO

    ''' <summary>
    ''' The server object. Connect signs in with SQL authentication under the Windows login name (Mono's
    ''' SqlClient has no Windows authentication; the server stand-in accepts the name, see DESIGN.md "Logins").
    ''' One connection per database is kept open until Close.
    ''' </summary>
    Public Class SQLServer2
        Private ReadOnly Conns As New Dictionary(Of String, SqlConnection)(StringComparer.OrdinalIgnoreCase)
        Private _Name As String

        ''' <summary>Sign in with the Windows account; the stand-in always does so (see above).</summary>
        Public Property LoginSecure As Boolean

        Public Sub Connect(ByVal ServerName As String)
            Close()
            _Name = ServerName
            Conn("master")
        End Sub

        Public Sub Close()
            For Each C As SqlConnection In Conns.Values
                C.Dispose()
            Next
            Conns.Clear()
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property Issysadmin As Boolean
            Get
                Return IsOne(Run("master", "SELECT IS_SRVROLEMEMBER(@role)", "@role", "sysadmin")(0)(0))
            End Get
        End Property

        Public ReadOnly Property TrueLogin As String
            Get
                Return CStr(Run("master", "SELECT SUSER_SNAME()")(0)(0))
            End Get
        End Property

        Public ReadOnly Property Databases As Databases
            Get
                Return New Databases(Me)
            End Get
        End Property

        Public ReadOnly Property Logins As Logins
            Get
                Return New Logins(Me)
            End Get
        End Property

        Public ReadOnly Property ServerRoles As ServerRoles
            Get
                Return New ServerRoles(Me)
            End Get
        End Property

        ''' <summary>The open connection to database Db of this server (opened on first use).</summary>
        Friend Function Conn(ByVal Db As String) As SqlConnection
            Dim C As SqlConnection = Nothing
            If Not Conns.TryGetValue(Db, C) Then
                If _Name Is Nothing Then Throw New COMException("[SQL-DMO]The SQLServer object must be connected before it can be used.")
                Dim B As New SqlConnectionStringBuilder With {.DataSource = _Name, .InitialCatalog = Db, .Pooling = False,
                    .UserID = Environment.UserDomainName & "\" & Environment.UserName, .Password = ""}
                C = New SqlConnection(B.ConnectionString)
                C.Open()
                Conns(Db) = C
            End If
            Return C
        End Function

        ''' <summary>Closes the connection to Db, so the database can be dropped.</summary>
        Friend Sub Release(ByVal Db As String)
            Dim C As SqlConnection = Nothing
            If Conns.TryGetValue(Db, C) Then C.Dispose() : Conns.Remove(Db)
        End Sub

        ''' <summary>Runs Sql in database Db with parameters given as name, value pairs; returns the rows.</summary>
        Friend Function Run(ByVal Db As String, ByVal Sql As String, ByVal ParamArray Args() As Object) As List(Of Object())
            Dim Rows As New List(Of Object())
            Using Cmd As New SqlCommand(Sql, Conn(Db))
                For i As Integer = 0 To Args.Length - 2 Step 2
                    Cmd.Parameters.AddWithValue(CStr(Args(i)), Args(i + 1))
                Next
                Using R As SqlDataReader = Cmd.ExecuteReader()
                    While R.Read()
                        Dim Row(R.FieldCount - 1) As Object
                        R.GetValues(Row)
                        Rows.Add(Row)
                    End While
                End Using
            End Using
            Return Rows
        End Function

        Friend Shared Function IsOne(ByVal Value As Object) As Boolean
            Return Not IsDBNull(Value) AndAlso CInt(Value) = 1
        End Function

        ''' <summary>A name in [brackets] with ] doubled.</summary>
        Friend Shared Function Q(ByVal Name As String) As String
            Return "[" & Name.Replace("]", "]]") & "]"
        End Function
    End Class

    <ComVisible(True), ProgId("SQLDMO.SQLServer")>
    Public Class SQLServer
        Inherits SQLServer2
    End Class

    <ComVisible(True)>
    Public Class SQLServerClass
        Inherits SQLServer
    End Class

    ''' <summary>
    ''' Base of the SQL-DMO collections: a snapshot read when the collection is fetched. Item takes a number
    ''' counting from 1 or a name; a name that is not there raises an error, as in SQL-DMO.
    ''' </summary>
    Public MustInherit Class NamedList(Of T)
        Implements IEnumerable
        Protected ReadOnly Items As New List(Of T)
        Private ReadOnly What As String
        Private ReadOnly Fits As Func(Of T, String, Boolean)

        Protected Sub New(ByVal What As String, ByVal Fits As Func(Of T, String, Boolean))
            Me.What = What
            Me.Fits = Fits
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Object) As T
            If TypeOf Index Is String Then
                For Each Obj As T In Items
                    If Fits(Obj, CStr(Index)) Then Return Obj
                Next
                Throw New COMException(String.Format("[SQL-DMO]The name '{0}' was not found in the {1} collection.", Index, What))
            End If
            Dim i As Integer = CInt(Index)
            If i < 1 OrElse i > Items.Count Then Throw New COMException(String.Format("[SQL-DMO]Index {0} is out of range in the {1} collection.", i, What))
            Return Items(i - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Protected Shared Function Same(ByVal A As String, ByVal B As String) As Boolean
            Return String.Equals(A, B, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class Logins
        Inherits NamedList(Of Login2)
        Private ReadOnly Server As SQLServer2

        Friend Sub New(ByVal Server As SQLServer2)
            MyBase.New("Logins", Function(L, N) Same(L.Name, N))
            Me.Server = Server
            For Each Row In Server.Run("master", "SELECT name, type FROM sys.server_principals WHERE type IN ('S','U')")
                Items.Add(New LoginClass With {.Server = Server, .Name = CStr(Row(0)),
                    .Type = If(CStr(Row(1)).Trim() = "U", SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser, SQLDMO_LOGIN_TYPE.SQLDMOLogin_Standard)})
            Next
        End Sub

        ''' <summary>Creates the login on the server: a Windows login, or an SQL login with an empty password.</summary>
        Public Sub Add(ByVal Login As Login2)
            Dim Sql As String = "CREATE LOGIN " & SQLServer2.Q(Login.Name)
            If Login.Type = SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser Then Sql &= " FROM WINDOWS" Else Sql &= " WITH PASSWORD = ''"
            If Not String.IsNullOrEmpty(Login.Database) AndAlso Not Same(Login.Database, "master") Then
                Sql &= If(Login.Type = SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser, " WITH", ",") & " DEFAULT_DATABASE = " & SQLServer2.Q(Login.Database)
            End If
            Server.Run("master", Sql)
            Login.Server = Server
        End Sub
    End Class

    Public Class Login2
        Friend Server As SQLServer2
        Public Property Name As String
        Public Property Type As SQLDMO_LOGIN_TYPE
        ''' <summary>Default database of a new login (master when not set).</summary>
        Public Property Database As String

        Public Sub Remove()
            Server.Run("master", "DROP LOGIN " & SQLServer2.Q(Name))
        End Sub
    End Class

    <ComVisible(True), ProgId("SQLDMO.Login")>
    Public Class LoginClass
        Inherits Login2
    End Class

    Public Class ServerRoles
        Private ReadOnly Server As SQLServer2

        Friend Sub New(ByVal Server As SQLServer2)
            Me.Server = Server
        End Sub

        Public Function Item(ByVal Name As String) As ServerRole
            Return New ServerRole With {.Server = Server, .Name = Name}
        End Function
    End Class

    Public Class ServerRole
        Friend Server As SQLServer2
        Public Property Name As String

        Public Sub AddMember(ByVal Login As String)
            Server.Run("master", "ALTER SERVER ROLE " & SQLServer2.Q(Name) & " ADD MEMBER " & SQLServer2.Q(Login))
        End Sub

        Public Sub DropMember(ByVal Login As String)
            Server.Run("master", "ALTER SERVER ROLE " & SQLServer2.Q(Name) & " DROP MEMBER " & SQLServer2.Q(Login))
        End Sub
    End Class

    Public Enum SQLDMO_LOGIN_TYPE
        SQLDMOLogin_NTUser = 0
        SQLDMOLogin_Standard = 2
    End Enum

    Public Enum SQLDMO_PRIVILEGE_TYPE
        SQLDMOPriv_Select = 1
        SQLDMOPriv_Insert = 2
        SQLDMOPriv_Update = 4
        SQLDMOPriv_Delete = 8
        SQLDMOPriv_AllObjectPrivs = 63
    End Enum

    Public Enum SQLDMO_DATAFILE_TYPE
        SQLDMODataFile_Default = 1
    End Enum

End Namespace
