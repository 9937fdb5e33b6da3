' Wraps one Solid Edge document and exposes its file properties (summary, document summary,
' project, mechanical modeling and the "Custom" set) as typed members, so callers never touch the
' property sets directly. Every read goes through GetProperty, which falls back to a
' caller-supplied default when a set, name or ID is missing or fails. Writes go through
' SetPropertyByName/SetPropertyByID, and removal through UnSet. Revision fields are stored under
' fixed DLM_ keys and, when the configuration enables automatic revision increase, also under keys
' composed from a configured prefix, the current RevBez and a configured suffix. For drawings,
' material, weight, weight unit and weight precision come from the first linked model found by
' FirstModel. UpdateForCopy and UpdateForNewRevision reset the workflow fields before a document
' is reused.
Option Strict Off
Option Explicit On
Imports FastFinderCommons
Imports FastFinderCommons.Configuration

Partial Friend Class FFDocument

    ''' <summary>
    ''' The wrapped document; all property reads and writes, the Type and Status checks and the
    ''' UnitsOfMeasure lookups go through it.
    ''' </summary>
    Private TheDoc As SolidEdgeFramework.SolidEdgeDocument
    ''' <summary>
    ''' When non-empty, Filename returns this text unchanged instead of deriving the name from the
    ''' document's FullName; the constructor starts it as "".
    ''' </summary>
    Friend nextFileName As String

    ''' <summary>
    ''' Detached name/value/type record of one custom property; BenDef hands these out and takes
    ''' them back, and an instance keeps no link to the document it came from.
    ''' </summary>
    Public Class CustomProperty
        ''' <summary>
        ''' The four type codes are the keys of KnownTypes and the cases ValueAsString converts for;
        ''' any other code is kept as given but shown as unknown by TypeAsString.
        ''' </summary>
        Public Const tNumber As Integer = 3
        Public Const tBoolean As Integer = 11
        Public Const tString As Integer = 30
        Public Const tDate As Integer = 64
        Private _name As String
        Private _value As Object
        Private _type As Integer
        ''' <summary>
        ''' Shared by all instances and filled on the first KnownTypes call, so the label table is
        ''' built only once.
        ''' </summary>
        Private Shared _knowntypes As Hashtable = Nothing
        Public Sub New(ByVal name As String, ByVal value As Object, ByVal type As Integer)
            _name = name
            _value = value
            _type = type
        End Sub
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property
        Public Property Type() As Integer
            Get
                Return _type
            End Get
            Set(ByVal Value As Integer)
                _type = Value
            End Set
        End Property
        Public Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal Value As Object)
                _value = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns Value.ToString; the setter parses the text according to Type and
        ''' stores the converted object in Value.
        ''' </summary>
        Public Property ValueAsString() As String
            Get
                Return Value.ToString
            End Get
            Set(ByVal Value As String)
                ' CDbl, CBool and CDate follow the current culture and raise an exception for text
                ' they cannot convert, leaving Value unchanged; for example Type tNumber with
                ' "abc" throws, while tBoolean with "True" stores Boolean True; codes outside the
                ' four store the text as is.
                Select Case Type
                    Case tNumber
                        Me.Value = CDbl(Value)
                    Case tBoolean
                        Me.Value = CBool(Value)
                    Case tDate
                        Me.Value = CDate(Value)
                    Case tString
                        Me.Value = Value
                    Case Else
                        Me.Value = Value
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Looks the Type code up in KnownTypes, e.g. 11 gives "Ja oder Nein", while an unlisted
        ''' code such as 7 gives "Unbekannt (7)".
        ''' </summary>
        Public ReadOnly Property TypeAsString() As String
            Get
                Dim types As Hashtable = KnownTypes()
                If types.ContainsKey(Type) Then
                    Return CStr(types(Type))
                Else
                    Return String.Format("Unbekannt ({0})", Type)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Lazily builds the shared code-to-label table on first use and returns the same Hashtable
        ''' on every later call.
        ''' </summary>
        Public Shared Function KnownTypes() As Hashtable
            If _knowntypes Is Nothing Then
                Dim types As New Hashtable
                types.Add(tString, "Text")
                types.Add(tNumber, "Zahl")
                types.Add(tBoolean, "Ja oder Nein")
                types.Add(tDate, "Datum")
                _knowntypes = types
            End If
            Return _knowntypes
        End Function
    End Class

    ''' <summary>
    ''' Only stores the document; nothing is read from it until a member is used.
    ''' </summary>
    Friend Sub New(ByVal TheDoc As SolidEdgeFramework.SolidEdgeDocument)
        Me.TheDoc = TheDoc
        nextFileName = ""
    End Sub

    ''' <summary>
    ''' Gives callers the wrapped Solid Edge document itself, e.g. for Type and Status checks done
    ''' inside this class.
    ''' </summary>
    Friend ReadOnly Property SEDocument() As SolidEdgeFramework.SolidEdgeDocument
        Get
            Return TheDoc
        End Get
    End Property

#Region "Updates"
    ''' <summary>
    ''' Prepares the document to be saved as a new document or re-released: with Kopie the identity
    ''' fields are blanked and the revision label reset to "0"; in both cases the status is reset,
    ''' DLM_Status removed, editor and author set to the current Windows user and the revision and
    ''' workflow fields cleared.
    ''' </summary>
    Friend Sub UpdateForCopy(Optional ByVal Kopie As Boolean = False)
        With Me
            If Kopie Then
                .DokuBez = ""
                ' Assigning "0" runs the RevBez setter, which, when the label actually changes,
                ' stamps RevisionAm and RevisionVon with the current time and user; the clearing
                ' further down removes that stamp again, so that order has to stay.
                .RevBez = "0"
                .ArtikelNr = ""
            Else
            End If
            ' A failed status change is ignored so that the remaining fields are still reset.
            Try
                .TheDoc.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable
            Catch Ex As Exception
            End Try
            ' With DLM_Status gone, DLMStatus reads -1, so StatusByDLM becomes False and Status
            ' reports the Solid Edge document status instead.
            .UnSet("Custom", "DLM_Status")
            .Bearbeiter = Environment.UserName
            .Autor = Environment.UserName
            ' With Kopie, RevBez is "0" here, so these setters skip their revision-specific keys
            ' and only clear the DLM_ fields. Otherwise the DLM_ fields are cleared directly.
            If Kopie Then
                .RevisionAm = ""
                .RevisionVon = ""
                .RevText = ""
            Else
                .UnSet("Custom", "DLM_Revision_am")
                .SetPropertyByName("Custom", "DLM_Revision_von", "")
                .SetPropertyByName("Custom", "DLM_Revision_Text", "")
            End If
            ' InArbeitAm and InArbeitVon keep their keys with empty text, whereas FreigegebenAm
            ' and FreigegebenVon delete their keys, because their setters treat "" as removal.
            .InArbeitAm = ""
            .InArbeitVon = ""
            .FreigegebenAm = ""
            .FreigegebenVon = ""
        End With
    End Sub
    ''' <summary>
    ''' Same reset as UpdateForCopy without Kopie, but it leaves the revision label, the revision
    ''' date, author and text, DokuBez and ArtikelNr untouched.
    ''' </summary>
    Friend Sub UpdateForNewRevision()
        With Me
            Try
                .TheDoc.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable
            Catch Ex As Exception
            End Try
            .UnSet("Custom", "DLM_Status")
            .Bearbeiter = Environment.UserName
            .Autor = Environment.UserName
            .InArbeitAm = ""
            .InArbeitVon = ""
            .FreigegebenAm = ""
            .FreigegebenVon = ""
        End With
    End Sub
#End Region

#Region "Drawing"
    ''' <summary>
    ''' Returns Nothing for any non-drawing, for a drawing without model links, and when the first
    ''' link's model document cannot be obtained; Material, Gewicht, Gewichtseinheit and
    ''' Gewichtsgenauigkeit rely on this Nothing to fall back to empty or zero values.
    ''' </summary>
    Friend ReadOnly Property FirstModel() As SolidEdgeFramework.SolidEdgeDocument
        Get
            'ermittelt ausgehend von einer Zeichnung aus dem ersten
            'referenzierten Modell-Link
            'das zugehörige Modell
            Dim tmpModelDoc As SolidEdgeFramework.SolidEdgeDocument
            Select Case SEDocument.Type
                Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
                    Dim tmpDraftDoc As SolidEdgeDraft.DraftDocument
                    tmpDraftDoc = SEDocument
                    If tmpDraftDoc.ModelLinks.Count > 0 Then
                        Try
                            ' ModelLinks is 1-based, so Item(1) is the first link; an exception
                            ' while resolving its document yields Nothing rather than propagating.
                            tmpModelDoc = tmpDraftDoc.ModelLinks.Item(1).ModelDocument
                        Catch Ex As Exception
                            tmpModelDoc = Nothing
                        End Try
                    Else
                        tmpModelDoc = Nothing
                    End If
                Case Else
                    tmpModelDoc = Nothing
            End Select
            Return tmpModelDoc
        End Get
    End Property


#End Region

#Region "Properties"

    ''' <summary>
    ''' A missing custom property reads as "" through the default passed to GetProperty.
    ''' </summary>
    Friend Function GetCustomProperty(ByVal Name As String) As String
        Return CStr(GetProperty("Custom", Name, "", True))
    End Function
    Friend Sub SetCustomProperty(ByVal Name As String, ByVal Value As Object)
        SetPropertyByName("Custom", Name, Value)
    End Sub

    ''' <summary>
    ''' Returns the raw Solid Edge Property objects of the Custom set, minus every name this class
    ''' manages through its own members, as an Object array.
    ''' </summary>
    Friend Function AllOtherCustom() As Object()
        ' alle unbekannten selbstdefinierten ("custom") Eigenschaften
        ' respektive Eigenschaften, die keiner Eigenschaft von FastFinder
        ' entsprechen

        Dim result As New ArrayList
        Dim props As SolidEdgeFramework.Properties

        ' The Custom set is indexed from 1 to Count, so the loop visits each property once in
        ' collection order.
        props = CType(TheDoc.Properties, SolidEdgeFramework.PropertySets).Item("Custom")
        For idx As Integer = 1 To props.Count
            Dim prop As SolidEdgeFramework.Property
            prop = props.Item(idx)
            ' A property whose Name or Type cannot be read throws, is logged and skipped, and the
            ' loop continues with the next index.
            Try
                Dim show As Boolean = True
                ' The three Benennung names are read from the configuration while each property is
                ' examined, so changing the configured names changes which properties are hidden
                ' here.
                Select Case prop.Name
                    ' hier alle eigenen Eigenschaften
                    Case "DLM_ArtikelNr", "DLM_Status", _
                        "DLM_Revision_Text", _
                        "DLM_Revision_von", _
                        "DLM_Revision_am", _
                        "DLM_In_Arbeit_von", _
                        "DLM_In_Arbeit_am", _
                        "DLM_Freigegeben_von", _
                        "DLM_Freigegeben_am", _
                        Data.Config.AsString(ConfigItem.prop_Benennung1), _
                        Data.Config.AsString(ConfigItem.prop_Benennung2), _
                        Data.Config.AsString(ConfigItem.prop_Benennung3), _
                        "DLM_Gewicht", _
                        "DLM_Kategorisiert_von", _
                        "DLM_Kategorisiert_am", _
                        "Hauptmerkmal C", _
                        "Hauptmerkmal D", _
                        "Hauptmerkmal E", _
                        "Hauptmerkmal F", _
                        "Hauptmerkmal G", _
                        "Bearbeiter", _
                        "DLM_Massstab"
                        show = False

                    Case Else
                        ' ist es eine Eigenschaft der DLM-Hauptwerte
                        For Each hw As DLM.Hauptwert In [Enum].GetValues(GetType(DLM.Hauptwert))
                            If prop.Name = DLM.HauptwertPropertyName(hw) OrElse prop.Name = DLM.HauptwertDescrPropertyName(hw) Then
                                show = False

                            End If
                        Next
                End Select
                If show Then
                    ' Properties whose Type is 7 are left out as well, even when their name is not
                    ' a managed one.
                    If prop.Type = 7 Then
                    Else
                        result.Add(prop)
                    End If
                End If
            Catch ex As Exception
                ' Properties sind nicht garantiert
                Debug.WriteLine("AllOtherCustom: " & ex.Message)
            End Try
        Next

        ' The array holds the COM Property objects themselves, so callers such as
        ' AllOtherCustomEdit and BenDef cast each element back to SolidEdgeFramework.Property.
        Return DirectCast(result.ToArray(GetType(Object)), Object())
    End Function

    ''' <summary>
    ''' Narrows AllOtherCustom further to what BenDef lets the user edit: Erstellt_Name and
    ''' Erstellt_Datum, which ErstelltNameOriginal and ErstelltDatumOriginal manage, and every name
    ''' starting with ZusDokPrefix, which ZusDoku manages, are removed.
    ''' </summary>
    Friend Function AllOtherCustomEdit() As Object()
        ' alle unbekannten selbstdefinierten ("custom") Eigenschaften
        ' respektive Eigenschaften, die keiner Eigenschaft von FastFinder
        ' entsprechen

        Dim l As Object() = AllOtherCustom()
        Dim result As New ArrayList
        For idx As Integer = 0 To l.Length - 1
            Dim prop As SolidEdgeFramework.Property
            ' The cast holds because AllOtherCustom adds nothing but Property objects to its
            ' result.
            prop = DirectCast(l(idx), SolidEdgeFramework.Property)
            Try
                Dim show As Boolean = True
                Select Case prop.Name
                    Case "Erstellt_Name", "Erstellt_Datum"
                        show = False
                End Select
                If prop.Name.StartsWith(DLM.ZusDokPrefix) Then show = False
                If show Then
                    If prop.Type = 7 Then
                    Else
                        result.Add(prop)
                    End If
                End If
            Catch ex As Exception
                ' Properties sind nicht garantiert
                Debug.WriteLine("AllOtherCustom: " & ex.Message)
            End Try
        Next

        Return DirectCast(result.ToArray(GetType(Object)), Object())
    End Function

#Region "Filename"
    ''' <summary>
    ''' Maps a UNC path to its drive-letter form first and then cuts any "!" suffix through
    ''' DeleteMaster.
    ''' </summary>
    Friend Shared Function LocalName(ByVal Filename As String) As String
        Return DeleteMaster(Config_LocalName(Filename))
    End Function
    ''' <summary>
    ''' Example: a mapped drive X with share name "\\host\laufwerk" turns "\\host\laufwerk\a\b.par"
    ''' into "X:\a\b.par"; a path that does not start with "\\" is returned untouched.
    ''' </summary>
    Friend Shared Function Config_LocalName(ByVal Filename As String) As String
        ' wenn LocalName aktiv ist, so sollte die NetwerkLaufwerksbezeichnung durch
        ' einen lokalen Laufwerksbuchstaben ersetzt werden
        If Filename.StartsWith("\\") Then
            ' Dateiname in der Form  \\host\laufwerk\more
            Dim fso As New Scripting.FileSystemObject

            ' Drives are enumerated through the Scripting runtime's FileSystemObject; drives
            ' without a share name fail the length check and are skipped, and the first matching
            ' drive in enumeration order wins.
            Dim drive As Scripting.Drive
            For Each drive In fso.Drives
                ' Both strings are lowercased before the prefix test, so the share match ignores
                ' case.
                If (Not drive.ShareName Is Nothing) AndAlso drive.ShareName.Length > 0 AndAlso Filename.ToLower.StartsWith(drive.ShareName.ToLower) Then
                    ' das Netzlaufwerk aus dem Dateinamen kratzen und das richtige Laufwerk davor klemmen
                    Dim share As String = drive.ShareName
                    If share.EndsWith("\\") Then
                        share = share.Substring(0, share.Length - 1)
                    End If
                    ' The remainder after the share keeps its leading backslash, so joining it to
                    ' "X:" gives a normal drive path.
                    Return drive.DriveLetter & ":" & Filename.Substring(share.Length)
                End If
            Next
        End If
        ' Reached when no mapped drive's share is a prefix of the name, so such UNC paths stay in
        ' UNC form.
        Return Filename
    End Function
    ''' <summary>
    ''' nextFileName is returned exactly as set, without UNC mapping or "!" removal; only the name
    ''' derived from FullName passes through DeleteMaster and LocalName.
    ''' </summary>
    Friend ReadOnly Property Filename() As String
        Get
            If nextFileName.Equals("") Then
                Return LocalName(DeleteMaster(TheDoc.FullName))
            Else
                Return nextFileName
            End If
        End Get
    End Property
#End Region

    Private _MayKat As Boolean
    Public Property MayKat() As Boolean
        Get
            Return _MayKat
        End Get
        Set(ByVal Value As Boolean)
            _MayKat = Value
        End Set
    End Property

#Region "Projektinformationen"

    ''' <summary>
    ''' DokuBez is the part number of the ProjectInformation set, read and written by ID.
    ''' </summary>
    Public Property DokuBez() As String
        Get
            Return GetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSePartNumber, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSePartNumber, Value)
        End Set
    End Property
    ''' <summary>
    ''' An older "Artikelnummer" custom property takes precedence while it exists; only without it
    ''' is DLM_ArtikelNr read.
    ''' </summary>
    Public Property ArtikelNr() As String
        Get
            If IsSet("Custom", "Artikelnummer") Then
                Return GetPropertyByName("Custom", "Artikelnummer", "")
            Else
                Return GetPropertyByName("Custom", "DLM_ArtikelNr", "")
            End If
        End Get
        Set(ByVal Value As String)
            ' Writing moves the value to DLM_ArtikelNr and deletes "Artikelnummer", so later reads
            ' use the new key and the old one does not shadow it.
            SetPropertyByName("Custom", "DLM_ArtikelNr", Value)
            If IsSet("Custom", "Artikelnummer") Then
                UnSet("Custom", "Artikelnummer")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The workflow status kept in DLM_Status; -1 means "no DLM status", and StatusByDLM and Status
    ''' depend on that meaning.
    ''' </summary>
    Public Property DLMStatus() As Integer
        Get
            Try
                ' Option Strict Off lets the stored text (the setter writes a string) convert
                ' implicitly to Integer; non-numeric text throws and ends up as -1 in the Catch.
                DLMStatus = GetPropertyByName("Custom", "DLM_Status", -1)
                ' Values outside -1..5 are treated as unset, e.g. a stored "7" reads as -1.
                If (DLMStatus < -1) Or (DLMStatus > 5) Then
                    DLMStatus = -1
                End If
            Catch ex As Exception
                DLMStatus = -1
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' Stored as text, e.g. 3 becomes "3".
            SetPropertyByName("Custom", "DLM_Status", CStr(Value))
        End Set
    End Property
    ''' <summary>
    ''' Reports DLMStatus when StatusByDLM holds, otherwise the numeric Solid Edge document status.
    ''' </summary>
    Public ReadOnly Property Status() As Integer
        Get
            If StatusByDLM Then
                Return DLMStatus
            Else
                Return CType(SEDocument.Status, Integer)
            End If
        End Get
    End Property
    Public ReadOnly Property StatusByDLM() As Boolean
        Get
            ' The DLM status counts only while the Solid Edge status is igStatusAvailable and a
            ' DLM status in 0..5 is present.
            Return TheDoc.Status = SolidEdgeFramework.DocumentStatus.igStatusAvailable AndAlso DLMStatus > -1
        End Get
    End Property

    ''' <summary>
    ''' The revision label, stored by ID in the ProjectInformation set; the per-revision keys of
    ''' RevText, RevisionVon and RevisionAm are built from its current value.
    ''' </summary>
    Public Property RevBez() As String
        Get
            Return GetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSeRevision, "")
        End Get
        Set(ByVal Value As String)
            ' The setter acts only on a real change, so assigning the same label again leaves
            ' revision date and author untouched.
            If Not GetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSeRevision, "") = Value Then
                SetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSeRevision, Value)
                ' The new label is already written here, so the RevisionAm and RevisionVon setters
                ' build their per-revision keys from the new RevBez.
                Me.RevisionAm = Now.ToString
                RevisionVon = Environment.UserName
                If Data.Config.AsBoolean(ConfigItem.prop_Revision_Erhoehung_automatisch) Then
                    Dim revbez4dlm As String
                    ' Example: offset "Rev", RevBez "B" and suffix "_Bez" give the key "RevB_Bez",
                    ' which then receives the label "B".
                    revbez4dlm = Data.Config.AsString(ConfigItem.prop_RevisionOffset) & RevBez & Data.Config.AsString(ConfigItem.prop_RevisionSuffix)
                    ' Skipped when the composed key equals the label itself (both configured parts
                    ' empty) or when the label is "", "0", " " or "_"; RevText, RevisionVon and
                    ' RevisionAm use the same guard.
                    If revbez4dlm <> RevBez And RevBez <> "" And RevBez <> "0" And RevBez <> " " And RevBez <> "_" Then
                        SetPropertyByName("Custom", revbez4dlm, Value)
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter also writes: when DLM_Revision_Text is empty, it reads the per-revision key of
    ''' the current RevBez and copies any text found into DLM_Revision_Text.
    ''' </summary>
    Public Property RevText() As String
        Get
            Dim tmpRevText As String
            tmpRevText = GetPropertyByName("Custom", "DLM_Revision_Text", "")
            ' Example: DLM_Revision_Text empty, offset "T", RevBez "C", suffix "" reads key "TC";
            ' if that holds text it is copied, and later reads no longer look at "TC".
            If tmpRevText = "" Then
                Dim revKey As String = Data.Config.AsString(ConfigItem.prop_RevText_OffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevText_SufBezKey)
                tmpRevText = GetPropertyByName("Custom", revKey, "")
                If tmpRevText <> "" Then
                    SetPropertyByName("Custom", "DLM_Revision_Text", tmpRevText)
                End If
            End If
            Return tmpRevText
        End Get
        Set(ByVal Value As String)
            ' DLM_Revision_Text always gets the full text, with no length limit.
            SetPropertyByName("Custom", "DLM_Revision_Text", Value)
            If Data.Config.AsBoolean(ConfigItem.prop_Revision_Erhoehung_automatisch) Then
                Dim revbez4dlm As String
                revbez4dlm = Data.Config.AsString(ConfigItem.prop_RevText_OffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevText_SufBezKey)
                If revbez4dlm <> RevBez And RevBez <> "" And RevBez <> "0" And RevBez <> " " And RevBez <> "_" Then
                    Dim MaxLen As Integer
                    MaxLen = Data.Config.AsInteger(ConfigItem.prop_RevText_Length)
                    ' MaxLen 0 means no limit; otherwise only the per-revision copy is cut, e.g.
                    ' MaxLen 5 turns "Bohrung neu" into "Bohru".
                    If (MaxLen = 0) Or (Value.Length <= MaxLen) Then
                        SetPropertyByName("Custom", revbez4dlm, Value)
                    Else
                        SetPropertyByName("Custom", revbez4dlm, Value.Substring(0, MaxLen))
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as RevText with its own configured key parts: the getter fills an empty
    ''' DLM_Revision_von from the per-revision key, and the setter writes both when automatic
    ''' revision increase is on.
    ''' </summary>
    Public Property RevisionVon() As String
        Get
            Dim tmpRevVon As String
            tmpRevVon = GetPropertyByName("Custom", "DLM_Revision_von", "")
            If tmpRevVon = "" Then
                Dim revKey As String = Data.Config.AsString(ConfigItem.prop_RevisionVonOffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevisionVonSufBezKey)
                tmpRevVon = GetPropertyByName("Custom", revKey, "")
                If tmpRevVon <> "" Then
                    SetPropertyByName("Custom", "DLM_Revision_von", tmpRevVon)
                End If
            End If
            Return tmpRevVon
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "DLM_Revision_von", Value)
            If Data.Config.AsBoolean(ConfigItem.prop_Revision_Erhoehung_automatisch) Then
                Dim revbez4dlm As String
                revbez4dlm = Data.Config.AsString(ConfigItem.prop_RevisionVonOffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevisionVonSufBezKey)
                If revbez4dlm <> RevBez And RevBez <> "" And RevBez <> "0" And RevBez <> " " And RevBez <> "_" Then
                    SetPropertyByName("Custom", revbez4dlm, Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter keeps DLM_Revision_am stored as a Date: a Date is returned directly, anything
    ''' else is deleted, converted and written back, so reading can change the document.
    ''' </summary>
    Public Property RevisionAm() As String
        Get
            Dim Result As Object = GetPropertyByName("Custom", "DLM_Revision_am", "")
            ' A stored Date is returned through ToString in the current culture; text, or the ""
            ' default for a missing key, takes the repair path below.
            If Not Result.GetType.Equals(GetType(Date)) Then
                Try
                    UnSet("Custom", "DLM_Revision_am")
                    ' für arme UserProperties, die bei Neuversion gelöscht werden
                    If Result = "" Then
                        Dim revKey As String = Data.Config.AsString(ConfigItem.prop_RevisionAmOffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevisionAmSufBezKey)
                        Dim tmpRevAm As String = GetPropertyByName("Custom", revKey, "")
                        If tmpRevAm <> "" Then
                            Try
                                Result = CDate(tmpRevAm)
                            Catch ex As Exception
                                Return ""
                            End Try
                        Else
                            Return ""
                        End If
                    Else
                        Try
                            Result = CDate(Result)
                        Catch ex As Exception
                            Return ""
                        End Try
                    End If
                    ' Written back as a Date, so the next read takes the direct path.
                    SetPropertyByName("Custom", "DLM_Revision_am", Result)
                Catch ex As Exception
                    Return ""
                End Try
            End If
            Return Result.ToString
        End Get
        Set(ByVal Value As String)
            ' The old value is deleted first; a Value that CDate cannot convert, including "",
            ' leaves the key deleted, which is how UpdateForCopy clears it.
            UnSet("Custom", "DLM_Revision_am")
            Try
                Dim tmpDate As Date
                tmpDate = CDate(Value)
                SetPropertyByName("Custom", "DLM_Revision_am", tmpDate)
            Catch ex As Exception
            End Try
            If Data.Config.AsBoolean(ConfigItem.prop_Revision_Erhoehung_automatisch) Then
                Dim revbez4dlm As String
                revbez4dlm = Data.Config.AsString(ConfigItem.prop_RevisionAmOffBezKey) & RevBez & Data.Config.AsString(ConfigItem.prop_RevisionAmSufBezKey)
                If revbez4dlm <> RevBez And RevBez <> "" And RevBez <> "0" And RevBez <> " " And RevBez <> "_" Then
                    ' um das Datum richtig eintragen zu können, sollte es eingetragen sein!
                    Try
                        Dim tmpDate As Date
                        tmpDate = CDate(Value)
                        ' The per-revision key gets dd.MM.yyyy text rather than a Date, and empty
                        ' text when Value cannot be converted.
                        SetPropertyByName("Custom", revbez4dlm, Format(tmpDate, "dd.MM.yyyy"))
                    Catch ex As Exception
                        SetPropertyByName("Custom", revbez4dlm, "")
                    End Try
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' InArbeitVon and InArbeitAm store plain text, so "" is written as an empty value rather than
    ''' deleting the key.
    ''' </summary>
    Public Property InArbeitVon() As String
        Get
            Return GetPropertyByName("Custom", "DLM_In_Arbeit_von", "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "DLM_In_Arbeit_von", Value)
        End Set
    End Property

    Public Property InArbeitAm() As String
        Get
            Return GetPropertyByName("Custom", "DLM_In_Arbeit_am", "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "DLM_In_Arbeit_am", Value)
        End Set
    End Property

    Public Property FreigegebenVon() As String
        Get
            Return GetPropertyByName("Custom", "DLM_Freigegeben_von", "")
        End Get
        Set(ByVal Value As String)
            ' Empty text deletes DLM_Freigegeben_von instead of storing "", so a released-by entry
            ' is either present or absent.
            If Value.Length = 0 Then
                UnSet("Custom", "DLM_Freigegeben_von")
            Else
                SetPropertyByName("Custom", "DLM_Freigegeben_von", Value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same Date normalisation as RevisionAm without a per-revision fallback: a missing key reads
    ''' as "", convertible text is rewritten as a Date, and unconvertible text leaves the key
    ''' deleted and returns "".
    ''' </summary>
    Public Property FreigegebenAm() As String
        Get
            Dim Result As Object = GetPropertyByName("Custom", "DLM_Freigegeben_am", "")
            If Not Result.GetType.Equals(GetType(Date)) Then
                Try
                    UnSet("Custom", "DLM_Freigegeben_am")
                    ' für arme UserProperties, die bei Neuversion gelöscht werden
                    If Result = "" Then
                        Return ""
                    Else
                        Try
                            Result = CDate(Result)
                        Catch ex As Exception
                            Return ""
                        End Try
                    End If
                    SetPropertyByName("Custom", "DLM_Freigegeben_am", Result)
                Catch ex As Exception
                    Return ""
                End Try
            End If
            Return Result.ToString
        End Get
        Set(ByVal Value As String)
            ' The key is deleted first, and only non-empty text that CDate accepts is stored
            ' again, as a Date.
            UnSet("Custom", "DLM_Freigegeben_am")
            If Value.Length > 0 Then
                Try
                    Dim tmpDate As Date
                    tmpDate = CDate(Value)
                    SetPropertyByName("Custom", "DLM_Freigegeben_am", tmpDate)
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Titel through Projekt map one-to-one to standard file properties by set name and ID; a
    ''' missing or unreadable value reads as "" through GetProperty's default.
    ''' </summary>
    Public Property Titel() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeTitle, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeTitle, Value)
        End Set
    End Property

    Public Property Thema() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeSubject, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeSubject, Value)
        End Set
    End Property

    Public Property Autor() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeAuthor, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeAuthor, Value)
        End Set
    End Property

    Public Property Stichwörter() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeKeywords, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeKeywords, Value)
        End Set
    End Property

    Public Property Kommentar() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeComments, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeComments, Value)
        End Set
    End Property

    Public Property Vorlage() As String
        Get
            Return GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeTemplate, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeTemplate, Value)
        End Set
    End Property

    Public Property Kategorie() As String
        Get
            Return GetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeDocCategory, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeDocCategory, Value)
        End Set
    End Property

    Public Property Manager() As String
        Get
            Return GetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeManager, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeManager, Value)
        End Set
    End Property

    Public Property Firma() As String
        Get
            Return GetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeCompany, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("DocumentSummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeCompany, Value)
        End Set
    End Property

    Public Property Projekt() As String
        Get
            Return GetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSeProjectCode, "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByID("ProjectInformation", SolidEdgeFileProperties.PropertyIDs.igSeProjectCode, Value)
        End Set
    End Property
#End Region

#Region "Mechanical Modeling"
    ''' <summary>
    ''' Drawings report the material of their first linked model; other documents read their own
    ''' MechanicalModeling material name when Data classifies the document type as one that carries
    ''' it.
    ''' </summary>
    Public Property Material() As String
        Get
            Select Case SEDocument.Type
                Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
                    Try
                        Dim doc As SolidEdgeFramework.SolidEdgeDocument = FirstModel
                        If Not doc Is Nothing Then
                            Select Case doc.Type
                                ' Assemblies have no single material: Material = "" assigns the
                                ' return value and falls through to the end, so the result is "".
                                Case SolidEdgeFramework.DocumentTypeConstants.igAssemblyDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument, SolidEdgeFramework.DocumentTypeConstants.igWeldmentAssemblyDocument
                                    Material = ""
                                Case SolidEdgeFramework.DocumentTypeConstants.igPartDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncPartDocument, SolidEdgeFramework.DocumentTypeConstants.igSheetMetalDocument, SolidEdgeFramework.DocumentTypeConstants.igSyncSheetMetalDocument, SolidEdgeFramework.DocumentTypeConstants.igWeldmentDocument
                                    ' Read straight from the linked model's property set rather
                                    ' than through GetProperty, so any failure lands in the Catch
                                    ' below and gives "".
                                    Return CStr(CType(doc.Properties, SolidEdgeFramework.PropertySets).Item("MechanicalModeling").PropertyByID(SolidEdgeFileProperties.PropertyIDs.igSeMatlName).Value)

                                Case Else
                                    Return ""
                            End Select
                        Else
                            Return ""
                        End If
                    Catch ex As Exception
                        Return ""
                    End Try
                Case Else
                    Try
                        If Data.IsMechanicalModelingTypeFromDocumentTypeConstants(SEDocument.Type) Then
                            Return GetPropertyByID("MechanicalModeling", SolidEdgeFileProperties.PropertyIDs.igSeMatlName, "")
                        Else
                            Return ""
                        End If
                    Catch ex As Exception
                        Return ""
                    End Try
            End Select
        End Get
        Set(ByVal Value As String)
            Try
                ' The material is applied by name through the application's material table, and
                ' then a command is started by its numeric ID; errors from either step are
                ' ignored, leaving the material as it was.
                Data.seApp.GetMaterialTable.ApplyMaterial(SEDocument, Value)
                Data.seApp.StartCommand(CType(32876, SolidEdgeFramework.SolidEdgeCommandConstants))
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Encodes the text with code page 855 and turns each resulting byte into one character with
    ''' Chr, so the result has exactly one character per encoded byte.
    ''' </summary>
    Private Function Unicode2Kyrillisch(ByVal strData As String) As String
        Dim bResult() As Byte
        Dim res As String
        res = ""
        Dim encSrc As New System.Text.UnicodeEncoding
        Dim encDst As System.Text.Encoding = System.Text.Encoding.GetEncoding(855)

        bResult = System.Text.Encoding.Convert(encSrc, encDst, System.Text.Encoding.Unicode.GetBytes(strData))
        For idx As Integer = 0 To bResult.Length - 1
            res &= Chr(bResult(idx))
        Next
        Return res
    End Function
    ''' <summary>
    ''' Reverses the byte packing of Unicode2Kyrillisch: each character's Asc code becomes one byte,
    ''' and the bytes are decoded with code page 855; CByte throws for codes outside 0..255, and
    ''' empty input gives "".
    ''' </summary>
    Private Function Kyrillisch2Unicode(ByVal strData As String) As String
        ' MO013 Unterstützung für Ungarisch, Russisch


        Dim bBytes() As Byte
        Dim res As String
        res = ""
        Dim encDst As System.Text.Encoding = System.Text.Encoding.GetEncoding(855)

        ReDim bBytes(strData.Length - 1)
        For idx As Integer = 0 To strData.Length - 1
            bBytes(idx) = CByte(Asc(strData(idx)))
        Next
        res = encDst.GetString(bBytes)
        Return res
    End Function

#End Region

    ''' <summary>
    ''' Benennung1 to Benennung3 use custom property names taken from the configuration, the same
    ''' names AllOtherCustom hides from the editable list.
    ''' </summary>
    Public Property Benennung1() As String
        Get
            Return GetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung1), "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung1), Value)
        End Set
    End Property

    Public Property Benennung2() As String
        Get
            Return GetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung2), "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung2), Value)
        End Set
    End Property

    Public Property Benennung3() As String
        Get
            Return GetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung3), "")
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", Data.Config.AsString(ConfigItem.prop_Benennung3), Value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw mass of one part, sheet metal, assembly or weldment document; model results
    ''' are used only when their status is 1, user-entered physical properties serve as a fallback,
    ''' and every other case gives 0.
    ''' </summary>
    Private Function getGewicht(ByVal SEDoc As SolidEdgeFramework.SolidEdgeDocument) As Double
        Dim accuracy As Double
        Dim area As Double
        ' These arrays only receive results through the ByRef out-parameters; their sizes are set
        ' here (3, 6 and 9 elements) and none of their contents is returned.
        Dim centerofmass(2) As Double
        Dim asmcenterofmass(2) As Double
        Dim centerofvolume(2) As Double
        Dim density As Double
        Dim asmmomentsofinertia(5) As Double
        Dim momentsofinertia(5) As Double
        Dim asmStatus As Boolean
        Dim mass As Double
        Dim principalaxes(8) As Double
        Dim asmprincipalmoments(2) As Double
        Dim asmprincipalaxisX(2) As Double
        Dim asmprincipalaxisY(2) As Double
        Dim asmprincipalaxisZ(2) As Double
        Dim principalmoments(2) As Double
        Dim radiiofgyration(2) As Double
        Dim relativeaccuracy As Double
        Dim modelStatus As Integer
        Dim IsUptodate As Boolean
        Dim volume As Double
        Dim docType As Integer

        Try
            docType = SEDoc.Type
            mass = 0
            Select Case docType
                Case SolidEdgeConstants.DocumentTypeConstants.igPartDocument, SolidEdgeConstants.DocumentTypeConstants.igSyncPartDocument
                    Dim partDoc As SolidEdgePart.PartDocument
                    Dim partModel As SolidEdgePart.Model
                    partDoc = SEDoc
                    Dim modidx As Integer
                    For modidx = 1 To partDoc.Models.Count
                        partModel = partDoc.Models.Item(modidx)
                        partModel.GetPhysicalProperties(modelStatus,
                                density, accuracy, volume, area, mass,
                                centerofmass, centerofvolume,
                                momentsofinertia, principalmoments,
                                principalaxes, radiiofgyration,
                                relativeaccuracy)

                        ' The first model reporting status 1 decides the result; models with any
                        ' other status are passed over.
                        If modelStatus = 1 Then
                            getGewicht = mass
                            Exit Function
                        End If
                    Next

                    ' direkte Eigenschaftsleserei vom Dokument
                    If mass = 0 Then
                        ' The document-level user values are tried only while mass is still 0; if
                        ' a model left a non-zero mass with another status, this fallback is not
                        ' reached and the result is 0.
                        Try
                            partDoc.GetUserPhysicalProperties(volume, area, mass,
                                    centerofmass, centerofvolume,
                                    momentsofinertia, principalmoments, principalaxes, radiiofgyration)
                            getGewicht = mass
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
                    getGewicht = 0
                Case SolidEdgeConstants.DocumentTypeConstants.igAssemblyDocument, SolidEdgeConstants.DocumentTypeConstants.igWeldmentAssemblyDocument, SolidEdgeConstants.DocumentTypeConstants.igSyncAssemblyDocument
                    Dim asmDoc As SolidEdgeAssembly.AssemblyDocument
                    asmDoc = SEDoc
                    ' Assembly mass is used only when the assembly reports its physical properties
                    ' as up to date both before and after the call; otherwise the result is 0.
                    If asmDoc.PhysicalProperties.IsUpToDate Then
                        asmDoc.PhysicalProperties.GetAssemblyPhysicalProperties(mass, volume, area, asmcenterofmass, centerofvolume, asmmomentsofinertia, asmprincipalmoments, asmprincipalaxisX, asmprincipalaxisY, asmprincipalaxisZ, radiiofgyration, asmStatus, IsUptodate)
                        If IsUptodate Then
                            getGewicht = mass
                            Exit Function
                        Else
                            getGewicht = 0
                        End If
                    Else
                        'Assembly muss aktualisiert werden!
                        getGewicht = 0
                    End If
                Case SolidEdgeConstants.DocumentTypeConstants.igSheetMetalDocument, SolidEdgeConstants.DocumentTypeConstants.igSyncSheetMetalDocument
                    Dim smDoc As SolidEdgePart.SheetMetalDocument
                    Dim smModel As SolidEdgePart.Model
                    smDoc = SEDoc
                    Dim smIdx As Integer
                    For smIdx = 1 To smDoc.Models.Count
                        smModel = smDoc.Models.Item(smIdx)
                        smModel.GetPhysicalProperties(modelStatus, density, accuracy, volume, area, mass, centerofmass, centerofvolume, momentsofinertia, principalmoments, principalaxes, radiiofgyration, relativeaccuracy)
                        If modelStatus = 1 Then
                            getGewicht = mass
                            Exit Function
                        End If
                    Next
                    If mass = 0 Then
                        ' direkte Eigenschaftsleserei vom Dokument
                        Try
                            smDoc.GetUserPhysicalProperties(volume, area, mass, centerofmass, centerofvolume, momentsofinertia, principalmoments, principalaxes, radiiofgyration)
                            getGewicht = mass
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
                    getGewicht = 0
                ' Document type code 5 gives 0 without reading anything.
                Case 5
                    getGewicht = 0
                Case SolidEdgeConstants.DocumentTypeConstants.igWeldmentDocument
                    Dim wmlDoc As SolidEdgePart.WeldmentDocument
                    Dim wmlModel As SolidEdgePart.WeldmentModel
                    wmlDoc = SEDoc
                    Dim wmlIdx As Integer
                    Dim volumewml As Double
                    Dim areawml As Double
                    Dim masswml As Double
                    Dim precisionwml As Double
                    Dim statuswml As Integer
                    ' Weldment models have their own GetPhysicalProperties signature, so their
                    ' results go into separate variables and only masswml is returned.
                    For wmlIdx = 1 To wmlDoc.WeldmentModels.Count
                        ' durchlaufen der WeldmentModels
                        wmlModel = wmlDoc.WeldmentModels.Item(wmlIdx)
                        Dim wmlcenterofmass(2) As Double
                        Dim wmlcenterofvolume(2) As Double
                        Dim wmlmomentsofinertia(5) As Double
                        Dim wmlprincipalmoments(2) As Double
                        Dim wmlprincipalaxes(8) As Double
                        Dim wmlradiiofgyration(2) As Double
                        wmlModel.GetPhysicalProperties(statuswml, volumewml, areawml, masswml, wmlcenterofmass, wmlcenterofvolume, wmlmomentsofinertia, wmlprincipalmoments, wmlprincipalaxes, wmlradiiofgyration, precisionwml)
                        If statuswml = 1 Then
                            getGewicht = masswml
                            Exit Function
                        End If
                    Next
                    If mass = 0 Then
                        ' direkte Eigenschaftsleserei vom Dokument
                        Try
                            wmlDoc.GetUserPhysicalProperties(volume, area, mass, centerofmass, centerofvolume, momentsofinertia, principalmoments, principalaxes, radiiofgyration)
                            getGewicht = mass
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
                    getGewicht = 0
                Case Else
                    getGewicht = 0
            End Select
        Catch ex As Exception
            ' Any COM failure gives 0, which Gewicht treats as "not computed" and answers with the
            ' stored DLM_Gewicht instead.
            getGewicht = 0
        End Try
    End Function

    ''' <summary>
    ''' Reflects only the last Gewicht read: False means that read fell back to the stored
    ''' DLM_Gewicht; it is True until Gewicht is first read.
    ''' </summary>
    Public ReadOnly Property GewichtIsUpToDate() As Boolean
        Get
            Return _GewichtIsUpToDate
        End Get
    End Property
    Private _GewichtIsUpToDate As Boolean = True
    ''' <summary>
    ''' The getter computes the mass from the model (from the first linked model for drawings),
    ''' converts it by the unit code of UnitsOfMeasure item 5, and uses the stored DLM_Gewicht only
    ''' when the result is 0.
    ''' </summary>
    Public Property Gewicht() As Decimal
        Get
            Dim temp As Double
            Dim teilusys As Integer
            Gewicht = 0
            Select Case SEDocument.Type
                Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
                    ' Zeichnung: das erste referenzierte Modell verwenden
                    Dim tmpModelDoc As SolidEdgeFramework.SolidEdgeDocument
                    tmpModelDoc = FirstModel
                    If Not tmpModelDoc Is Nothing Then
                        temp = getGewicht(tmpModelDoc)
                        ' Item 5 is the same units entry that getGewichtseinheit labels and
                        ' Gewichtsgenauigkeit reads its precision from.
                        teilusys = tmpModelDoc.UnitsOfMeasure.Item(5).Units
                    Else
                        temp = 0
                        ' Without a linked model the mass is 0 and the pass-through code 5 is
                        ' used, so the result falls through to the stored value.
                        teilusys = 5
                    End If
                Case Else
                    ' alle anderen Dokumenttypen verwenden
                    temp = getGewicht(SEDocument)
                    teilusys = SEDocument.UnitsOfMeasure.Item(5).Units
            End Select
            ' The raw mass is treated as kilograms, since code 5 (labelled "kg") passes it
            ' through; e.g. 2.5 with code 6 ("g") gives 2500, and with code 2 ("lbm") 2.5 /
            ' 0.45359237 ≈ 5.51.
            Select Case teilusys
                Case 6
                    Gewicht = CType(1000 * temp, Decimal)
                Case 5
                    Gewicht = CType(temp, Decimal)
                Case 7
                    Gewicht = CType(0.001 * temp, Decimal)
                Case 4
                    Gewicht = CType(temp * 0.001102311311, Decimal)
                Case 2
                    Gewicht = CType(temp / 0.45359237, Decimal)
                Case 1
                    Gewicht = CType(temp * 0.005710147155, Decimal)
                Case 0
                    Gewicht = CType(temp / 14.5939, Decimal)
                Case 3
                    Gewicht = CType(temp * 0.000984206528, Decimal)
                Case 8
                    Gewicht = CType(temp * 0.001, Decimal)
                Case Else
                    Gewicht = 0
            End Select
            _GewichtIsUpToDate = True
            ' A zero result, whether from no model, a stale assembly or an unknown unit code,
            ' switches to the stored value and marks the weight as not up to date.
            If Gewicht = 0 Then
                ' Gewicht ggf. aus Eigenschaften nehmen
                _GewichtIsUpToDate = False
                Try
                    Dim stored As Object = GetPropertyByName("Custom", "DLM_Gewicht", 0)
                    If TypeOf stored Is String Then
                        ' Text is parsed with the configured decimal culture, the same culture the
                        ' setter formats with; a non-text stored value converts implicitly under
                        ' Option Strict Off.
                        Gewicht = Decimal.Parse(CStr(stored), FastFinderCommons.Configuration.GetDecimalCulture)
                    Else
                        Gewicht = stored
                    End If
                Catch ex As Exception
                    Gewicht = 0
                End Try
            End If
        End Get
        Set(ByVal Value As Decimal)
            ' Formatieren auf die erlaubte Nachkommastellenanzahl
            Dim FormatStr As String
            Dim idx As Integer
            ' Builds a format with one "0" per decimal of the weight precision, e.g. precision 2
            ' gives "0.00", so 1234.567 is stored as "1234.57" with the culture's separator.
            FormatStr = "0."
            For idx = 1 To Gewichtsgenauigkeit
                FormatStr = FormatStr & "0"
            Next
            SetPropertyByName("Custom", "DLM_Gewicht", Value.ToString(FormatStr, FastFinderCommons.Configuration.GetDecimalCulture))
        End Set
    End Property
    ''' <summary>
    ''' Either the DLM_Gewicht key or an older "Gewicht" key counts, although the Gewicht getter
    ''' falls back only to DLM_Gewicht.
    ''' </summary>
    Public Function GewichtIsSet() As Boolean
        Return IsSet("Custom", "DLM_Gewicht") OrElse IsSet("Custom", "Gewicht")
    End Function
    ''' <summary>
    ''' Removes both the DLM_Gewicht key and the older "Gewicht" key.
    ''' </summary>
    Public Sub GewichtUnset()
        UnSet("Custom", "DLM_Gewicht")
        UnSet("Custom", "Gewicht")
    End Sub
    ''' <summary>
    ''' Labels the unit code of UnitsOfMeasure item 5 with the same code mapping Gewicht converts
    ''' by; an unknown code gives "".
    ''' </summary>
    Private Function getGewichtseinheit(ByVal SEDoc As SolidEdgeFramework.SolidEdgeDocument) As String

        Dim idx As Integer
        idx = 5

        Select Case SEDoc.UnitsOfMeasure.Item(idx).Units

            Case 6
                getGewichtseinheit = "g"
            Case 5
                getGewichtseinheit = "kg"
            Case 7
                getGewichtseinheit = "Mg"
            Case 4
                getGewichtseinheit = "NettoTonne"
            Case 2
                getGewichtseinheit = "lbm"
            Case 1
                getGewichtseinheit = "SlInch"
            Case 0
                getGewichtseinheit = "Slug"
            Case 3
                getGewichtseinheit = "Tonne(US)"
            Case 8
                getGewichtseinheit = "Tonne"
            Case Else
                getGewichtseinheit = ""
        End Select
    End Function
    ''' <summary>
    ''' A drawing without a linked model gives "", matching the zero weight Gewicht computes in that
    ''' case.
    ''' </summary>
    Public ReadOnly Property Gewichtseinheit() As String
        Get
            Select Case SEDocument.Type
                Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
                    ' Zeichnung: das erste referenzierte Modell verwenden
                    Dim tmpModelDoc As SolidEdgeFramework.SolidEdgeDocument
                    tmpModelDoc = FirstModel

                    If Not tmpModelDoc Is Nothing Then
                        Gewichtseinheit = getGewichtseinheit(tmpModelDoc)
                    Else
                        Gewichtseinheit = ""
                    End If
                Case Else
                    ' alle anderen Dokumenttypen verwenden
                    Gewichtseinheit = getGewichtseinheit(SEDocument)
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Decimal places of the weight unit entry, used by the Gewicht setter's format; a drawing
    ''' without a linked model gives 0.
    ''' </summary>
    Public ReadOnly Property Gewichtsgenauigkeit() As Integer
        Get
            Select Case SEDocument.Type
                Case SolidEdgeFramework.DocumentTypeConstants.igDraftDocument
                    Dim tmpModelDoc As SolidEdgeFramework.SolidEdgeDocument
                    tmpModelDoc = FirstModel
                    If Not tmpModelDoc Is Nothing Then
                        Gewichtsgenauigkeit = tmpModelDoc.UnitsOfMeasure.Item(5).Precision
                    Else
                        Gewichtsgenauigkeit = 0
                    End If
                Case Else
                    Gewichtsgenauigkeit = SEDocument.UnitsOfMeasure.Item(5).Precision
            End Select
        End Get
    End Property
#End Region

#Region "Hauptwerte"
    ''' <summary>
    ''' A document variable, when it exists, wins over the stored custom property, is scaled from m
    ''' to mm, and is written back to the property; FromVariables tells the caller which source was
    ''' used.
    ''' </summary>
    Public Function GetHauptwert(ByVal hw As DLM.Hauptwert, Optional ByRef FromVariables As Boolean = False) As String
        FromVariables = False
        Dim culture As IFormatProvider = FastFinderCommons.Configuration.GetDecimalCulture
        Dim tmpVal As Double = 0

        Try
            ' erst versuchen, die Werte aus den Variables zu bekommen, diese sind in m gespeichert
            Dim vars As SolidEdgeFramework.Variables
            Dim varname As String

            vars = SEDocument.Variables
            varname = DLM.HauptwertVariableName(hw)

            Try
                ' The variable value is in metres and is scaled to millimetres, e.g. 0.025 becomes
                ' 25, returned as "25.000" in the configured culture.
                tmpVal = CDbl(vars.Translate(varname).Value * 1000)
                ' Reading therefore updates the custom property as well, keeping it in step with
                ' the model variable.
                SetHauptwert(hw, tmpVal.ToString("0.000", culture))
                FromVariables = True
                Return tmpVal.ToString("0.000", culture)
            Catch ex As Exception
                tmpVal = 0
            End Try
        Catch ex As Exception
            tmpVal = 0
        End Try

        Dim tmp As String

        ' aus den Properties die Werte auslesen
        tmp = CStr(GetPropertyByName("Custom", DLM.HauptwertPropertyName(hw), Nothing))
        ' Nothing as the default lets a missing property be told apart from a stored value, and it
        ' returns "".
        Try
            If tmp Is Nothing Then
                Return ""
            Else
                ' The stored text is normalised to three decimals; text that cannot be parsed as a
                ' decimal gives "".
                tmpVal = Decimal.Parse(tmp, culture)
                Return tmpVal.ToString("0.000", culture)
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Empty text deletes the Hauptwert property; any other text is normalised to three decimals,
    ''' and unparsable text deletes the property too.
    ''' </summary>
    Public Sub SetHauptwert(ByVal hw As DLM.Hauptwert, ByVal Value As String)
        If Value = "" Then
            UnSet("Custom", DLM.HauptwertPropertyName(hw))
        Else
            Dim culture As IFormatProvider = FastFinderCommons.Configuration.GetDecimalCulture
            Try
                ' Example in a culture with a dot separator: "12.5" is stored as "12.500".
                Value = Decimal.Parse(Value, culture).ToString("0.000", culture)
                SetPropertyByName("Custom", DLM.HauptwertPropertyName(hw), Value)
            Catch ex As Exception
                UnSet("Custom", DLM.HauptwertPropertyName(hw))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The description (alias) of a Hauptwert is stored under its own property name, and empty text
    ''' removes it.
    ''' </summary>
    Public Function GetHauptwertAlias(ByVal hw As DLM.Hauptwert) As String
        Return CStr(GetPropertyByName("Custom", DLM.HauptwertDescrPropertyName(hw), ""))
    End Function

    Public Sub SetHauptwertAlias(ByVal hw As DLM.Hauptwert, ByVal Value As String)
        If Value = "" Then
            UnSet("Custom", DLM.HauptwertDescrPropertyName(hw))
        Else
            SetPropertyByName("Custom", DLM.HauptwertDescrPropertyName(hw), Value)
        End If
    End Sub
#End Region

#Region "defined Properties"

    ''' <summary>
    ''' A missing creation timestamp reads as the current time rather than as "".
    ''' </summary>
    Public Property ErstelltDatum() As String
        Get
            With Me
                Return CType(.GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeCreateDateTime, Now.ToString), String)
            End With
        End Get
        Set(ByVal Value As String)
            ' Erstellt_am wird von System geführt
            Try
                ' The creation timestamp may be refused by Solid Edge; a failure is only written
                ' to the debug output.
                SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeCreateDateTime, Value)
            Catch ex As Exception
                Debug.WriteLine("erstellt failed")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' KategorisiertVon and KategorisiertAm store plain text under DLM_ keys that AllOtherCustom
    ''' hides.
    ''' </summary>
    Public Property KategorisiertVon() As String
        Get
            Return (CStr(GetPropertyByName("Custom", "DLM_Kategorisiert_von", "")))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "DLM_Kategorisiert_von", Value)
        End Set
    End Property
    Public Property KategorisiertAm() As String
        Get
            Return (CStr(GetPropertyByName("Custom", "DLM_Kategorisiert_am", "")))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "DLM_Kategorisiert_am", Value)
        End Set
    End Property

    ''' <summary>
    ''' KategorieA to KategorieE map to "Hauptmerkmal C" to "Hauptmerkmal G" in that order;
    ''' AllOtherCustom hides these five names.
    ''' </summary>
    Public Property KategorieA() As String
        Get
            Return CStr(GetPropertyByName("Custom", "Hauptmerkmal C", ""))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal C", Value)
        End Set
    End Property
    Public Property KategorieB() As String
        Get
            Return CStr(GetPropertyByName("Custom", "Hauptmerkmal D", ""))

        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal D", Value)
        End Set
    End Property
    Public Property KategorieC() As String
        Get
            Return CStr(GetPropertyByName("Custom", "Hauptmerkmal E", ""))

        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal E", Value)
        End Set
    End Property
    Public Property KategorieD() As String
        Get
            Return CStr(GetPropertyByName("Custom", "Hauptmerkmal F", ""))

        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal F", Value)
        End Set
    End Property
    Public Property KategorieE() As String
        Get
            Return CStr(GetPropertyByName("Custom", "Hauptmerkmal G", ""))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal G", Value)
        End Set
    End Property

    ''' <summary>
    ''' Both a missing save timestamp and an empty one read as the current time.
    ''' </summary>
    Public Property Gespeichert() As String
        Get
            With Me
                Dim tmpVal As String = CType(.GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeSaveDateTime, Now.ToString), String)
                If tmpVal = "" Then
                    Return Now.ToString
                Else
                    Return tmpVal
                End If
            End With
        End Get
        Set(ByVal Value As String)
            ' Gespeichert_am wird von System geführt
            Try
                SetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeSaveDateTime, Value)
            Catch ex As Exception
                Debug.WriteLine("gespeichert setzen failed")
            End Try
        End Set
    End Property
#End Region

#Region "selbstdefinierte Properties"
    ''' <summary>
    ''' An empty or missing "Bearbeiter" falls back to the last-author summary property; the setter
    ''' writes only the custom key.
    ''' </summary>
    Public Property Bearbeiter() As String
        Get
            Dim otf As String = CStr(GetPropertyByName("Custom", "Bearbeiter", ""))
            If otf = "" Then
                otf = GetPropertyByID("SummaryInformation", SolidEdgeFileProperties.PropertyIDs.igSeLastAuthor, "")
            End If
            Return otf
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Bearbeiter", Value)
        End Set
    End Property

    ''' <summary>
    ''' Stored under "Erstellt_Name", which AllOtherCustomEdit keeps out of the editable list.
    ''' </summary>
    Public Property ErstelltNameOriginal() As String
        Get
            Return (CStr(GetPropertyByName("Custom", "Erstellt_Name", "")))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Erstellt_Name", Value)
        End Set
    End Property
    ''' <summary>
    ''' Like RevisionAm, the getter rewrites "Erstellt_Datum" as a Date when it is stored as
    ''' anything else, so reading can change the document.
    ''' </summary>
    Public Property ErstelltDatumOriginal() As String
        Get
            Dim Result As Object = GetPropertyByName("Custom", "Erstellt_Datum", "")
            If Not Result.GetType.Equals(GetType(Date)) Then
                Try
                    UnSet("Custom", "Erstellt_Datum")
                    ' für arme UserProperties, die bei Neuversion gelöscht werden
                    If Result = "" Then
                        ' A missing or empty value is replaced by the current time and stored, so
                        ' the first read creates the entry.
                        Result = Now
                    Else
                        Result = CDate(Result)
                    End If
                    SetPropertyByName("Custom", "Erstellt_Datum", Result)
                Catch ex As Exception
                End Try
            End If
            Return Result.ToString
        End Get
        Set(ByVal Value As String)
            ' The key is deleted first and rewritten only when CDate accepts Value, so
            ' unconvertible text leaves it absent.
            UnSet("Custom", "Erstellt_Datum")
            Try
                Dim tmpVal As Date
                tmpVal = CDate(Value)
                SetPropertyByName("Custom", "Erstellt_Datum", tmpVal)
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' HauptmerkmalA and HauptmerkmalB store plain text under the custom names "Hauptmerkmal A" and
    ''' "Hauptmerkmal B".
    ''' </summary>
    Public Property HauptmerkmalA() As String
        Get
            Return (CStr(GetPropertyByName("Custom", "Hauptmerkmal A", "")))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal A", Value)
        End Set
    End Property
    Public Property HauptmerkmalB() As String
        Get
            Return (CStr(GetPropertyByName("Custom", "Hauptmerkmal B", "")))
        End Get
        Set(ByVal Value As String)
            SetPropertyByName("Custom", "Hauptmerkmal B", Value)
        End Set
    End Property

    ''' <summary>
    ''' Up to 100 additional-document entries stored as ZusDokPrefix followed by a two-digit index;
    ''' the getter always returns 100 slots, with Nothing for missing ones.
    ''' </summary>
    Public Property ZusDoku() As String()
        Get
            Dim ValueCount As Integer = 99
            Dim Result(ValueCount) As String
            For idx As Integer = 0 To ValueCount
                ' Example: index 7 reads the name ZusDokPrefix & "07".
                Result(idx) = CStr(GetPropertyByName("Custom", DLM.ZusDokPrefix & Format(idx, "00"), Nothing))
            Next
            Return Result
        End Get
        Set(ByVal Value As String())
            ' Only indices present in Value are touched: Nothing deletes that slot, and slots
            ' beyond the array's end keep their stored values.
            For idx As Integer = 0 To Value.Length - 1
                Dim NameVar As String = DLM.ZusDokPrefix & Format(idx, "00")
                If Value(idx) Is Nothing Then
                    UnSet("Custom", NameVar)
                Else
                    SetPropertyByName("Custom", NameVar, Value(idx))
                End If
            Next
        End Set
    End Property


#End Region
#Region "status"
    ''' <summary>
    ''' Only document types for which Data.HasNichtSchneiden holds carry this flag; other types read
    ''' False and ignore writes.
    ''' </summary>
    Public Property NichtSchneiden() As Boolean
        Get
            If Data.HasNichtSchneiden(CType(SEDocument.Type, SolidEdgeConstants.DocumentTypeConstants)) Then

                ' Stored by ID 14 in the ExtendedSummaryInformation set, with False as the default
                ' when it is missing.
                Return CBool(GetPropertyByID("ExtendedSummaryInformation", 14, False))

            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Data.HasNichtSchneiden(CType(SEDocument.Type, SolidEdgeConstants.DocumentTypeConstants)) Then
                SetPropertyByID("ExtendedSummaryInformation", 14, Value)
            Else
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Collects the scale factors of the active sheet's drawing views into a "1:2; 2:1" style text,
    ''' stores it in DLM_Massstab and returns it; non-drawings give "" without writing.
    ''' </summary>
    Public ReadOnly Property Massstab() As String
        Get
            If SEDocument.Type <> SolidEdgeFramework.DocumentTypeConstants.igDraftDocument Then
                Return ""
            Else
                Dim tmpDrfDoc As SolidEdgeDraft.DraftDocument
                tmpDrfDoc = CType(SEDocument, SolidEdgeDraft.DraftDocument)

                ' Slots 0..50; views fill slots 0..viewCount-1, and the rest stay 0.
                Dim drzo(50) As Double
                Dim viewCount As Integer
                viewCount = tmpDrfDoc.ActiveSheet.DrawingViews.Count
                ' Reading the property can show a message box when the sheet has more than 50
                ' views, and then only the first 50 are used.
                If viewCount > 50 Then
                    MsgBox("Es werden maximal 50 Ansichten verarbeitet!", MsgBoxStyle.Exclamation, "50 Ansichten")
                    viewCount = 50
                End If
                Dim viewNr As Integer = 1
                Dim viewobj As SolidEdgeDraft.DrawingView
                For viewNr = 1 To viewCount
                    Try
                        viewobj = tmpDrfDoc.ActiveSheet.DrawingViews.Item(viewNr)
                    Catch Ex As Exception
                        Debug.WriteLine(Ex.Message)
                    End Try
                    viewobj = tmpDrfDoc.ActiveSheet.DrawingViews.Item(viewNr)
                    drzo(viewNr - 1) = viewobj.ScaleFactor
                Next

                Dim j As Integer
                If viewCount > 1 Then
                    For viewNr = 0 To viewCount - 1
                        For j = viewNr + 1 To viewCount
                            ' Scales that agree to two decimals count as duplicates, e.g. 0.333
                            ' and 0.334 both give 34, and the later one is set to 0 so it is not
                            ' listed.
                            If CInt((drzo(j) + 0.005) * 100) = CInt((drzo(viewNr) + 0.005) * 100) Then
                                drzo(j) = 0
                            End If
                        Next
                    Next
                End If

                Dim Result As String = ""
                For viewNr = 0 To viewCount - 1
                    If drzo(viewNr) <> 0 Then
                        ' Scales above 1 are written as "n:1" and all others as "1:n", e.g. 0.5
                        ' gives "1:2"; the factors 0.5, 0.5 and 2 give "1:2; 2:1".
                        If drzo(viewNr) > 1 Then
                            Result &= Format(drzo(viewNr), "0.##") & ":1; "
                        Else
                            Result &= "1:" & Format(1 / drzo(viewNr), "0.##") & "; "
                        End If
                    End If
                Next
                Dim len As Integer
                len = Result.Length
                ' Drops the trailing "; " after the last entry.
                If len > 2 Then Result = Result.Substring(0, len - 2)
                SetPropertyByName("Custom", "DLM_Massstab", Result)
                Return Result
            End If
        End Get
    End Property

    ''' <summary>
    ''' Exposes the editable custom properties from AllOtherCustomEdit as CustomProperty records and
    ''' replaces the whole set on assignment.
    ''' </summary>
    Public Property BenDef() As CustomProperty()
        Get
            ' alle selbst definierten ("custom") Eigenschaften

            Dim result As New ArrayList

            For Each Prop As SolidEdgeFramework.Property In AllOtherCustomEdit()
                Dim val As Object
                Dim type As Integer
                val = Prop.Value
                ' The property type is converted through its string form to the integer code
                ' CustomProperty keeps.
                type = CInt(Prop.Type.ToString())

                result.Add(New CustomProperty(Prop.Name, val, type))
            Next

            Return DirectCast(result.ToArray(GetType(CustomProperty)), CustomProperty())
        End Get
        Set(ByVal Value As CustomProperty())
            ' alle unbekannten selbstdefinierten ("custom") Eigenschaften
            ' respektive Eigenschaften, die keiner Eigenschaft von FastFinder
            ' entsprechen

            ' Liste der zu löschenden Standardbenennungen
            Dim Delete As New ArrayList
            ' Snapshots the currently editable names before writing, so any of them missing from
            ' Value can be deleted afterwards.
            For Each p As CustomProperty In BenDef
                Delete.Add(p.Name)
            Next

            For Each p As CustomProperty In Value
                If Delete.Contains(p.Name) Then
                    Delete.Remove(p.Name)
                End If
                ' Every entry of Value is written, including new names; with duplicate names the
                ' last one written wins.
                SetPropertyByName("Custom", p.Name, p.Value)
            Next

            ' alle noch in Delete vorhandenen Eigenschaften löschen
            For Each d As String In Delete
                ' Names present before but absent from Value are deleted, so an empty array
                ' removes every editable custom property.
                UnSet("Custom", d)
            Next
        End Set
    End Property


#Region "Basic Property Innard Work"
    ''' <summary>
    ''' Cuts everything from the last "!" onward, e.g. "C:\a.asm!Master" becomes "C:\a.asm"; a name
    ''' without "!" or with "!" only at position 0 is returned unchanged.
    ''' </summary>
    Friend Shared Function DeleteMaster(ByVal sfilename As String) As String
        ' bei Mastermode muss der Master immer gezogen werden
        Try
            Dim start As Integer = 0
            Try
                start = sfilename.LastIndexOf("!")
            Catch ex As Exception
                start = 0
                Return sfilename
            End Try
            If start > 0 Then
                ' also found
                Dim count As Integer
                count = sfilename.Length
                ' This reduces to count = start, the index of the last "!", so Substring keeps
                ' only the characters before it.
                count = count - (count - start)
                sfilename = sfilename.Substring(0, count)
                Return sfilename
            Else
                Return sfilename
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            Return sfilename
        End Try
    End Function
#End Region

#Region "PropertyAccess"
    ''' <summary>
    ''' Reads one value from a named property set, by name when ByName is True and by ID otherwise;
    ''' a missing name, a Nothing value or any exception yields DefaultValue.
    ''' </summary>
    Private Function GetProperty(ByVal SetName As String, ByVal IDName As Object, ByVal DefaultValue As Object, ByVal ByName As Boolean) As Object
        Try
            Dim prop As SolidEdgeFramework.Property
            Dim props As SolidEdgeFramework.Properties

            props = CType(TheDoc.Properties, SolidEdgeFramework.PropertySets).Item(SetName)
            ' Den Set nehmen und dann ID oder Name unterscheiden
            If ByName Then
                ' Existenz des Namens prüfen
                If HasPropertyByName(props, IDName) Then
                    ' The existence check comes first so that an unknown name returns DefaultValue
                    ' instead of relying on an exception from Item.
                    GetProperty = props.Item(IDName).Value
                Else
                    GetProperty = DefaultValue
                End If
            Else
                prop = props.PropertyByID(IDName)
                ' A property whose value is Nothing also reads as DefaultValue, so callers passing
                ' "" get "" for empty ID properties.
                If prop.Value Is Nothing Then
                    GetProperty = DefaultValue
                Else
                    GetProperty = props.PropertyByID(IDName).Value
                End If
            End If
        Catch ex As Exception
            GetProperty = DefaultValue
        End Try
    End Function

    Private Function GetPropertyByName(ByVal SetName As String, ByVal Name As String, ByVal DefaultValue As Object) As Object
        Return GetProperty(SetName, Name, DefaultValue, True)
    End Function

    Private Function GetPropertyByID(ByVal SetName As String, ByVal ID As Object, ByVal DefaultValue As Object) As Object
        Return GetProperty(SetName, ID, DefaultValue, False)
    End Function

    ''' <summary>
    ''' Linear scan over the set, comparing names with =, which is case-sensitive under the default
    ''' binary compare.
    ''' </summary>
    Private Function HasPropertyByName(ByVal properties As SolidEdgeFramework.Properties, ByVal Name As String) As Boolean
        For idx As Integer = 1 To properties.Count
            Dim prop As SolidEdgeFramework.Property
            prop = properties.Item(idx)
            If prop.Name = Name Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Thin wrappers that fix the ByName flag for SetProperty, mirroring GetPropertyByName and
    ''' GetPropertyByID.
    ''' </summary>
    Private Sub SetPropertyByName(ByVal SetName As String, ByVal Name As String, ByVal Value As Object)
        SetProperty(SetName, Name, Value, True)
    End Sub

    Private Sub SetPropertyByID(ByVal SetName As String, ByVal ID As Object, ByVal Value As Object)
        SetProperty(SetName, ID, Value, False)
    End Sub

    ''' <summary>
    ''' Relies on Item(Name) throwing for an unknown name: no exception means the property exists,
    ''' and any failure counts as not set.
    ''' </summary>
    Private Function IsSet(ByVal SetName As String, ByVal Name As String) As Boolean
        Try
            Dim prop As SolidEdgeFramework.Property
            Dim props As SolidEdgeFramework.Properties

            props = CType(TheDoc.Properties, SolidEdgeFramework.PropertySets).Item(SetName)
            prop = props.Item(Name)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes the property only when HasPropertyByName finds it, and ignores every error, so
    ''' removing an absent name changes nothing.
    ''' </summary>
    Private Sub UnSet(ByVal SetName As String, ByVal Name As String)
        Try
            Dim props As SolidEdgeFramework.Properties

            props = CType(TheDoc.Properties, SolidEdgeFramework.PropertySets).Item(SetName)
            If HasPropertyByName(props, Name) Then
                Dim prop As SolidEdgeFramework.Property = props.Item(Name)
                prop.Delete()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class
