' Stand-in for the Solid Edge Framework type library (SolidEdgeFramework): the application, its documents and events,
' the add-in interfaces and the AddIn object with its command connection point, as far as FFedge and FFprep use them.
' Documents live in plain text files (format: DocumentFile.vb). Enum values as the Solid Edge type library has them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports SolidEdgeStandIn

Namespace SolidEdgeFramework

    Public Enum DocumentTypeConstants
        igPartDocument = 1
        igDraftDocument = 2
        igAssemblyDocument = 3
        igSheetMetalDocument = 4
        igUnknownDocument = 5
        igWeldmentDocument = 6
        igWeldmentAssemblyDocument = 7
        igSyncPartDocument = 8
        igSyncSheetMetalDocument = 9
        igSyncAssemblyDocument = 10
    End Enum

    Public Enum DocumentStatus
        igStatusAvailable = 0
        igStatusInWork = 1
        igStatusInReview = 2
        igStatusReleased = 3
        igStatusBaselined = 4
        igStatusObsolete = 5
    End Enum

    Public Enum SeButtonStyle
        seButtonAutomatic = 1
        seButtonCaption = 2
        seButtonIcon = 3
        seButtonIconAndCaption = 4
    End Enum

    Public Enum SeConnectMode
        seConnectAtStartup = 1
        seConnectByUser = 2
        seConnectExternally = 3
    End Enum

    Public Enum SeDisconnectMode
        seDisconnectAtShutdown = 1
        seDisconnectByUser = 2
        seDisconnectExternally = 3
    End Enum

    Public Enum ApplicationGlobalConstants
        seApplicationGlobalRevisionDelimiter = 33
        seApplicationGlobalTemplateRootFolder = 51
    End Enum

    Public Enum SolidEdgeCommandConstants
        seAssemblyPlacePartCommand = 32791
    End Enum

    Public Interface ISolidEdgeAddIn
        Sub OnConnection(Application As Object, ConnectMode As SeConnectMode, AddInInstance As AddIn)
        Sub OnConnectToEnvironment(EnvCatID As String, pEnvironmentDispatch As Object, bFirstTime As Boolean)
        Sub OnDisconnection(DisconnectMode As SeDisconnectMode)
    End Interface

    <Guid("0F539244-4816-11D2-B5AC-080036E8B802")>
    Public Interface ISEAddInEvents
        Sub OnCommand(CommandID As Integer)
        Sub OnCommandHelp(hFrameWnd As Integer, HelpCommandID As Integer, CommandID As Integer)
        Sub OnCommandUpdateUI(CommandID As Integer, ByRef CommandFlags As Integer, ByRef MenuItemText As String, ByRef BitmapID As Integer)
    End Interface

    Public Interface ISEApplicationEvents_Event
        Event AfterActiveDocumentChange(theDocument As Object)
        Event AfterDocumentOpen(theDocument As Object)
        Event BeforeDocumentClose(theDocument As Object)
        Event BeforeDocumentSave(theDocument As Object)
        Event BeforeQuit()
    End Interface

    Public Interface DISEFileUIEvents_Event
        Event OnCreateInPlacePartUI(ByRef Filename As String, ByRef AppendToTitle As String, ByRef Template As String)
    End Interface

    ''' <summary>
    ''' Application events. As with a COM event source, an exception in a sink becomes an HRESULT for the source, which
    ''' goes on.
    ''' </summary>
    Public Class ApplicationEvents
        Implements ISEApplicationEvents_Event
        Public Event AfterActiveDocumentChange(theDocument As Object) Implements ISEApplicationEvents_Event.AfterActiveDocumentChange
        Public Event AfterDocumentOpen(theDocument As Object) Implements ISEApplicationEvents_Event.AfterDocumentOpen
        Public Event BeforeDocumentClose(theDocument As Object) Implements ISEApplicationEvents_Event.BeforeDocumentClose
        Public Event BeforeDocumentSave(theDocument As Object) Implements ISEApplicationEvents_Event.BeforeDocumentSave
        Public Event BeforeQuit() Implements ISEApplicationEvents_Event.BeforeQuit

        Friend Shared Function Sink(call_ As Action) As Integer
            Try
                call_()
                Return 0
            Catch ex As Exception
                Return Marshal.GetHRForException(ex)
            End Try
        End Function

        Friend Sub ActiveDocumentChanged(d As Object)
            Sink(Sub() RaiseEvent AfterActiveDocumentChange(d))
        End Sub
        Friend Sub DocumentOpened(d As Object)
            Sink(Sub() RaiseEvent AfterDocumentOpen(d))
        End Sub
        Friend Sub DocumentClosing(d As Object)
            Sink(Sub() RaiseEvent BeforeDocumentClose(d))
        End Sub
        Friend Sub DocumentSaving(d As Object)
            Sink(Sub() RaiseEvent BeforeDocumentSave(d))
        End Sub
        Friend Sub Quitting()
            Sink(Sub() RaiseEvent BeforeQuit())
        End Sub
    End Class

    Public Class FileUIEvents
        Implements DISEFileUIEvents_Event
        Public Event OnCreateInPlacePartUI(ByRef Filename As String, ByRef AppendToTitle As String, ByRef Template As String) Implements DISEFileUIEvents_Event.OnCreateInPlacePartUI

        ''' <summary>Asks the sinks for the file and template of a part created in place; returns their HRESULT (E_NOTIMPL: cancelled).</summary>
        Public Function CreateInPlacePartUI(ByRef Filename As String, ByRef AppendToTitle As String, ByRef Template As String) As Integer
            Try
                RaiseEvent OnCreateInPlacePartUI(Filename, AppendToTitle, Template)
                Return 0
            Catch ex As Exception
                Return Marshal.GetHRForException(ex)
            End Try
        End Function
    End Class

    Public Class CommandBarButton
        Public ReadOnly Property CommandBarName As String
        Public ReadOnly Property CommandID As Integer
        Public Property Style As SeButtonStyle = SeButtonStyle.seButtonAutomatic

        Friend Sub New(bar As String, id As Integer)
            CommandBarName = bar : CommandID = id
        End Sub
    End Class

    Public Interface AddIn
        Property GuiVersion As Integer
        Property Description As String
        Function AddCommandBarButton(EnvCatID As String, CommandBarName As String, CommandID As Integer) As CommandBarButton
    End Interface

    ''' <summary>
    ''' The host's object for one add-in: it takes the add-in's commands and buttons and offers the ISEAddInEvents
    ''' connection point through which the host sends the commands.
    ''' </summary>
    Public Class AddInClass
        Implements AddIn, ComTypes.IConnectionPointContainer
        Public Property GuiVersion As Integer Implements AddIn.GuiVersion
        Public Property Description As String Implements AddIn.Description
        ''' <summary>Command id -> command string (name, tooltip, status text, separated by line feeds).</summary>
        Public ReadOnly Commands As New SortedDictionary(Of Integer, String)
        Public ReadOnly Buttons As New List(Of CommandBarButton)
        Private ReadOnly commandEvents As ConnectionPoint

        Public Sub New()
            commandEvents = New ConnectionPoint(Me, GetType(ISEAddInEvents).GUID)
        End Sub

        Public Sub SetAddInInfo(ResourceFilename As Integer, EnvironmentCatID As String, CategoryName As String, IDColorBitmapMedium As Integer,
                                IDColorBitmapLarge As Integer, IDMonochromeBitmapMedium As Integer, IDMonochromeBitmapLarge As Integer,
                                NumberOfCommands As Integer, ByRef CommandNames As Array, ByRef CommandIDs As Array)
            ' Only the command strings are recorded, keyed by their IDs. The resource,
            ' environment, category and bitmap arguments are ignored, whereas Solid Edge uses them
            ' to build the add-in's commands and icons in its user interface.
            For i As Integer = 0 To NumberOfCommands - 1
                Commands(CInt(CommandIDs.GetValue(i))) = CStr(CommandNames.GetValue(i))
            Next
        End Sub

        Public Function AddCommandBarButton(EnvCatID As String, CommandBarName As String, CommandID As Integer) As CommandBarButton Implements AddIn.AddCommandBarButton
            ' EnvCatID is ignored and the button is only added to Buttons. Solid Edge places it on
            ' the named command bar of that environment.
            Dim b As New CommandBarButton(CommandBarName, CommandID)
            Buttons.Add(b)
            Return b
        End Function

        ''' <summary>Sends a command to every advised sink; returns the first failing HRESULT, 0 if all went well.</summary>
        Public Function FireCommand(CommandID As Integer) As Integer
            Dim hr As Integer = 0
            For Each s As ISEAddInEvents In commandEvents.Sinks.Values.ToArray()
                Dim r As Integer = ApplicationEvents.Sink(Sub() s.OnCommand(CommandID))
                If hr = 0 Then hr = r
            Next
            Return hr
        End Function

        Private Sub EnumConnectionPoints(ByRef ppEnum As ComTypes.IEnumConnectionPoints) Implements ComTypes.IConnectionPointContainer.EnumConnectionPoints
            Throw New COMException("Enumeration is not supported", ConnectionPoint.E_NOTIMPL)
        End Sub

        Private Sub FindConnectionPoint(ByRef riid As Guid, ByRef ppCP As ComTypes.IConnectionPoint) Implements ComTypes.IConnectionPointContainer.FindConnectionPoint
            ppCP = Nothing
            If riid <> commandEvents.Iid Then Throw New COMException("No such connection point", &H80040200) ' CONNECT_E_NOCONNECTION
            ppCP = commandEvents
        End Sub
    End Class

    ''' <summary>A connection point: sinks implementing the interface with the point's IID are advised under a cookie.</summary>
    Friend Class ConnectionPoint
        Implements ComTypes.IConnectionPoint
        Friend Const E_NOTIMPL As Integer = &H80004001
        Friend ReadOnly Iid As Guid, Sinks As New Dictionary(Of Integer, Object)
        Private ReadOnly container As ComTypes.IConnectionPointContainer
        Private nextCookie As Integer = 1

        Friend Sub New(container As ComTypes.IConnectionPointContainer, iid As Guid)
            Me.container = container : Me.Iid = iid
        End Sub

        Public Sub GetConnectionInterface(ByRef pIID As Guid) Implements ComTypes.IConnectionPoint.GetConnectionInterface
            pIID = Iid
        End Sub

        Public Sub GetConnectionPointContainer(ByRef ppCPC As ComTypes.IConnectionPointContainer) Implements ComTypes.IConnectionPoint.GetConnectionPointContainer
            ppCPC = container
        End Sub

        Public Sub Advise(pUnkSink As Object, ByRef pdwCookie As Integer) Implements ComTypes.IConnectionPoint.Advise
            If pUnkSink Is Nothing OrElse Not pUnkSink.GetType().GetInterfaces().Any(Function(t) t.GUID = Iid) Then
                Throw New COMException("The sink does not implement the interface", &H80040202) ' CONNECT_E_CANNOTCONNECT
            End If
            pdwCookie = nextCookie
            nextCookie += 1
            Sinks(pdwCookie) = pUnkSink
        End Sub

        Public Sub Unadvise(dwCookie As Integer) Implements ComTypes.IConnectionPoint.Unadvise
            If Not Sinks.Remove(dwCookie) Then Throw New COMException("No such connection", &H80040200)
        End Sub

        Public Sub EnumConnections(ByRef ppEnum As ComTypes.IEnumConnections) Implements ComTypes.IConnectionPoint.EnumConnections
            Throw New COMException("Enumeration is not supported", E_NOTIMPL)
        End Sub
    End Class

    Public Class Application
        Friend ReadOnly Events As New ApplicationEvents, UIEvents As New FileUIEvents
        Private active As SolidEdgeDocument

        Public Sub New()
            Documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents As Documents
        ''' <summary>
        ''' Only stored here; in Solid Edge, setting it shows or hides the main window.
        ''' </summary>
        Public Property Visible As Boolean
        ''' <summary>
        ''' Only stored here; nothing reads it. In Solid Edge, False suppresses the application's
        ''' message dialogs.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        ''' <summary>Commands started with StartCommand, in order (the stand-in has no commands of its own to run).</summary>
        Public ReadOnly StartedCommands As New List(Of Integer)

        Public ReadOnly Property Version As String
            Get
                Return Settings.Version
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Object
            Get
                Return active
            End Get
        End Property

        Public ReadOnly Property ActiveDocumentType As DocumentTypeConstants
            Get
                Return If(active Is Nothing, DocumentTypeConstants.igUnknownDocument, active.Type)
            End Get
        End Property

        Public ReadOnly Property ApplicationEvents As Object
            Get
                Return Events
            End Get
        End Property

        Public ReadOnly Property FileUIEvents As Object
            Get
                Return UIEvents
            End Get
        End Property

        ''' <summary>A parameter not given in the settings comes back as Nothing.</summary>
        Public Sub GetGlobalParameter(Parameter As ApplicationGlobalConstants, ByRef ParameterValue As Object)
            ParameterValue = Nothing
            Settings.Globals.TryGetValue(CInt(Parameter), ParameterValue)
        End Sub

        Public Function GetMaterialTable() As MatTable
            Return New MatTable()
        End Function

        Public Sub StartCommand(CommandID As SolidEdgeCommandConstants)
            StartedCommands.Add(CommandID)
        End Sub

        ''' <summary>BeforeQuit, then every document is closed without saving.</summary>
        Public Sub Quit()
            Events.Quitting()
            For Each d As SolidEdgeDocument In Documents.List.ToArray()
                d.Close(False)
            Next
        End Sub

        Friend Sub Activate(d As SolidEdgeDocument)
            If active Is d Then Return
            active = d
            If d IsNot Nothing Then Events.ActiveDocumentChanged(d)
        End Sub

        Friend Sub Closed(d As SolidEdgeDocument)
            Documents.List.Remove(d)
            If active Is d Then Activate(Documents.List.LastOrDefault())
        End Sub
    End Class

    Public Class Documents
        Implements IEnumerable
        Friend ReadOnly App As Application, List As New List(Of SolidEdgeDocument)

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Object
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public ReadOnly Property TemplatePath As String
            Get
                Return Settings.TemplatePath
            End Get
        End Property

        ''' <summary>
        ''' Opens a document file (a missing or empty one as a new document of its extension's type) and makes it active;
        ''' a document already open is only activated.
        ''' </summary>
        Public Function Open(Filename As String) As Object
            Dim d As SolidEdgeDocument = Find(Filename)
            If d Is Nothing Then
                ' Solid Edge fails to open a file that does not exist, while here
                ' DocumentFile.Load turns it into a new document.
                d = SolidEdgeDocument.Create(App, DocumentFile.Load(Filename))
                List.Add(d)
                App.Events.DocumentOpened(d)
            End If
            App.Activate(d)
            Return d
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function

        Private Function Find(file As String) As SolidEdgeDocument
            Return List.Find(Function(x) String.Equals(x.FullName, file, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A linked file: the open document of that name, else the file read without opening it.</summary>
        Friend Function Linked(file As String) As SolidEdgeDocument
            Return If(Find(file), SolidEdgeDocument.Create(App, DocumentFile.Load(file, True)))
        End Function
    End Class

    Public Class SolidEdgeDocument
        Friend ReadOnly Data As DocumentFile
        Private ReadOnly app As Application
        Private isReadOnly As Boolean

        Friend Sub New(app As Application, data As DocumentFile)
            Me.app = app : Me.Data = data
            isReadOnly = File.Exists(data.FullName) AndAlso (File.GetAttributes(data.FullName) And FileAttributes.ReadOnly) <> 0
        End Sub

        Friend Shared Function Create(app As Application, data As DocumentFile) As SolidEdgeDocument
            Select Case data.Type
                Case DocumentTypeConstants.igPartDocument : Return New SolidEdgePart.PartDocument(app, data)
                Case DocumentTypeConstants.igSheetMetalDocument : Return New SolidEdgePart.SheetMetalDocument(app, data)
                Case DocumentTypeConstants.igWeldmentDocument : Return New SolidEdgePart.WeldmentDocument(app, data)
                Case DocumentTypeConstants.igAssemblyDocument : Return New SolidEdgeAssembly.AssemblyDocument(app, data)
                Case DocumentTypeConstants.igDraftDocument : Return New SolidEdgeDraft.DraftDocument(app, data)
                Case Else : Throw New ArgumentException("Not a Solid Edge document: " & data.FullName)
            End Select
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return app
            End Get
        End Property

        Public ReadOnly Property Type As DocumentTypeConstants
            Get
                Return Data.Type
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return Data.FullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return Data.FullName.Substring(Data.FullName.LastIndexOfAny({"\"c, "/"c}) + 1)
            End Get
        End Property

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return isReadOnly
            End Get
        End Property

        Public ReadOnly Property Dirty As Boolean
            Get
                Return Data.Dirty
            End Get
        End Property

        Public Property Status As DocumentStatus
            Get
                Return CType(CInt(Data.GetSet("ExtendedSummaryInformation").ByID(7).Value), DocumentStatus)
            End Get
            Set(value As DocumentStatus)
                Data.GetSet("ExtendedSummaryInformation").ByID(7).SetValue(CInt(value))
                Data.Dirty = True
            End Set
        End Property

        Public ReadOnly Property Properties As Object
            Get
                Return New PropertySets(Data)
            End Get
        End Property

        Public ReadOnly Property Variables As Variables
            Get
                Return New Variables(Data)
            End Get
        End Property

        Public ReadOnly Property UnitsOfMeasure As UnitsOfMeasure
            Get
                Return New UnitsOfMeasure(Data)
            End Get
        End Property

        ''' <summary>BeforeDocumentSave, then the file is written (Last Author and Last Save Date stamped).</summary>
        Public Sub Save()
            app.Events.DocumentSaving(Me)
            Dim s As PropSet = Data.GetSet("SummaryInformation")
            s.ByID(8)?.SetValue(Environment.UserName)
            s.ByID(13)?.SetValue(Date.Now)
            Data.Save(Data.FullName)
        End Sub

        Public Sub SaveAs(NewName As String)
            Data.FullName = NewName
            isReadOnly = False
            Save()
        End Sub

        ''' <summary>Saves first when SaveChanges is True (under SaveAsFileName if one is given), then BeforeDocumentClose.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional SaveAsFileName As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
            If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then
                If TypeOf SaveAsFileName Is String Then SaveAs(CStr(SaveAsFileName)) Else Save()
            End If
            app.Events.DocumentClosing(Me)
            app.Closed(Me)
        End Sub
    End Class

    Public Class PropertySets
        Private ReadOnly data As DocumentFile

        Friend Sub New(data As DocumentFile)
            Me.data = data
        End Sub

        Default Public ReadOnly Property Item(Name As String) As Properties
            Get
                Return New Properties(data.GetSet(Name))
            End Get
        End Property
    End Class

    ''' <summary>One property set of a document; Item takes a name or a 1-based index.</summary>
    Public Class Properties
        Inherits PropertyList(Of [Property])

        Friend Sub New(s As PropSet)
            MyBase.New(s, 1, Function(p) New [Property](s, p))
        End Sub

        Public Function Add(Name As String, Value As Object) As [Property]
            Return New [Property](s, s.Add(Name, Value))
        End Function
    End Class

    Public Class [Property]
        Private ReadOnly s As PropSet, p As PropEntry

        Friend Sub New(s As PropSet, p As PropEntry)
            Me.s = s : Me.p = p
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return p.Name
            End Get
        End Property

        ''' <summary>The variant type code of the value: 30 text, 3 number, 11 boolean, 64 date.</summary>
        Public ReadOnly Property Type As Integer
            Get
                Return p.Type
            End Get
        End Property

        Public Property Value As Object
            Get
                Return p.Value
            End Get
            Set(v As Object)
                p.SetValue(v)
                s.Doc.Dirty = True
            End Set
        End Property

        Public Sub Delete()
            s.Items.Remove(p)
            s.Doc.Dirty = True
        End Sub
    End Class

    Public Class Variables
        Private ReadOnly data As DocumentFile

        Friend Sub New(data As DocumentFile)
            Me.data = data
        End Sub

        Public Function Translate(Name As String) As Variable
            If Not data.Variables.ContainsKey(Name) Then Throw New ArgumentException("No variable " & Name)
            Return New Variable(data.Variables(Name))
        End Function
    End Class

    Public Class Variable
        Public ReadOnly Property Value As Double

        Friend Sub New(value As Double)
            Me.Value = value
        End Sub
    End Class

    Public Class UnitsOfMeasure
        Private ReadOnly data As DocumentFile

        Friend Sub New(data As DocumentFile)
            Me.data = data
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As UnitOfMeasure
            Get
                If Not data.Units.ContainsKey(Index) Then Throw New ArgumentException("No unit of measure " & Index)
                Return New UnitOfMeasure(data.Units(Index)(0), data.Units(Index)(1))
            End Get
        End Property
    End Class

    Public Class UnitOfMeasure
        Public ReadOnly Property Units As Integer
        Public ReadOnly Property Precision As Integer

        Friend Sub New(units As Integer, precision As Integer)
            Me.Units = units : Me.Precision = precision
        End Sub
    End Class

    ''' <summary>The material table of the settings (name and density).</summary>
    Public Class MatTable
        Public Sub ApplyMaterial(pDocument As Object, MaterialName As String)
            If Not Settings.Materials.ContainsKey(MaterialName) Then Throw New ArgumentException("No material " & MaterialName)
            Dim d As DocumentFile = DirectCast(pDocument, SolidEdgeDocument).Data
            d.GetSet("MechanicalModeling").ByID(3).SetValue(MaterialName)
            d.Dirty = True
        End Sub

        Public Sub GetMaterialList(ByRef NumMaterials As Integer, ByRef MaterialList As Object)
            Dim names() As String = Settings.Materials.Keys.ToArray()
            NumMaterials = names.Length
            MaterialList = names
        End Sub
    End Class

End Namespace
