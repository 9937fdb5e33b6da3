' Stand-in for Solid Edge's document files (.par part, .psm sheet metal, .asm assembly, .dft draft, .pwd weldment)
' and for the stand-in program's own settings. One document is one plain text file; the SolidEdgeFramework
' documents, SolidEdgeFileProperties and RevisionManager all read and write it through DocumentFile, so each sees
' what the others wrote.
'
' Document format: UTF-8 text, one record a line, fields separated by TAB; in a field %09 %0A %0D %25 stand for
' tab, line feed, carriage return and "%"; empty lines and lines starting with # are skipped.
'   Set        name                        starts a property set; the Property lines below belong to it
'   Property   id  type  name  value       type 30 text, 3 number (kept as Double, "." decimals), 11 boolean
'                                          (True/False), 64 date (yyyy-MM-dd HH:mm:ss)
'   Link       file                        a linked file: an occurrence of an assembly (.asm), a weldment model
'                                          (.pwd), a model link of a draft (.dft)
'   Model      volume  area                a body of a part or sheet metal part in m³ and m²; its mass is the volume
'                                          times the density of the document's material (MechanicalModeling ID 3)
'                                          in the material table
'   UserPhysical  volume  area  mass       mass properties entered by the user
'   Unit       index  units  precision     an entry of UnitsOfMeasure (index 5 is the mass: units 5 = kg)
'   Variable   name  value                 a variable, value in m
'   Sheet      name  section  background   a draft sheet: section 0 working, 1 background; background names the
'                                          background sheet of a working sheet. The first working sheet is active.
'   View       scale  uptodate             a drawing view on the Sheet above (scale factor, True/False)
'   TextBox    x y z width height text font size bold italic underline color halign valign placement textscale
'                                          a text box on the Sheet above; x y z is its origin (top left corner), in m
' The document type comes from the extension. The document status is ExtendedSummaryInformation ID 7.
' A new document (a missing or empty file), and for what a file does not list (a property set or a property of one,
' the units, the sheets), has: SummaryInformation (Title 2, Subject 3, Author 4, Keywords 5, Comments 6, Template 7, Last Author 8,
' Revision Number 9, Creation Date 12, Last Save Date 13), DocumentSummaryInformation (Category 2, Manager 14,
' Company 15), ProjectInformation (Document Number 2, Revision 3, Project Name 4), ExtendedSummaryInformation (Status 7;
' parts and sheet metal also Do Not Section 14), MechanicalModeling (Material 3), an empty Custom set, the mass unit
' kg with 3 decimals, and for a draft the working sheet "Sheet1" on the background sheet "A4-Sheet".
'
' Settings (SolidEdgeSettings.txt beside this assembly, TAB separated): Version <text>, TemplatePath <folder>,
' Global <ApplicationGlobalConstants value> <value>, Material <name> <density in kg/m³>.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports SolidEdgeFramework.DocumentTypeConstants

Namespace SolidEdgeStandIn

    Friend NotInheritable Class Settings
        Friend Shared Version As String = "21.00", TemplatePath As String
        Friend Shared ReadOnly Globals As New Dictionary(Of Integer, Object)
        Friend Shared ReadOnly Materials As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)

        Shared Sub New()
            Dim dir As String = Path.GetDirectoryName(GetType(Settings).Assembly.Location)
            TemplatePath = dir
            Dim file As String = Path.Combine(dir, "SolidEdgeSettings.txt")
            If Not IO.File.Exists(file) Then Return
            For Each line As String In IO.File.ReadAllLines(file)
                Dim f() As String = line.Split(ControlChars.Tab)
                Select Case f(0)
                    Case "Version" : Version = f(1)
                    Case "TemplatePath" : TemplatePath = Path.Combine(dir, f(1))
                    Case "Global" : Globals(CInt(f(1))) = f(2)
                    Case "Material" : Materials(f(1)) = DocumentFile.Num(f(2))
                End Select
            Next
        End Sub
    End Class

    ''' <summary>One property: the value decides the type code (30 text, 3 number, 11 boolean, 64 date).</summary>
    Friend Class PropEntry
        Friend Name As String, ID As Integer, Type As Integer, Value As Object

        Friend Sub New(name As String, id As Integer, value As Object)
            Me.Name = name : Me.ID = id : SetValue(value)
        End Sub

        Friend Sub SetValue(v As Object)
            If TypeOf v Is Boolean Then
                Type = 11 : Value = v
            ElseIf TypeOf v Is Date Then
                Type = 64 : Value = v
            ElseIf v IsNot Nothing AndAlso TypeOf v IsNot String AndAlso IsNumeric(v) Then
                Type = 3 : Value = CDbl(v)
            Else
                Type = 30 : Value = If(v Is Nothing, "", v.ToString())
            End If
        End Sub
    End Class

    Friend Class PropSet
        Friend ReadOnly Name As String, Doc As DocumentFile, Items As New List(Of PropEntry)

        Friend Sub New(doc As DocumentFile, name As String)
            Me.Doc = doc : Me.Name = name
        End Sub

        Friend Function ByName(name As String) As PropEntry
            Return Items.Find(Function(p) p.Name = name)
        End Function

        Friend Function ByID(id As Integer) As PropEntry
            Return Items.Find(Function(p) p.ID = id)
        End Function

        ''' <summary>A new property gets the next free ID, at least 2.</summary>
        Friend Function Add(name As String, value As Object) As PropEntry
            Dim p As New PropEntry(name, Math.Max(2, If(Items.Count = 0, 0, Items.Max(Function(x) x.ID)) + 1), value)
            Items.Add(p) : Doc.Dirty = True
            Return p
        End Function
    End Class

    ''' <summary>The data of one document file and its text format (see the top of this file).</summary>
    Friend Class DocumentFile
        Friend Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Friend FullName As String, Dirty As Boolean, UserPhysical As Double()
        Friend ReadOnly Sets As New List(Of PropSet), Links As New List(Of String), Models As New List(Of Double())
        Friend ReadOnly Units As New Dictionary(Of Integer, Integer()), Variables As New Dictionary(Of String, Double)
        Friend ReadOnly Sheets As New List(Of SolidEdgeDraft.Sheet)

        Private Sub New(file As String)
            FullName = file
        End Sub

        Friend ReadOnly Property Type As SolidEdgeFramework.DocumentTypeConstants
            Get
                Select Case Path.GetExtension(FullName).ToLowerInvariant()
                    Case ".par" : Return igPartDocument
                    Case ".psm" : Return igSheetMetalDocument
                    Case ".asm" : Return igAssemblyDocument
                    Case ".dft" : Return igDraftDocument
                    Case ".pwd" : Return igWeldmentDocument
                    Case Else : Return igUnknownDocument
                End Select
            End Get
        End Property

        Friend Function GetSet(name As String) As PropSet
            Dim s As PropSet = Sets.Find(Function(x) x.Name = name)
            If s Is Nothing Then Throw New ArgumentException("No property set " & name)
            Return s
        End Function

        ''' <summary>The density of the document's material in kg/m³, 0 when the material table has none.</summary>
        Friend Function Density() As Double
            Dim m As PropEntry = GetSet("MechanicalModeling").ByID(3)
            Return If(m IsNot Nothing AndAlso Settings.Materials.ContainsKey(CStr(m.Value)), Settings.Materials(CStr(m.Value)), 0)
        End Function

        ''' <summary>
        ''' Volume, area and mass of the document: a part's bodies with the density of its material, an assembly's or
        ''' weldment's linked files added up. ok tells whether every mass could be worked out.
        ''' </summary>
        Friend Function Physical(ByRef ok As Boolean, Optional depth As Integer = 0) As Double()
            Dim r(2) As Double
            ok = False
            Select Case Type
                Case igPartDocument, igSheetMetalDocument
                    For Each m As Double() In Models
                        r(0) += m(0) : r(1) += m(1)
                    Next
                    r(2) = Density() * r(0)
                    ok = Models.Count > 0 AndAlso r(2) > 0
                Case igAssemblyDocument, igWeldmentDocument
                    ok = Links.Count > 0 AndAlso depth < 16
                    For Each l As String In Links
                        Dim childOk As Boolean = False
                        If ok AndAlso File.Exists(l) Then
                            Dim c As Double() = Load(l, True).Physical(childOk, depth + 1)
                            For i As Integer = 0 To 2 : r(i) += c(i) : Next
                        End If
                        ok = ok AndAlso childOk
                    Next
            End Select
            Return r
        End Function

        ''' <summary>Reads a document file over a new document's content. A missing file gives a new document unless mustExist.</summary>
        Friend Shared Function Load(file As String, Optional mustExist As Boolean = False) As DocumentFile
            Dim d As New DocumentFile(file)
            If mustExist AndAlso Not IO.File.Exists(file) Then Throw New FileNotFoundException("Document not found", file)
            d.InitNew()
            If Not IO.File.Exists(file) Then Return d
            Dim pset As PropSet = Nothing, sheet As SolidEdgeDraft.Sheet = Nothing, n As Integer = 0
            For Each line As String In IO.File.ReadAllText(file).Split(ControlChars.Lf)
                n += 1
                line = line.TrimEnd(ControlChars.Cr)
                If line = "" OrElse line.StartsWith("#") Then Continue For
                Dim f() As String = line.Split(ControlChars.Tab).Select(AddressOf Unescape).ToArray()
                Select Case f(0)
                    Case "Set"
                        ' The listed properties are laid over the set's defaults.
                        pset = d.Sets.Find(Function(x) x.Name = f(1))
                        If pset Is Nothing Then
                            pset = New PropSet(d, f(1))
                            d.Sets.Add(pset)
                        End If
                    Case "Property"
                        pset.Items.RemoveAll(Function(x) x.ID = CInt(f(1)))
                        pset.Items.Add(New PropEntry(f(3), CInt(f(1)), ParseValue(CInt(f(2)), f(4))))
                    Case "Link" : d.Links.Add(f(1))
                    Case "Model" : d.Models.Add({Num(f(1)), Num(f(2))})
                    Case "UserPhysical" : d.UserPhysical = {Num(f(1)), Num(f(2)), Num(f(3))}
                    Case "Unit" : d.Units(CInt(f(1))) = {CInt(f(2)), CInt(f(3))}
                    Case "Variable" : d.Variables(f(1)) = Num(f(2))
                    Case "Sheet"
                        If sheet Is Nothing Then d.Sheets.Clear()
                        sheet = New SolidEdgeDraft.Sheet(d, f(1), CType(CInt(f(2)), SolidEdgeDraft.SheetSectionTypeConstants), f(3))
                        d.Sheets.Add(sheet)
                    Case "View" : sheet.Views.Add(New SolidEdgeDraft.DrawingView(d, Num(f(1)), CBool(f(2))))
                    Case "TextBox"
                        Dim t As New SolidEdgeFrameworkSupport.TextBox(sheet, Num(f(1)), Num(f(2)), Num(f(3)), Num(f(4)), Num(f(5)))
                        t.TextValue = f(6)
                        With t.Edit
                            .Font = f(7) : .TextSize = Num(f(8)) : .Bold = CBool(f(9)) : .Italic = CBool(f(10)) : .UnderLine = CBool(f(11))
                            .Color = CInt(f(12)) : .HorizontalAlignment = CType(CInt(f(13)), SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants)
                        End With
                        t.VerticalAlignment = CType(CInt(f(14)), SolidEdgeFrameworkSupport.TextVerticalAlignmentConstants)
                        t.PlacementType = CType(CInt(f(15)), SolidEdgeFrameworkSupport.TextPlacementTypeConstants)
                        t.TextScale = Num(f(16))
                        sheet.Boxes.Add(t)
                    Case Else : Throw New FormatException(String.Format("{0}, line {1}: unknown record {2}", file, n, f(0)))
                End Select
            Next
            Return d
        End Function

        Private Sub InitNew()
            Dim created As Date = Date.Now
            NewSet("SummaryInformation", "Title", 2, "", "Subject", 3, "", "Author", 4, Environment.UserName, "Keywords", 5, "",
                   "Comments", 6, "", "Template", 7, "", "Last Author", 8, Environment.UserName, "Revision Number", 9, "",
                   "Creation Date", 12, created, "Last Save Date", 13, created)
            NewSet("DocumentSummaryInformation", "Category", 2, "", "Manager", 14, "", "Company", 15, "")
            NewSet("ProjectInformation", "Document Number", 2, "", "Revision", 3, "", "Project Name", 4, "")
            NewSet("ExtendedSummaryInformation", "Status", 7, 0)
            If Type = igPartDocument OrElse Type = igSheetMetalDocument Then GetSet("ExtendedSummaryInformation").Items.Add(New PropEntry("Do Not Section", 14, False))
            NewSet("MechanicalModeling", "Material", 3, "")
            NewSet("Custom")
            Units(5) = {5, 3}
            If Type = igDraftDocument Then
                Sheets.Add(New SolidEdgeDraft.Sheet(Me, "Sheet1", SolidEdgeDraft.SheetSectionTypeConstants.igWorkingSection, "A4-Sheet"))
                Sheets.Add(New SolidEdgeDraft.Sheet(Me, "A4-Sheet", SolidEdgeDraft.SheetSectionTypeConstants.igBackgroundSection, ""))
            End If
        End Sub

        Private Sub NewSet(name As String, ParamArray entries() As Object)
            Dim s As New PropSet(Me, name)
            Sets.Add(s)
            For i As Integer = 0 To entries.Length - 1 Step 3
                s.Items.Add(New PropEntry(CStr(entries(i)), CInt(entries(i + 1)), entries(i + 2)))
            Next
        End Sub

        Friend Sub Save(file As String)
            Dim sb As New StringBuilder("# Solid Edge stand-in document (format: stubs/SolidEdge/Interop/DocumentFile.vb)" & vbLf)
            For Each s As PropSet In Sets
                W(sb, "Set", s.Name)
                For Each p As PropEntry In s.Items
                    W(sb, "Property", p.ID, p.Type, p.Name, p.Value)
                Next
            Next
            For Each l As String In Links : W(sb, "Link", l) : Next
            For Each m As Double() In Models : W(sb, "Model", m(0), m(1)) : Next
            If UserPhysical IsNot Nothing Then W(sb, "UserPhysical", UserPhysical(0), UserPhysical(1), UserPhysical(2))
            For Each u In Units : W(sb, "Unit", u.Key, u.Value(0), u.Value(1)) : Next
            For Each v In Variables : W(sb, "Variable", v.Key, v.Value) : Next
            For Each sh As SolidEdgeDraft.Sheet In Sheets
                W(sb, "Sheet", sh.Name, CInt(sh.SectionType), sh.BackgroundName)
                For Each v As SolidEdgeDraft.DrawingView In sh.Views : W(sb, "View", v.ScaleFactor, v.IsUpToDate) : Next
                For Each t As SolidEdgeFrameworkSupport.TextBox In sh.Boxes
                    With t.Edit
                        W(sb, "TextBox", t.X, t.Y, t.Z, t.Width, t.Height, t.TextValue, .Font, .TextSize, .Bold, .Italic, .UnderLine,
                          .Color, CInt(.HorizontalAlignment), CInt(t.VerticalAlignment), CInt(t.PlacementType), t.TextScale)
                    End With
                Next
            Next
            IO.File.WriteAllText(file, sb.ToString())
            FullName = file
            Dirty = False
        End Sub

        Private Shared Sub W(sb As StringBuilder, ParamArray f() As Object)
            sb.Append(String.Join(vbTab, f.Select(Function(x) Escape(Text(x))))).Append(vbLf)
        End Sub

        Private Shared Function Text(x As Object) As String
            If TypeOf x Is Double Then Return CDbl(x).ToString("R", Inv)
            If TypeOf x Is Date Then Return CDate(x).ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Return Convert.ToString(x, Inv)
        End Function

        Private Shared Function ParseValue(type As Integer, s As String) As Object
            Select Case type
                Case 3 : Return Num(s)
                Case 11 : Return CBool(s)
                Case 64 : Return Date.ParseExact(s, "yyyy-MM-dd HH:mm:ss", Inv)
                Case Else : Return s
            End Select
        End Function

        Friend Shared Function Num(s As String) As Double
            Return Double.Parse(s, Inv)
        End Function

        Private Shared Function Escape(s As String) As String
            Return If(s, "").Replace("%", "%25").Replace(vbTab, "%09").Replace(vbLf, "%0A").Replace(vbCr, "%0D")
        End Function

        Private Shared Function Unescape(s As String) As String
            Return Regex.Replace(s, "%(09|0A|0D|25)", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)).ToString(), RegexOptions.IgnoreCase)
        End Function
    End Class

    ''' <summary>A 1-based, read-only collection as the host's COM collections are (Count, Item, For Each).</summary>
    Public Class ItemList(Of T)
        Implements IEnumerable
        Private ReadOnly list As List(Of T)

        Friend Sub New(items As IEnumerable(Of T))
            list = items.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                Return list(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A property set as a library shows it: Item takes a name or an index counted from first.</summary>
    Public MustInherit Class PropertyList(Of TProperty)
        Friend ReadOnly s As PropSet
        Private ReadOnly first As Integer, wrap As Func(Of PropEntry, TProperty)

        Friend Sub New(s As PropSet, first As Integer, wrap As Func(Of PropEntry, TProperty))
            Me.s = s : Me.first = first : Me.wrap = wrap
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return s.Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As TProperty
            Get
                Dim p As PropEntry = If(TypeOf Index Is String, s.ByName(CStr(Index)), s.Items.ElementAtOrDefault(CInt(Index) - first))
                If p Is Nothing Then Throw New ArgumentException("No property " & CStr(Index) & " in " & s.Name)
                Return wrap(p)
            End Get
        End Property

        Public Function PropertyByID(ID As Integer) As TProperty
            Dim p As PropEntry = s.ByID(ID)
            If p Is Nothing Then Throw New ArgumentException("No property with ID " & ID & " in " & s.Name)
            Return wrap(p)
        End Function
    End Class

    ''' <summary>One link of a document (occurrence, weldment model, model link), by its position.</summary>
    Public MustInherit Class LinkedFile
        Friend ReadOnly Doc As SolidEdgeFramework.SolidEdgeDocument, Index As Integer

        Friend Sub New(doc As SolidEdgeFramework.SolidEdgeDocument, index As Integer)
            Me.Doc = doc : Me.Index = index
        End Sub

        Protected Property Target As String
            Get
                Return Doc.Data.Links(Index)
            End Get
            Set(value As String)
                Doc.Data.Links(Index) = value : Doc.Data.Dirty = True
            End Set
        End Property

        Protected Function Open() As SolidEdgeFramework.SolidEdgeDocument
            Return Doc.Application.Documents.Linked(Target)
        End Function
    End Class

End Namespace
