Imports FastFinderCommons.Configuration

''' <summary>
''' Points the programs' server-name setting at the SQL Server stand-in that scripts/test.sh starts on this machine.
''' </summary>
Public Module TestEnvironment
    Private prepared As Boolean

    ''' <summary>The server the stand-in listens on, as scripts/test.sh hands it over.</summary>
    Public ReadOnly Property ServerName As String
        Get
            Dim name As String = Environment.GetEnvironmentVariable("FF_SQLSERVER")
            If String.IsNullOrEmpty(name) Then name = "localhost"
            Return name
        End Get
    End Property

    ''' <summary>Writes the server-name setting once, as the user would with "DB wechseln".</summary>
    Public Sub UseServer()
        If prepared Then Return
        ConfigClass.WriteServername(ServerName)
        prepared = True
    End Sub
End Module
