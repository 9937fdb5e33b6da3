Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Access to the FastFinder database DLM_SldEdge on one SQL Server: the connection, the table
''' layout, the database revision, the naming of the main values and the previews.
''' </summary>
Public Class DLM
    Public Const DatabaseName As String = "DLM_SldEdge"
    ''' <summary>Custom properties of additional documents are named this plus a two digit index.</summary>
    Public Const ZusDokPrefix As String = "DLM_ZusDok_"

    ''' <summary>The main values of a document and its categories.</summary>
    Public Enum Hauptwert
        A
        B
        C
        D
        E
        F
        G
    End Enum

    Private m_ServerName As String
    Private m_Connection As SqlConnection

    ''' <summary>
    ''' The SQL Server, e.g. "localhost,1433". Setting another name drops the connection to the
    ''' old server when Reconnect is True; reading ignores Reconnect.
    ''' </summary>
    Public Property ServerName(Optional ByVal Reconnect As Boolean = True) As String
        Get
            Return m_ServerName
        End Get
        Set(ByVal Value As String)
            If Reconnect AndAlso Value <> m_ServerName AndAlso m_Connection IsNot Nothing Then
                m_Connection.Dispose()
                m_Connection = Nothing
            End If
            m_ServerName = Value
        End Set
    End Property

    ''' <summary>The Windows login of the current user, "DOMAIN\user".</summary>
    Public ReadOnly Property LoginName() As String
        Get
            Return CurrentLoginName()
        End Get
    End Property

    Friend Shared Function CurrentLoginName() As String
        Return Environment.UserDomainName & "\" & Environment.UserName
    End Function

    ''' <summary>
    ''' The connection to DatabaseName on ServerName, opened when it is closed. It signs in with
    ''' SQL authentication under LoginName. Opening throws SqlException when the server or the
    ''' database cannot be reached.
    ''' </summary>
    Public ReadOnly Property sqlConnection() As SqlConnection
        Get
            If m_Connection Is Nothing Then
                Dim builder As New SqlConnectionStringBuilder()
                builder.DataSource = If(m_ServerName, "")
                builder.InitialCatalog = DatabaseName
                builder.UserID = LoginName
                builder.Password = ""
                ' Without the pool, a failed open (e.g. before the database is created) does not
                ' make the next open fail with the same error; without retries, a missing
                ' database (4060) is reported at once instead of after another try.
                builder.Pooling = False
                builder.ConnectRetryCount = 0
                m_Connection = New SqlConnection(builder.ConnectionString)
            End If
            If m_Connection.State = ConnectionState.Broken Then m_Connection.Close()
            If m_Connection.State = ConnectionState.Closed Then m_Connection.Open()
            Return m_Connection
        End Get
    End Property

#Region "Revision"

    ''' <summary>
    ''' The time of the last change of the documents in the database. Throws SqlException when the
    ''' database does not exist.
    ''' </summary>
    Public Function GetRevision() As DateTime
        Dim cmd As New SqlCommand("SELECT EintragDB FROM DLM_DBStatus", sqlConnection)
        Dim value As Object = cmd.ExecuteScalar()
        If value Is Nothing OrElse value Is DBNull.Value Then Return DateTime.MinValue
        Return CDate(value)
    End Function

    Public Sub SetRevision(ByVal Revision As DateTime)
        Dim cmd As New SqlCommand("UPDATE DLM_DBStatus SET EintragDB = @EintragDB", sqlConnection)
        cmd.Parameters.Add("@EintragDB", SqlDbType.DateTime).Value = Revision
        cmd.ExecuteNonQuery()
    End Sub

#End Region

    ''' <summary>
    ''' The rows of the property list Name from DLM_Schriftkopf (title blocks, mandatory field,
    ''' import and export lists share that table). An unknown name gives an empty table.
    ''' </summary>
    Public Function EigenschaftsTabelleFuellen(ByVal Name As String, ByVal Connection As SqlConnection) As DataTable
        Dim cmd As New SqlCommand("SELECT * FROM DLM_Schriftkopf WHERE Name = @Name", Connection)
        cmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = Name
        Dim table As New DataTable(Name)
        Using adapter As New SqlDataAdapter(cmd)
            adapter.Fill(table)
        End Using
        Return table
    End Function

#Region "Hauptwerte"

    ''' <summary>Column of DLM_SldEdgeDoks holding the value (times 1000), e.g. "hwa".</summary>
    Public Shared Function HauptwertColumn(ByVal hw As Hauptwert) As String
        Return "hw" & hw.ToString().ToLower()
    End Function

    ''' <summary>Column holding the value's description, e.g. "Alias_a" (documents and categories).</summary>
    Public Shared Function HauptwertDescrColumn(ByVal hw As Hauptwert) As String
        Return "Alias_" & hw.ToString().ToLower()
    End Function

    ''' <summary>Custom property holding the value in a document.</summary>
    Public Shared Function HauptwertPropertyName(ByVal hw As Hauptwert) As String
        Return "DLM_Hauptwert_" & hw.ToString()
    End Function

    ''' <summary>Custom property holding the value's description in a document.</summary>
    Public Shared Function HauptwertDescrPropertyName(ByVal hw As Hauptwert) As String
        Return "DLM_Hauptwert_" & hw.ToString() & "_Bezeichnung"
    End Function

    ''' <summary>Variable of a model that, when present, gives the value (in meters).</summary>
    Public Shared Function HauptwertVariableName(ByVal hw As Hauptwert) As String
        Return "Hauptwert_" & hw.ToString()
    End Function

#End Region

#Region "Previews"

    Private Const PreviewSize As Integer = 128

    ''' <summary>
    ''' A PNG preview of an open document (an object of the CAD host): the document's name on a
    ''' white field.
    ''' </summary>
    Public Shared Function CreatePreview(ByVal Document As Object) As Byte()
        Dim Name As String = CStr(Document.Name)
        Using bmp As New Bitmap(PreviewSize, PreviewSize)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawRectangle(Pens.Gray, 0, 0, PreviewSize - 1, PreviewSize - 1)
                g.DrawString(Name, SystemFonts.DefaultFont, Brushes.Black, New RectangleF(4, 4, PreviewSize - 8, PreviewSize - 8))
            End Using
            Using stream As New MemoryStream()
                bmp.Save(stream, ImageFormat.Png)
                Return stream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Opens Filename in the CAD host Application, takes its preview and closes it again.
    ''' </summary>
    Public Shared Function CreatePreview(ByVal Filename As String, ByVal Application As Object) As Byte()
        Dim Document As Object = Application.Documents.Open(Filename)
        Try
            Return CreatePreview(Document)
        Finally
            Document.Close()
        End Try
    End Function

    ''' <summary>
    ''' Stores the preview of document DokID in DLM_SldEdgeDoksPreview and marks it "OK".
    ''' </summary>
    Public Shared Sub AddPreview(ByVal Preview As Byte(), ByVal DokID As Guid, ByVal Filename As String, ByVal Connection As SqlConnection)
        Dim WasClosed As Boolean = Connection.State = ConnectionState.Closed
        If WasClosed Then Connection.Open()
        Try
            Dim cmd As New SqlCommand("UPDATE DLM_SldEdgeDoksPreview SET Filename = @Filename, Preview = @Preview, StandPreview = @StandPreview, EintragDB = @EintragDB WHERE DokID = @DokID", Connection)
            With cmd.Parameters
                .Add("@DokID", SqlDbType.UniqueIdentifier).Value = DokID
                .Add("@Filename", SqlDbType.NVarChar).Value = Filename
                .Add("@Preview", SqlDbType.Image).Value = Preview
                .Add("@StandPreview", SqlDbType.NVarChar).Value = "OK"
                .Add("@EintragDB", SqlDbType.DateTime).Value = Now
            End With
            If cmd.ExecuteNonQuery() = 0 Then
                cmd.CommandText = "INSERT INTO DLM_SldEdgeDoksPreview (DokID, Filename, Preview, StandPreview, EintragDB) Values(@DokID, @Filename, @Preview, @StandPreview, @EintragDB)"
                cmd.ExecuteNonQuery()
            End If
        Finally
            If WasClosed Then Connection.Close()
        End Try
    End Sub

#End Region

End Class
