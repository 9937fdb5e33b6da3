' Stand-in for Microsoft SQL Server: a small TDS server on 127.0.0.1 that System.Data.SqlClient talks to.
' Each database is one SQLite file (Mono.Data.Sqlite); the server's catalogue (databases, logins, users,
' roles, grants, declared column types) lives in <data>/master.db. Only the T-SQL that the project and the
' SQLDMO stand-in send is translated.
'
' Start: mono SqlServerStandIn.exe [--port N] [--data <folder>] [--sysadmin <login>]
'   --port      TCP port on 127.0.0.1 (default 1433)
'   --data      folder for master.db and the databases' files (default ./data)
'   --sysadmin  login that is sysadmin (default the OS user; "user" and "DOMAIN\user" both match it)

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = 1433
        Dim dataDir As String = "data"
        Dim sysadmin As String = Environment.UserName
        Dim i As Integer = 0
        While i < args.Length
            Dim value As String = If(i + 1 < args.Length, args(i + 1), Nothing)
            Select Case args(i).ToLowerInvariant()
                Case "--port" : port = CInt(value) : i += 1
                Case "--data" : dataDir = value : i += 1
                Case "--sysadmin" : sysadmin = value : i += 1
                Case Else
                    Console.Error.WriteLine("usage: SqlServerStandIn.exe [--port N] [--data <folder>] [--sysadmin <login>]")
                    Return 2
            End Select
            i += 1
        End While

        Engine.Init(Path.GetFullPath(dataDir), sysadmin)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client)
            Dim worker As New Thread(AddressOf session.Run)
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

End Module
