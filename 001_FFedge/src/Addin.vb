' Hooks a Solid Edge add-in into the host. OnConnection stores the application and add-in objects
' in the shared Data module, checks the companion library and subscribes to application and
' file-UI events, while OnConnectToEnvironment builds the command table and buttons for each
' environment. BeforeDocumentSave fills user and status fields, enforces required metadata and
' marks the file in DirtyFlagCache; BeforeDocumentClose then writes that file to the database and
' clears the mark. OnCreateInPlacePartUI and AfterDocumentOpen cooperate through
' OnCreateInPlacePartFilename, so a part created in place is saved to the database once it opens
' and data is available. Shared registration methods write and remove the COM class key through
' which the host finds the add-in.
Option Explicit On
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports SolidEdgeFramework

''' <summary>
''' RegisterFunction and UnregisterFunction both build the CLSID registry key from this Guid through
''' t.GUID, so the key written and the key deleted follow this attribute.
''' </summary>
<ProgId("FFedge.Addin"), Guid("CC2D7FD3-B5D1-4C1B-9845-6D4296B695FD")> _
Public Class Addin

    Implements ISolidEdgeAddIn

#Region "Lokale Variablen"

    ' Wichtig: Deklarieren Sie die Ereignishandler als privates Klassenmitglied. 
    ' Andernfalls verschwindet der Benutzer aus dem Musterbereich, da er von der Garbage Collection zerstört wird, wenn er aus dem
    ' aus dem aktuellen Geltungsbereich geht.
    Private addinEventsHandler As AddinEventsHandler

    ''' <summary>
    ''' Assigning these WithEvents fields in OnConnection attaches every method with a matching
    ''' Handles clause; until then no application or file-UI events reach this class.
    ''' </summary>
    Private WithEvents applicationEvents As ISEApplicationEvents_Event
    Private WithEvents FileUIEvents As DISEFileUIEvents_Event

    ''' <summary>
    ''' The AddIn object handed over in OnConnection; OnConnectToEnvironment uses it for the
    ''' late-bound SetAddInInfo call and for adding command bar buttons.
    ''' </summary>
    Private objaddin As SolidEdgeFramework.AddIn

    ''' <summary>
    ''' Name of the part file chosen in OnCreateInPlacePartUI. AfterDocumentOpen compares each
    ''' opened document against it and resets it to empty after the database save, so empty means no
    ''' in-place part is pending.
    ''' </summary>
    Private OnCreateInPlacePartFilename As String = ""

    'from dirty handling
    'document-flag-chache -> saving DB triggered by dirty-flag
    Private DirtyFlagCache As New Hashtable

#End Region

    ''' <summary>
    ''' ANSI LoadLibrary from kernel32, used to load the icon library; the returned module handle,
    ''' or 0 when loading fails, is passed first to SetAddInInfo.
    ''' </summary>
    Public Declare Function api_LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Integer

    ''' <summary>
    ''' RegisterFunction writes eight of these category GUIDs as Environment Categories subkeys
    ''' under the class key, and the implemented category it writes has the same GUID as
    ''' CATID_SEAddI.
    ''' </summary>
    Const CATID_SEAddI As String = "{26B1D2D1-2B03-11d2-B589-080036E8B802}"
    Const CATID_SEAsse As String = "{26618395-09D6-11D1-BA07-080036230602}"
    Const CATID_SEPart As String = "{26618396-09D6-11D1-BA07-080036230602}"
    Const CATID_SEShee As String = "{26618398-09D6-11D1-BA07-080036230602}"
    Const CATID_SEDraf As String = "{08244193-B78D-11D2-9216-00C04F79BE98}"
    Const CATID_SEWeld As String = "{7313526A-276F-11D4-B64E-00C04F79B2BF}"
    Const CATID_DMAsse As String = "{2C3C2A72-3A4A-471D-98B5-E3A8CFA4A2BF}"
    Const CATID_DMPart As String = "{D9B0BB85-3A6C-4086-A0BB-88A1AAD57A58}"
    Const CATID_DMShee As String = "{9CBF2809-FF80-4DBC-98F2-B82DABF3530F}"
    Const CATID_AllDoc As String = "{BAD41B8D-18FF-42c9-9611-8A00E6921AE8}"

#Region "Public Methods"

    ''' <summary>
    ''' Runs when the host loads the add-in. Any exception in the steps below ends in one message
    ''' box, so a failure before the event fields are assigned leaves the add-in without document
    ''' events.
    ''' </summary>
    Private Sub ISolidEdgeAddIn_OnConnection(ByVal Application As Object, ByVal ConnectMode As SolidEdgeFramework.SeConnectMode, ByVal AddInInstance As SolidEdgeFramework.AddIn) Implements SolidEdgeFramework.ISolidEdgeAddIn.OnConnection
        Try
            ' Speichern Sie diese im Hinblick auf die Verbindung verfügbar gemachte Instanz des AddIn-Objekts.
            AddInInstance.GuiVersion = 9

            AddInInstance.Description = vbLf & Data.ProductName

            ' Initialisieren Sie hier alle erforderlichen benutzerdefinierten Komponenten.
            objaddin = AddInInstance

            ' Stellen Sie Zugriff auf die Anwendung zur Verfügung.
            Data.seApp = CType(Application, SolidEdgeFramework.Application)


            ' Keeps only the text before the first dot of the host version string, converted to an
            ' integer; later checks such as SEVersion > 20 and SEVersion < 21 choose the button
            ' layout and template names from this major number.
            Data.SEVersion = CInt(Split(Data.seApp.Version, ".")(0))


            Const sUpdateExecutable As String = "myupdate.exe"
            ' The library must sit in the folder of the host executable, not of this add-in, and
            ' report exactly this version through Data.Config.FFCVersion. Or evaluates both sides,
            ' so FFCVersion is called even when the file is missing.
            If Not System.IO.File.Exists(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\" & "FastFinderCommons.dll") Or Not ("4.21.2.572" = Data.Config.FFCVersion()) Then
                MsgBox("Die Datei FastFinderCommons.dll existiert nicht oder hat eine falsche Version." & vbCrLf & _
                       "Beenden Sie Solid Edge. Es wird dann ein Update durchgefürt." & vbCrLf & _
                       "Starten Sie anschliessend Solid Edge erneut." & vbCrLf & _
                       "Falls das Problem weiterhin besteht, deaktivieren Sie das Fastfinder ADD-In" & vbCrLf & _
                       "und setzen sich mit dem Support in Verbindung.", MsgBoxStyle.Exclamation, "FFCommons Fehler")



                ' The updater is looked up next to this add-in assembly and receives that same
                ' folder as its command-line argument; a failed start is swallowed, so the user
                ' only sees the warning above.
                Dim strAppPath As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location)
                Try
                    Process.Start(strAppPath & "\" & sUpdateExecutable, strAppPath)
                Catch ex As Exception

                End Try

                ' The active document, if there is one, is closed without saving; the method then
                ' goes on and subscribes to events whatever the check found.
                Dim myDoc As SolidEdgeFramework.SolidEdgeDocument = Data.seApp.ActiveDocument
                If myDoc IsNot Nothing Then myDoc.Close(False, Missing.Value, Missing.Value)

            End If

            ' Created after the library check so it exists in every case; OnDisconnection disposes
            ' it.
            addinEventsHandler = New AddinEventsHandler(AddInInstance)
            'Das Eventhelferupdate empfangen
            applicationEvents = DirectCast(Data.seApp.ApplicationEvents, ISEApplicationEvents_Event)
            'Das UI-Helferupdate empfangen'
            FileUIEvents = DirectCast(Data.seApp.FileUIEvents, DISEFileUIEvents_Event)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Keine Verbindung zu Solid Edge")
        End Try
    End Sub

    ''' <summary>
    ''' Called by the host for each environment the add-in joins, with EnvCatID naming that
    ''' environment. The command table is rebuilt and sent on every call, while buttons are added
    ''' only when bFirstTime is set.
    ''' </summary>
    Public Sub OnConnectToEnvironment(ByVal EnvCatID As String, ByVal pEnvironmentDispatch As Object, ByVal bFirstTime As Boolean) Implements SolidEdgeFramework.ISolidEdgeAddIn.OnConnectToEnvironment
        Try
            ' Despite its name this holds a line feed, the separator between the fields of one
            ' command string and the prefix of each group name in the newer layout.
            Dim Prozentzeichen As Char = vbLf
            Dim Backslash As Char = "\"

            ' Holen der Assembly, die den Code für diese Addin-Klasse enthält
            Dim ass As [Assembly] = [Assembly].GetExecutingAssembly()

            'Zuweisen der AddinSetInfo-Werte
            Dim Anzahl As Integer = GetType(FFEdgeCommand).GetFields().Length - 2
            ' Anzahl is the highest index, so each array has Anzahl + 1 slots; the index of an
            ' entry is the command number later passed to AddCommandBarButton.
            Dim AddInIDArray(Anzahl) As String
            Dim AddInTooltipArray(Anzahl) As String
            Dim AddInStatusbarArray(Anzahl) As String
            Dim AddInGroupnameArray(Anzahl) As String
            AddInIDArray(0) = "Metadaten bearbeiten"
            AddInTooltipArray(0) = "Metadaten bearbeiten!"
            AddInStatusbarArray(0) = "Metadaten bearbeiten."
            AddInGroupnameArray(0) = "Eigenschaften"
            AddInIDArray(1) = "Excel Import / Export"
            AddInTooltipArray(1) = "Excel Import / Export!"
            AddInStatusbarArray(1) = "Import / Export."
            AddInGroupnameArray(1) = "Eigenschaften"
            AddInIDArray(2) = "Kategorisierung"
            AddInTooltipArray(2) = "Kategorisierung des Solid Edge-Dokuments!"
            AddInStatusbarArray(2) = "Kategorisierung des Solid Edge-Dokuments."
            AddInGroupnameArray(2) = "Eigenschaften"
            AddInIDArray(3) = "Schriftkopf ausfüllen"
            AddInTooltipArray(3) = "Schriftkopf ausfüllen!"
            AddInStatusbarArray(3) = "Schriftkopf ausfüllen."
            AddInGroupnameArray(3) = "Schriftfeld"
            ' Entries are filled out of index order; only the index counts, and for older hosts it
            ' also matters which neighbouring indexes share a group name.
            AddInIDArray(8) = "FastFinder-Freigabe"
            AddInTooltipArray(8) = "Reversible Freigabe des Solid Edge-Dokuments mit FastFinder!"
            AddInStatusbarArray(8) = "Reversible Freigabe des Solid Edge-Dokuments mit FastFinder."
            AddInGroupnameArray(8) = "Workflow"
            AddInIDArray(6) = "Revisionierung"
            AddInTooltipArray(6) = "Revisionierung!"
            AddInStatusbarArray(6) = "Revision erstellen."
            AddInGroupnameArray(6) = "Speichern"
            AddInIDArray(5) = "<Kopie ... zur Laufzeit>"
            AddInTooltipArray(5) = "Speichern unter mit Dateinamen-Assistent!"
            AddInStatusbarArray(5) = "Speichert die Datei unter einem neuen Namen und hilft beim Finden eines eindeutigen Dateinamens."
            AddInGroupnameArray(5) = "Speichern"
            AddInIDArray(10) = "in DB eintragen"
            AddInTooltipArray(10) = "in DB eintragen!"
            AddInStatusbarArray(10) = "in DB eintragen."
            AddInGroupnameArray(10) = "Sonstiges"
            AddInIDArray(4) = "Maßstab"
            AddInTooltipArray(4) = "Maßstab setzen!"
            AddInStatusbarArray(4) = "Maßstab setzen."
            AddInGroupnameArray(4) = "Schriftfeld"
            AddInIDArray(7) = "<Prüfung ... zur Laufzeit>"
            AddInTooltipArray(7) = "Zur Prüfung geben oder Prüfung beenden!"
            AddInStatusbarArray(7) = "Gibt ein Dokument zur Prüfung oder gibt es zurück an den Bearbeiter."
            AddInGroupnameArray(7) = "Workflow"
            AddInIDArray(9) = "<Link austauschen ... Zur Laufzeit>"
            AddInTooltipArray(9) = "Verwendete Teile oder Modelle durch neue Revisionen ersetzen."
            AddInStatusbarArray(9) = "Verwendete Teile oder Modelle austauschen..."
            AddInGroupnameArray(9) = "Speichern"
            AddInIDArray(11) = "über"
            AddInTooltipArray(11) = "Version!"
            AddInStatusbarArray(11) = "Versionsinfo."
            AddInGroupnameArray(11) = "Sonstiges"

            Dim commandIDStringsList As New ArrayList
            Dim commandOrStringsList As New ArrayList


            ' Hosts above major version 20 get one entry per command and a group name prefixed
            ' with a line feed. Example for i = 0: the product name and "0", line feed, "Metadaten
            ' bearbeiten", line feed, its tooltip, line feed, its status text.
            If Data.SEVersion > 20 Then

                For i As Integer = 0 To Anzahl
                    commandIDStringsList.Add(Data.ProductName & i.ToString & Prozentzeichen & AddInIDArray(i) & Prozentzeichen & AddInTooltipArray(i) & Prozentzeichen & AddInStatusbarArray(i))
                    commandOrStringsList.Add(i)
                    AddInGroupnameArray(i) = Prozentzeichen & AddInGroupnameArray(i)
                Next
            Else
                ' Older hosts get a backslash before the label whenever the group differs from the
                ' group of the previous index. With the groups filled above, index 3 (Schriftfeld
                ' after Eigenschaften) gets one, index 4 (Schriftfeld again) does not, and index 0
                ' never does.
                For i As Integer = 0 To Anzahl
                    If i = 0 Then
                        commandIDStringsList.Add(Data.ProductName & i.ToString() & Prozentzeichen & AddInIDArray(i) & Prozentzeichen & AddInTooltipArray(i) & Prozentzeichen & AddInStatusbarArray(i))
                        commandOrStringsList.Add(i)
                    Else
                        If AddInGroupnameArray(i).Equals(AddInGroupnameArray(i - 1)) Then
                            commandIDStringsList.Add(Data.ProductName & i.ToString() & Prozentzeichen & AddInIDArray(i) & Prozentzeichen & AddInTooltipArray(i) & Prozentzeichen & AddInStatusbarArray(i))
                            commandOrStringsList.Add(i)

                        Else
                            commandIDStringsList.Add(Data.ProductName & i.ToString() & Prozentzeichen & Backslash & AddInIDArray(i) & Prozentzeichen & AddInTooltipArray(i) & Prozentzeichen & AddInStatusbarArray(i))
                            commandOrStringsList.Add(i)
                        End If
                    End If
                Next
            End If


            ' Converted to typed String and Integer arrays for SetAddInInfo; commandOrStrings
            ' holds the plain indexes 0 to Anzahl.
            Dim commandIDStrings As Array = commandIDStringsList.ToArray(GetType(String))
            Dim commandOrStrings As Array = commandOrStringsList.ToArray(GetType(Integer))


            Dim hModule As Integer

            Dim filI As String = ass.Location

            ' Icons come from FFEdgeIcons.dll next to this assembly; when that file is missing,
            ' hModule stays 0 and SetAddInInfo receives 0.
            filI = System.IO.Path.GetDirectoryName(filI) + "\FFEdgeIcons.dll"


            hModule = 0

            If System.IO.File.Exists(filI) Then
                hModule = api_LoadLibrary(filI)
            End If

            ' Zuweisen der AddinSetInfo-Werte
            Dim AddInInfoValues() As Object = {hModule, EnvCatID, "FastFinder", 101, 102, 101, 102, Anzahl + 1, commandIDStrings, commandOrStrings}

            ' Parametermodifikator zuweisen, damit einige Werte als Verweis übergeben werden können
            Dim pm As ParameterModifier = New ParameterModifier(10)
            ' Marks the tenth argument, the command number array, as passed by reference;
            ' InvokeMember late-binds SetAddInInfo with the ten values in exactly the order of
            ' AddInInfoValues, including the command count Anzahl + 1.
            pm(9) = True

            ' Rufen Sie "SetAddInInfo" auf, um die Header-Informationen festzulegen
            objaddin.GetType.InvokeMember("SetAddInInfo", BindingFlags.InvokeMethod, Nothing, objaddin, AddInInfoValues, New ParameterModifier() {pm}, Nothing, Nothing)


            ' Buttons are added only on the first connection to this environment. Newer hosts get
            ' one button per command in the group built above, with style value 4; older hosts put
            ' every button under the bare product name.
            If bFirstTime Then

                If Data.SEVersion > 20 Then

                    For i As Integer = 0 To Anzahl
                        ' commandOrStringsList(i) equals i, so button i triggers command i; the
                        ' group text is the product name followed by the line-feed-prefixed group
                        ' name.
                        objaddin.AddCommandBarButton(EnvCatID, Data.ProductName & AddInGroupnameArray(i), CInt(commandOrStringsList(i))).Style = CType(4, SolidEdgeFramework.SeButtonStyle)
                    Next
                Else
                    For i As Integer = 0 To Anzahl
                        objaddin.AddCommandBarButton(EnvCatID, Data.ProductName, CInt(commandOrStringsList(i)))
                    Next
                End If
            End If


            ' Shared flag in Data: the first environment connection of the session, whichever
            ' environment it is, calls IsDataAvailable(True) once, and later connections skip it.
            If Data.FirstOnConnectToEnvironment Then
                Data.FirstOnConnectToEnvironment = False
                Data.IsDataAvailable(True)
            End If


        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Keine Verbindung zur Anwendungsumgebung")
        End Try
    End Sub

#End Region


#Region "Objektvariablen freigeben"

    ''' <summary>
    ''' Releases in a fixed order: the event handler is disposed first, then the configuration is
    ''' saved through Data.DLM, and only then is the application object released.
    ''' </summary>
    Private Sub ISolidEdgeAddIn_OnDisconnection(ByVal DisconnectMode As SolidEdgeFramework.SeDisconnectMode) Implements SolidEdgeFramework.ISolidEdgeAddIn.OnDisconnection

        Try
            'Lösen des Anwendungsteilnehmerbindung.
            If addinEventsHandler IsNot Nothing Then addinEventsHandler.Dispose()
            Data.Config.Save(Data.DLM)

            'Freigeben von seApp.
            If Data.seApp IsNot Nothing Then
                ' ReleaseComObject returns the remaining reference count, so looping until it
                ' reaches 0 drops every reference this process holds on the application wrapper
                ' before the field is cleared.
                While System.Runtime.InteropServices.Marshal.ReleaseComObject(Data.seApp) > 0
                End While
                Data.seApp = Nothing
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler beim Schliessen der Anwendung")
            ' An exception above leaves the method here, before the forced collection below.
            Exit Sub
        End Try

        ' Forcing a collection and waiting for finalizers lets COM wrappers that are no longer
        ' referenced let go of their host objects at disconnection time.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

#End Region


#Region "Methods für FastFinder"

    ''' <summary>
    ''' Only a draft document with the review-layer option switched on has its active sheet's
    ''' out-of-date drawing views updated; other sheets are not touched. The forced collection at
    ''' the end runs without checking DoManualGC.
    ''' </summary>
    Private Sub applicationEvents_AfterActiveDocumentChange(ByVal theDocument As Object) Handles applicationEvents.AfterActiveDocumentChange
        If theDocument Is Nothing Then Exit Sub

        Dim myDoc As SolidEdgeDraft.DraftDocument

        ' And on two Booleans evaluates both sides, so the config option is read on every document
        ' change, draft or not.
        Dim updateDoc As Boolean = CBool(theDocument.Type = SolidEdgeFramework.DocumentTypeConstants.igDraftDocument _
                                         And Data.Config.AsBoolean(ConfigItem.Data_IsShowReviewLayer_Drawing_ON_OFF))
        If updateDoc Then
            myDoc = DirectCast(theDocument, SolidEdgeDraft.DraftDocument)
            For Each myView As SolidEdgeDraft.DrawingView In myDoc.ActiveSheet.DrawingViews
                If Not myView.IsUpToDate Then myView.Update()
            Next
        End If

        'Release-Helfer-Objekte
        System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
        'Garbage-Collection zwingen
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Registers documents found in the application's Documents collection as open through
    ''' Data.SetFileIsOpen; documents not found there are skipped, and a failed registration only
    ''' produces a message.
    ''' </summary>
    Private Sub applicationEvents_AfterDocumentOpen(ByVal theDocument As Object) Handles applicationEvents.AfterDocumentOpen

        'To avoid connection to DB open msgbox
        Dim myFFDocument As New FFDocument(CType(theDocument, SolidEdgeFramework.SolidEdgeDocument))

        If IsMainDocument(CType(theDocument, SolidEdgeFramework.SolidEdgeDocument)) Then
            Try
                Data.SetFileIsOpen(myFFDocument.Filename)
            Catch ex As Exception
                MsgBox("Fehler bei Eintrag Verwendung in InitOnOpen von " & Environment.NewLine & myFFDocument.Filename, MsgBoxStyle.Critical, "Verwendung")
            End Try
        End If

        'After CreateInPlacePartForm
        If OnCreateInPlacePartFilename = FFDocument.DeleteMaster(myFFDocument.SEDocument.FullName) Then
            ' The pending name is reset only inside this branch: with no data available it stays
            ' set, so a later open of the same file tries again, while a failed save still resets
            ' it.
            If Data.IsDataAvailable(False) Then
                Try
                    Data.SaveDocToDB(Data.Connection, myFFDocument, False)
                Catch ex As Exception
                    MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
                End Try
                OnCreateInPlacePartFilename = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the open registration and, for files marked by BeforeDocumentSave, finishes the
    ''' deferred work: the read-only attribute for high status and the database write. Errors inside
    ''' the outer Try are swallowed, so the close goes on.
    ''' </summary>
    Private Sub applicationEvents_BeforeDocumentClose(ByVal theDocument As Object) Handles applicationEvents.BeforeDocumentClose

        '*************************************************************************
        'Foreach one have to check if documents are closing correctly..
        'otherwise the developer has to issue a forced close..
        'bad side effects are possible..
        'ex: still holding strucutres open..
        '*************************************************************************

        'attempt to clean up..
        Try
            Dim myFFDocument As New FFDocument(DirectCast(theDocument, SolidEdgeFramework.SolidEdgeDocument))
            Dim FullName As String
            Dim ExternI As Boolean
            Dim Filename As String
            ' Membership in the Documents collection decides both the removal of the open
            ' registration and, for names containing "!", whether the database save runs.
            ExternI = IsMainDocument(DirectCast(theDocument, SolidEdgeFramework.SolidEdgeDocument))

            If ExternI Then
                Try
                    Data.RemoveFileIsOpen(myFFDocument.Filename)
                Catch
                End Try
            End If

            ' The Hashtable returns Nothing for a file never marked, which converts to False, so
            ' documents not saved dirty in this session skip all database work.
            If DirtyFlagCache(myFFDocument.Filename) Then
                FullName = CStr(theDocument.fullname)
                ' Names without "!" are handled in every case; names with "!" only when ".asm"
                ' appears after the first character and the document is in the Documents
                ' collection. A name with "!" and ".par" but no ".asm" keeps its mark in the
                ' cache.
                If (FullName.IndexOf("!") > -1 And CStr(FullName).ToLower.IndexOf(".asm") > 0 And ExternI) Or (FullName.IndexOf("!") = -1) Then
                    Try
                        Filename = myFFDocument.Filename
                        ' When StatusByDLM succeeds and the status is 3 or higher, the file gets
                        ' the read-only attribute; errors here are swallowed and do not stop the
                        ' database save below.
                        If myFFDocument.StatusByDLM() Then
                            If myFFDocument.Status >= 3 Then
                                If (IO.File.GetAttributes(Filename) And IO.FileAttributes.ReadOnly) = 0 Then
                                    System.IO.File.SetAttributes(Filename, System.IO.File.GetAttributes(Filename) Or System.IO.FileAttributes.ReadOnly)
                                End If
                            End If
                        End If
                    Catch
                    End Try
                    If Data.IsDataAvailable(False) Then
                        Try
                            Data.SaveDocToDB(Data.Connection, myFFDocument, False)
                        Catch ex As Exception
                            MsgBox("Fehler beim Speichern in Datenbank" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern in Datenbank")
                        End Try
                    End If
                    ' Removed even when the save failed or was skipped for lack of data, so a
                    ' later close of the same file does not retry.
                    DirtyFlagCache.Remove(myFFDocument.Filename)
                End If
            End If
        Catch
        End Try

        ' DoManualGC is True as declared and is not changed in this class, so the collection runs
        ' on every close.
        If DoManualGC Then
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

    ''' <summary>
    ''' Works only on dirty documents. It stamps user and date fields according to status, repeats
    ''' the metadata form until required fields are filled or the user cancels, and marks the file
    ''' in DirtyFlagCache so that BeforeDocumentClose writes it to the database.
    ''' </summary>
    Private Sub applicationEvents_BeforeDocumentSave(ByVal theDocument As Object) Handles applicationEvents.BeforeDocumentSave
        Try
            Dim MHSFields As DataTable
            Dim ErrorString As String 'Error-Variable for Call-back ByRef
            Dim Result As DialogResult
            Dim MHSF As MetadatenForm

            Dim myFFDocument As New FFDocument(DirectCast(theDocument, SolidEdgeFramework.SolidEdgeDocument))

            If myFFDocument.SEDocument.Dirty Then 'only if modified..

                ' Bearbeiter -> nur für In Arbeit und Revision
                If myFFDocument.Status = FFDocument.StatusTypen.inArbeit OrElse myFFDocument.Status = FFDocument.StatusTypen.inRevision Then
                    ' Bearbeiter is overwritten with the Windows user name on every dirty save
                    ' while the status is inArbeit or inRevision.
                    myFFDocument.Bearbeiter = Environment.UserName
                End If

                ' InArbeitVon 
                If myFFDocument.Status = FFDocument.StatusTypen.inArbeit Then
                    ' InArbeitVon and InArbeitAm are set once, on the first dirty save while in
                    ' inArbeit, and cleared in any other status; the If guards write only when a
                    ' value actually changes.
                    If myFFDocument.InArbeitVon = "" Then

                        myFFDocument.InArbeitVon = Environment.UserName
                        myFFDocument.InArbeitAm = Now.ToString
                    End If
                Else 'Inarbeitvon entfernen
                    If Not myFFDocument.InArbeitVon = "" Then myFFDocument.InArbeitVon = ""
                    If Not myFFDocument.InArbeitAm = "" Then myFFDocument.InArbeitAm = ""
                End If

                ' FreigegebenVon
                If myFFDocument.Status >= FFDocument.StatusTypen.freigegeben Then
                    ' For status freigegeben or higher, the release user and time are stamped
                    ' once, while the user is still empty; lower statuses clear both.
                    If myFFDocument.FreigegebenVon = "" Then
                        If Not myFFDocument.FreigegebenVon = Environment.UserName Then myFFDocument.FreigegebenVon = Environment.UserName
                        myFFDocument.FreigegebenAm = Now.ToString
                    End If
                Else 'Freigabevon entfernen
                    If Not myFFDocument.FreigegebenVon = "" Then myFFDocument.FreigegebenVon = ""
                    If Not myFFDocument.FreigegebenAm = "" Then myFFDocument.FreigegebenAm = ""
                End If

                'ErstelltvonOriginal und ErstelltamOriginal setzen
                If myFFDocument.ErstelltNameOriginal = "" Then
                    ' The original author falls back to the current user when Autor is empty, and
                    ' the original date copies ErstelltDatum; both are written only while
                    ' ErstelltNameOriginal is still empty.
                    If myFFDocument.Autor = "" Then
                        myFFDocument.ErstelltNameOriginal = Environment.UserName
                    Else
                        myFFDocument.ErstelltNameOriginal = myFFDocument.Autor
                    End If
                    myFFDocument.ErstelltDatumOriginal = myFFDocument.ErstelltDatum
                End If

                'Pflichtfelder prüfen
                If Data.IsDataAvailable(True) Then 'helps to avoid connection to server 

                    If Data.Config.AsBoolean(ConfigItem.Data_UseMustFields_ON_OFF) Then
                        ErrorString = ""
                        Result = DialogResult.OK
                        Try

                            ' Required fields come from the table "Pflichtfeld" plus the extension
                            ' of the document type, with the plain "Pflichtfeld" table as fallback
                            ' when that returns no rows.
                            MHSFields = Data.DLM.EigenschaftsTabelleFuellen("Pflichtfeld" & Data.GetExtensionFromDocumentTypeConstants(myFFDocument.SEDocument.Type), Data.Connection)
                            If MHSFields.Rows.Count = 0 Then
                                MHSFields = Data.DLM.EigenschaftsTabelleFuellen("Pflichtfeld", Data.Connection)
                            End If

                            ' Each pass opens a fresh MetadatenForm titled with the missing field
                            ' label that MustFieldsMissing returned. The loop ends once nothing is
                            ' missing or the dialog returns anything but OK, and the save goes on
                            ' in both cases.
                            While MustFieldsMissing(myFFDocument, MHSFields, ErrorString) And Result = DialogResult.OK
                                'For Data Filling from close Event!
                                MHSF = New MetadatenForm(CType(theDocument, SolidEdgeFramework.SolidEdgeDocument))
                                MHSF.Text = "Pflichtfeldeingabe " & "(" & myFFDocument.SEDocument.Name & ")" & ": " & ErrorString
                                Result = MHSF.ShowDialog()
                                MHSF.Dispose()
                            End While
                        Catch ex As Exception

                            MsgBox(ex.Message & " Fehler Pflichtfelder.")
                        End Try
                    End If
                End If


                ' Set after the checks even when fields are still missing; BeforeDocumentClose
                ' reads this mark to decide on the database write.
                DirtyFlagCache.Item(myFFDocument.Filename) = True
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Speichern des Dokuments" & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, "Speichern des Dokuments")
        End Try

        If DoManualGC Then
            'Garbage-Collection zwingen
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub

    ''' <summary>
    ''' Clears every open-file registration at once; On Error Resume Next keeps any failure from
    ''' reaching the host while it quits.
    ''' </summary>
    Private Sub applicationEvents_BeforeQuit() Handles applicationEvents.BeforeQuit
        'Closing For testMode
        On Error Resume Next
        Data.SetNoFilesAreOpen()

        If DoManualGC Then
            ' Garbage-Collection zwingen
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End If
    End Sub
#End Region

#Region "Worker functions"


    ''' <summary>
    ''' Compares by reference against each entry of the 1-based Documents collection; True only when
    ''' this very object is listed, False for an empty collection.
    ''' </summary>
    Private Function IsMainDocument(ByVal Document As SolidEdgeFramework.SolidEdgeDocument) As Boolean
        'checks if a document is the main document
        Dim num As Integer
        Dim j As Integer
        num = Data.seApp.Documents.Count
        For j = 1 To num
            If Data.seApp.Documents.Item(j) Is Document Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True at the first active row whose value is empty, with Feldname holding that row's
    ''' label; False when every row is filled. Example: an active row "Projekt" with Doc.Projekt
    ''' empty sets Feldname to the configured project label and returns True.
    ''' </summary>
    Private Function MustFieldsMissing(ByVal Doc As FFDocument, ByVal Table As DataTable, ByRef Feldname As String) As Boolean
        'get must fields from db
        'check those allowed
        'fills them if inside allowed
        Dim Mustfield As DataRow
        Dim Wert As String
        Dim MustfieldID As String
        Dim MustfieldBezeichnung As String
        Dim LaibrisID As String

        ' Read-only documents, and files whose path does not start case-insensitively with the
        ' configured products location, are never checked and count as complete.
        If Doc.SEDocument.ReadOnly Then Return False
        'check if the document is in allowed path 
        If Not Doc.Filename.ToLower.StartsWith(Data.Config.AsString(ConfigItem.Data_ProductsLocation).ToLower) Then Return False

        For Each Mustfield In Table.Rows
            ' Each row starts with a non-empty placeholder, so rows whose Ja_Nein is off, or whose
            ' Bezeichnung matches no case below, never count as missing.
            Wert = "egal"
            If Mustfield("Ja_Nein") Then
                ' A row whose ID_Nr cannot be read as a string gets an empty id and is then
                ' matched by its Bezeichnung like a built-in field.
                Try
                    LaibrisID = CStr(Mustfield("ID_Nr"))
                Catch ex As Exception
                    LaibrisID = ""
                End Try
                MustfieldBezeichnung = CStr(Mustfield("Bezeichnung"))
                Feldname = MustfieldBezeichnung 'für Eintrag der Matrikel

                ' The id "Custom" reads the user-defined property named by Bezeichnung and labels
                ' a gap with the suffix shown.
                If LaibrisID = "Custom" Then 'benutzerdefiniert
                    Wert = Doc.GetCustomProperty(MustfieldBezeichnung)

                    Feldname = MustfieldBezeichnung & " (Benutzerdefiniert)"
                Else
                    ' Fields without a configured label keep the raw Bezeichnung set above as
                    ' Feldname.
                    Select Case MustfieldBezeichnung
                        Case "DokuBez"
                            Wert = Doc.DokuBez
                            Feldname = Data.Config.AsString(ConfigItem.Data_Description_Header1)
                        Case "RevBez"
                            Wert = Doc.RevBez
                        Case "Artikelnummer"
                            Wert = Doc.ArtikelNr
                            Feldname = Data.Config.AsString(ConfigItem.Data_ItemNumber)
                        Case "Erstellt"
                            Wert = Doc.ErstelltDatum
                        Case "Autor"
                            Wert = Doc.Autor
                        Case "Gespeichert"
                            Wert = Doc.Gespeichert
                        Case "Bearbeiter"
                            Wert = Doc.Bearbeiter
                        Case "Projekt"
                            Wert = Doc.Projekt
                            Feldname = Data.Config.AsString(ConfigItem.Data_Project)
                        Case "Material"
                            Wert = Doc.Material
                            Feldname = Data.Config.AsString(ConfigItem.Data_Material)
                        Case "Titel"
                            Wert = Doc.Titel
                            Feldname = Data.Config.AsString(ConfigItem.Data_Title)
                        Case "Thema"
                            Wert = Doc.Thema
                            Feldname = Data.Config.AsString(ConfigItem.Data_Subject)
                        Case "Manager"
                            Wert = Doc.Manager
                            Feldname = Data.Config.AsString(ConfigItem.Data_Manager)
                        Case "Firma"
                            Wert = Doc.Firma
                            Feldname = Data.Config.AsString(ConfigItem.Data_Company)
                        Case "Kategorie"
                            Wert = Doc.Kategorie
                            Feldname = Data.Config.AsString(ConfigItem.Data_Category)
                        Case "Stichwörter"
                            Wert = Doc.Stichwörter
                        Case "Kommentar"
                            Wert = Doc.Kommentar
                            Feldname = Data.Config.AsString(ConfigItem.Data_Comments)
                        Case "Benennung1"
                            Wert = Doc.Benennung1
                            Feldname = Data.Config.AsString(ConfigItem.Data_Designation)
                        Case "Benennung2"
                            Wert = Doc.Benennung2
                            Feldname = Data.Config.AsString(ConfigItem.Data_Designation2)
                        Case "Benennung3"
                            Wert = Doc.Benennung3
                            Feldname = Data.Config.AsString(ConfigItem.Data_Designation3)
                        Case "Kategorie A"
                            Wert = Doc.KategorieA
                        Case "Kategorie B"
                            Wert = Doc.KategorieB
                        Case "Kategorie C"
                            Wert = Doc.KategorieC
                        Case "Kategorie D"
                            Wert = Doc.KategorieD
                        Case "Kategorie E"
                            Wert = Doc.KategorieE
                        Case "Revision_Text"
                            Wert = Doc.RevText
                    End Select
                End If
            End If

            If Wert = "" Then Return True
        Next
        Return False
    End Function
#End Region

#Region "ErrorHandling"
    ''' <summary>
    ''' Answers the host's create-in-place request: the ByRef arguments return the chosen file name
    ''' and template, and a cancel or any error is reported to the host as E_NOTIMPL through an
    ''' exception. With no data available no dialog appears, Filename stays Nothing and the method
    ''' returns normally.
    ''' </summary>
    Private Sub OnCreateInPlacePartUI(ByRef Filename As String, ByRef AppendToTitle As String, ByRef Template As String) Handles FileUIEvents.OnCreateInPlacePartUI
        Try
            AppendToTitle = ""
            Filename = Nothing
            Dim obj As Object = Nothing
            Dim Document As CreateInPlacePartForm
            ' Reads a global host parameter into obj; when present, its text becomes the template
            ' folder, otherwise the host's TemplatePath is used below.
            Data.seApp.GetGlobalParameter(CType(51, SolidEdgeFramework.ApplicationGlobalConstants), obj)
            Dim folder As String = ""
            If Not obj Is Nothing Then
                folder = obj.ToString()
            End If

            ' In a sync assembly the configured part template is used, defaulting to "din
            ' part.par"; elsewhere the configured in-place template, defaulting to "normal.par"
            ' below major version 21 and to "din part.par" from 21 on.
            If Data.seApp.ActiveDocumentType = SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument Then
                Template = Data.Config.AsString(ConfigItem.Data_DefaultTemplate_Part)
                If Template = "" Then
                    If folder = "" Then
                        Template = Data.seApp.Documents.TemplatePath + "\" + "din part.par"
                    Else
                        Template = folder + "\" + "din part.par"
                    End If
                End If
            Else
                Template = Data.Config.AsString(ConfigItem.Data_DefaultTemplate_InPlace)
                If Template = "" Then
                    If Data.SEVersion < 21 Then
                        If folder = "" Then
                            Template = Data.seApp.Documents.TemplatePath + "\" + "normal.par"
                        Else
                            Template = folder + "\" + "normal.par"
                        End If
                    Else
                        If folder = "" Then
                            Template = Data.seApp.Documents.TemplatePath + "\" + "din part.par"
                        Else
                            Template = folder + "\" + "din part.par"
                        End If
                    End If
                End If
            End If
            ' A template path that does not exist is replaced by the "*.*" pattern in the same
            ' folder choice, custom folder first, TemplatePath otherwise.
            If Not IO.File.Exists(Template) Then
                If folder = "" Then
                    Template = Data.seApp.Documents.TemplatePath + "\" + "*.*"
                Else
                    Template = folder + "\" + "*.*"
                End If
            End If

            If Data.IsDataAvailable(True) Then
                Document = New CreateInPlacePartForm
                Document.Connection = Data.Connection

                Document.Original = New FFDocument(CType(Data.seApp.ActiveDocument, SolidEdgeFramework.SolidEdgeDocument))
                ' Collapses doubled backslashes while keeping a leading UNC prefix:
                ' "\\host\dir\\a.par" becomes "\host\dir\a.par" after Replace and gets one
                ' backslash back in front, giving "\\host\dir\a.par".
                Document.Template = If(Template.StartsWith("\\"), "\", "") & Template.Replace("\\", "\")
                ' Only OK hands values back to the host; any other result throws E_NOTIMPL, which
                ' the outer Catch turns into the same HRESULT again.
                If Document.ShowDialog() = DialogResult.OK Then
                    Try
                        Filename = Document.Filename
                        ' Remembered so that AfterDocumentOpen recognises the new part when the
                        ' host opens it and saves it to the database.
                        OnCreateInPlacePartFilename = Filename

                        Template = Document.Template
                    Catch ex As Exception
                        'Abbruch
                        Marshal.ThrowExceptionForHR(HRESULT.E_NOTIMPL)
                    End Try
                Else
                    'Abbruch
                    Marshal.ThrowExceptionForHR(HRESULT.E_NOTIMPL)
                End If
            End If
        Catch ex As Exception
            'Abbruch
            Marshal.ThrowExceptionForHR(HRESULT.E_NOTIMPL)
        End Try
    End Sub
#End Region
#Region "Implementation of Add-in Registration for the COM Server"

    ''' <summary>
    ''' Called during COM registration with the class type. It writes the AutoConnect flag, a
    ''' display name, the implemented category and eight environment categories under CLSID\{guid}
    ''' in HKEY_CLASSES_ROOT; this needs write access to that hive, and any error is only shown in a
    ''' message box.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        Try
            Dim extensionKey As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\{" + t.GUID.ToString() + "}")
            Dim struk As String = extensionKey.ToString()

            If extensionKey IsNot Nothing Then
                extensionKey.SetValue("AutoConnect", 1)
                extensionKey.SetValue("409", "FastFinder")

                extensionKey.CreateSubKey("Implemented Categories\{26B1D2D1-2B03-11d2-B589-080036E8B802}")

                extensionKey.CreateSubKey("Environment Categories\" & CATID_SEAsse)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_SEDraf)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_SEPart)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_SEShee)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_SEWeld)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_DMAsse)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_DMPart)
                extensionKey.CreateSubKey("Environment Categories\" & CATID_DMShee)

                'Text which will be displayed with this add-in  in Options->General->Files. 
                extensionKey.CreateSubKey("Summary\").SetValue("409", "Verwaltung von Solid Edge Dokumenten")

                extensionKey.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Eintrag der Registrierung")
        End Try
    End Sub

    ' Entfernen des Add-In-Eintrags aus der Windows-Registrierungsdatenbank.
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        Try
            ' Deletes the whole class key, including the category and summary subkeys written by
            ' RegisterFunction; a missing key raises and ends in the message box.
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\{" + t.GUID.ToString() + "}")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Löschen der Registrierung")
        End Try
    End Sub

#Region "Namensfinden"

    ''' <summary>
    ''' Shared switch for the forced collections in the close, save and quit handlers;
    ''' AfterActiveDocumentChange collects without checking it.
    ''' </summary>
    Private Shared DoManualGC As Boolean = True
    ''' <summary>
    ''' Standard COM result codes; OnCreateInPlacePartUI passes E_NOTIMPL to
    ''' Marshal.ThrowExceptionForHR to report a cancelled or failed in-place creation to the host.
    ''' </summary>
    Public Enum HRESULT As Integer
        S_OK = &H0
        S_FALSE = &H1
        E_NOTIMPL = &H80004001
        E_INVALIDARG = &H80070057
        E_NOINTERFACE = &H80004002
        E_FAIL = &H80004005
        E_UNEXPECTED = &H8000FFFF
    End Enum

#End Region


    ' Hinweis: Siehe In-Process-Server-Registry für weitere Informationen. 

#End Region
End Class
