' Stand-in for the Solid Edge program (Edge.exe) in its part towards the FFedge add-in, and no more: it creates the
' application (SolidEdgeInterop), makes the add-in by its ProgId, connects it, opens a document, sends the add-in's
' commands through the connection point the add-in advised, creates a part in place in an assembly ("inplace"), saves,
' closes, quits and disconnects.
'   mono SolidEdgeHost.exe <document file> [command ids | inplace ...]
Imports System.IO
Imports System.Reflection
Imports SolidEdgeFramework

Public Class Host
    ''' <summary>Environment category of each document type, as add-ins register for them.</summary>
    Private Shared ReadOnly Environments As New Dictionary(Of DocumentTypeConstants, String) From {
        {DocumentTypeConstants.igPartDocument, "{26618396-09D6-11D1-BA07-080036230602}"},
        {DocumentTypeConstants.igAssemblyDocument, "{26618395-09D6-11D1-BA07-080036230602}"},
        {DocumentTypeConstants.igSheetMetalDocument, "{26618398-09D6-11D1-BA07-080036230602}"},
        {DocumentTypeConstants.igDraftDocument, "{08244193-B78D-11D2-9216-00C04F79BE98}"},
        {DocumentTypeConstants.igWeldmentDocument, "{7313526A-276F-11D4-B64E-00C04F79B2BF}"}}

    Public ReadOnly Application As New Application
    Public ReadOnly AddIn As New AddInClass
    Public AddInObject As ISolidEdgeAddIn
    Private ReadOnly connectedEnvironments As New HashSet(Of String)

    ''' <summary>Loads the add-in's assembly from the host's folder, makes the add-in by its ProgId and calls OnConnection.</summary>
    Public Sub Connect(Optional progId As String = "FFedge.Addin", Optional assemblyFile As String = "FFedge.dll")
        Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(GetType(Host).Assembly.Location), assemblyFile))
        AddInObject = CType(CreateObject(progId), ISolidEdgeAddIn)
        AddInObject.OnConnection(Application, SeConnectMode.seConnectAtStartup, AddIn)
    End Sub

    ''' <summary>
    ''' Opens a document (AfterDocumentOpen) and connects the add-in to the document's environment
    ''' (OnConnectToEnvironment; first time there: SetAddInInfo and the buttons).
    ''' </summary>
    Public Function OpenDocument(file As String) As SolidEdgeDocument
        Dim doc As SolidEdgeDocument = CType(Application.Documents.Open(file), SolidEdgeDocument)
        Dim env As String = Environments(doc.Type)
        AddInObject.OnConnectToEnvironment(env, Nothing, connectedEnvironments.Add(env))
        Return doc
    End Function

    ''' <summary>Sends a command to the add-in (ISEAddInEvents.OnCommand); returns the HRESULT, 0 when it went well.</summary>
    Public Function FireCommand(commandId As Integer) As Integer
        Return AddIn.FireCommand(commandId)
    End Function

    ''' <summary>
    ''' Creates a part in place in the active assembly: asks the add-in for the part's file and template
    ''' (OnCreateInPlacePartUI) and, when it answered 0 with a file, makes the part from the template and opens it.
    ''' Returns the add-in's HRESULT.
    ''' </summary>
    Public Function CreateInPlacePart(ByRef filename As String) As Integer
        Dim title As String = Nothing, template As String = Nothing
        Dim hr As Integer = CType(Application.FileUIEvents, FileUIEvents).CreateInPlacePartUI(filename, title, template)
        If hr = 0 AndAlso Not String.IsNullOrEmpty(filename) Then
            File.Copy(template, filename)
            OpenDocument(filename)
        End If
        Return hr
    End Function

    ''' <summary>Saves and closes every open document (BeforeDocumentSave, BeforeDocumentClose).</summary>
    Public Sub SaveAndCloseAll()
        For Each doc As SolidEdgeDocument In Application.Documents.Cast(Of SolidEdgeDocument)().ToArray()
            doc.Save()
            doc.Close()
        Next
    End Sub

    ''' <summary>Quits the application (BeforeQuit) and disconnects the add-in (OnDisconnection).</summary>
    Public Sub Quit()
        Application.Quit()
        AddInObject.OnDisconnection(SeDisconnectMode.seDisconnectAtShutdown)
    End Sub

    Public Shared Function Run(args As String()) As Integer
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: SolidEdgeHost.exe <document file> [command ids | inplace ...]")
            Return 2
        End If
        Dim h As New Host
        h.Connect()
        h.OpenDocument(Path.GetFullPath(args(0)))
        For Each c In h.AddIn.Commands
            Console.WriteLine("command {0}: {1}", c.Key, c.Value.Split(ControlChars.Lf)(1))
        Next
        For Each a As String In args.Skip(1)
            If a <> "inplace" Then
                Console.WriteLine("OnCommand({0}): HRESULT 0x{1:X8}", a, h.FireCommand(CInt(a)))
            ElseIf h.Application.ActiveDocumentType <> DocumentTypeConstants.igAssemblyDocument Then
                Console.WriteLine("inplace: a part is created in place only in an assembly")
            Else
                Dim part As String = Nothing
                Console.WriteLine("OnCreateInPlacePartUI: HRESULT 0x{0:X8}, part {1}", h.CreateInPlacePart(part), part)
            End If
        Next
        h.SaveAndCloseAll()
        h.Quit()
        Return 0
    End Function

    <STAThread>
    Public Shared Function Main(args As String()) As Integer
        Return Run(args)
    End Function
End Class
