' Stand-in for the Solid Edge type libraries of the document environments (SolidEdgePart, SolidEdgeAssembly,
' SolidEdgeDraft), of SolidEdgeFrameworkSupport (text boxes) and of SolidEdgeConstants, as far as FFedge uses them.
' Links, bodies, sheets, views and text boxes are kept in the document file (format: DocumentFile.vb); masses are
' worked out from the bodies and the material table.
Imports SolidEdgeFramework
Imports SolidEdgeStandIn

Namespace SolidEdgeConstants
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
End Namespace

Namespace SolidEdgePart

    ''' <summary>A part or sheet metal part: its bodies (Models) and the mass properties the user entered.</summary>
    Public Class PartDocument
        Inherits SolidEdgeDocument

        Friend Sub New(app As Application, data As DocumentFile)
            MyBase.New(app, data)
        End Sub

        Public ReadOnly Property Models As ItemList(Of Model)
            Get
                Return New ItemList(Of Model)(Enumerable.Range(0, Data.Models.Count).Select(Function(i) New Model(Me, i)))
            End Get
        End Property

        Public Sub GetUserPhysicalProperties(ByRef Volume As Double, ByRef Area As Double, ByRef Mass As Double, ByRef CenterOfGravity As Double(),
                                             ByRef CenterOfVolume As Double(), ByRef GlobalMomentsOfInteria As Double(), ByRef PrincipalMomentsOfInteria As Double(),
                                             ByRef PrincipalAxes As Double(), ByRef RadiiOfGyration As Double())
            If Data.UserPhysical Is Nothing Then Throw New InvalidOperationException("No physical properties entered by the user")
            ' Only Volume, Area and Mass are set from the entered values. The centre of gravity,
            ' centre of volume, moments, axes and radii arrays are left as the caller passed them,
            ' whereas Solid Edge fills them as well.
            Volume = Data.UserPhysical(0) : Area = Data.UserPhysical(1) : Mass = Data.UserPhysical(2)
        End Sub
    End Class

    Public Class SheetMetalDocument
        Inherits PartDocument

        Friend Sub New(app As Application, data As DocumentFile)
            MyBase.New(app, data)
        End Sub
    End Class

    ''' <summary>A body: its mass is its volume times the density of the document's material; Status 1 when there is one.</summary>
    Public Class Model
        Private ReadOnly doc As PartDocument, index As Integer

        Friend Sub New(doc As PartDocument, index As Integer)
            Me.doc = doc : Me.index = index
        End Sub

        Public Sub GetPhysicalProperties(ByRef Status As Integer, ByRef Density As Double, ByRef Accuracy As Double, ByRef Volume As Double,
                                         ByRef Area As Double, ByRef Mass As Double, ByRef CenterOfGravity As Double(), ByRef CenterOfVolume As Double(),
                                         ByRef GlobalMomentsOfInteria As Double(), ByRef PrincipalMomentsOfInteria As Double(), ByRef PrincipalAxes As Double(),
                                         ByRef RadiiOfGyration As Double(), ByRef RelativeAccuracyAchieved As Double)
            Dim m As Double() = doc.Data.Models(index), rho As Double = doc.Data.Density()
            ' Only Density, Volume, Area, Mass and Status are set. Accuracy, the centre, moment,
            ' axis and radius arrays, and RelativeAccuracyAchieved are left untouched, whereas
            ' Solid Edge computes them for the body.
            Density = rho : Volume = m(0) : Area = m(1) : Mass = rho * m(0) : Status = If(rho * m(0) > 0, 1, 0)
        End Sub
    End Class

    ''' <summary>A weldment: its linked parts are its WeldmentModels.</summary>
    Public Class WeldmentDocument
        Inherits PartDocument

        Friend Sub New(app As Application, data As DocumentFile)
            MyBase.New(app, data)
        End Sub

        Public ReadOnly Property WeldmentModels As ItemList(Of WeldmentModel)
            Get
                Return New ItemList(Of WeldmentModel)(Enumerable.Range(0, Data.Links.Count).Select(Function(i) New WeldmentModel(Me, i)))
            End Get
        End Property
    End Class

    Public Class WeldmentModel
        Inherits LinkedFile

        Friend Sub New(doc As SolidEdgeDocument, index As Integer)
            MyBase.New(doc, index)
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return Target
            End Get
        End Property

        ''' <summary>The mass properties of the linked part; Status 1 when its mass could be worked out.</summary>
        Public Sub GetPhysicalProperties(ByRef Status As Integer, ByRef Volume As Double, ByRef Area As Double, ByRef Mass As Double,
                                         ByRef CenterOfGravity As Double(), ByRef CenterOfVolume As Double(), ByRef GlobalMomentsOfInteria As Double(),
                                         ByRef PrincipalMomentsOfInteria As Double(), ByRef PrincipalAxes As Double(), ByRef RadiiOfGyration As Double(),
                                         ByRef RelativeAccuracyAchieved As Double)
            Dim ok As Boolean
            Dim r As Double() = Open().Data.Physical(ok)
            ' Only Volume, Area, Mass and Status are set. The centre, moment, axis and radius
            ' arrays and RelativeAccuracyAchieved keep whatever the caller passed, unlike Solid
            ' Edge, which fills them for the linked part.
            Volume = r(0) : Area = r(1) : Mass = r(2) : Status = If(ok, 1, 0)
        End Sub
    End Class

End Namespace

Namespace SolidEdgeAssembly

    Public Class AssemblyDocument
        Inherits SolidEdgeDocument

        Friend Sub New(app As Application, data As DocumentFile)
            MyBase.New(app, data)
        End Sub

        Public ReadOnly Property Occurrences As ItemList(Of Occurrence)
            Get
                Return New ItemList(Of Occurrence)(Enumerable.Range(0, Data.Links.Count).Select(Function(i) New Occurrence(Me, i)))
            End Get
        End Property

        Public ReadOnly Property PhysicalProperties As PhysicalProperties
            Get
                Return New PhysicalProperties(Data)
            End Get
        End Property
    End Class

    Public Class Occurrence
        Inherits LinkedFile

        Friend Sub New(doc As SolidEdgeDocument, index As Integer)
            MyBase.New(doc, index)
        End Sub

        Public ReadOnly Property OccurrenceFileName As String
            Get
                Return Target
            End Get
        End Property

        Public ReadOnly Property OccurrenceDocument As Object
            Get
                Return Open()
            End Get
        End Property

        ''' <summary>Links the occurrence (with ReplaceAll every occurrence of the same file) to another file.</summary>
        Public Sub Replace(NewOccurrenceFileName As String, ReplaceAll As Boolean)
            Dim old As String = Target
            For i As Integer = 0 To Doc.Data.Links.Count - 1
                If i = Index OrElse (ReplaceAll AndAlso Doc.Data.Links(i) = old) Then Doc.Data.Links(i) = NewOccurrenceFileName
            Next
            Doc.Data.Dirty = True
        End Sub
    End Class

    ''' <summary>The assembly's mass properties: the occurrences' files added up; up to date when every mass is known.</summary>
    Public Class PhysicalProperties
        Private ReadOnly data As DocumentFile

        Friend Sub New(data As DocumentFile)
            Me.data = data
        End Sub

        Public ReadOnly Property IsUpToDate As Boolean
            Get
                Dim ok As Boolean
                data.Physical(ok)
                Return ok
            End Get
        End Property

        Public Sub GetAssemblyPhysicalProperties(ByRef Mass As Double, ByRef Volume As Double, ByRef Area As Double, ByRef CenterOfGravity As Double(),
                                                 ByRef CenterOfVolume As Double(), ByRef GlobalMomentsOfInteria As Double(), ByRef PrincipalMomentsOfInteria As Double(),
                                                 ByRef PrincipalAxisX As Double(), ByRef PrincipalAxisY As Double(), ByRef PrincipalAxisZ As Double(),
                                                 ByRef RadiiOfGyration As Double(), ByRef Status As Boolean, ByRef UpToDate As Boolean)
            Dim r As Double() = data.Physical(UpToDate)
            ' Only Mass, Volume, Area, Status and UpToDate are set. The centre, moment, principal
            ' axis and radius arrays are left as passed, whereas Solid Edge returns them for the
            ' assembly.
            Volume = r(0) : Area = r(1) : Mass = r(2) : Status = UpToDate
        End Sub
    End Class

End Namespace

Namespace SolidEdgeDraft

    Public Enum SheetSectionTypeConstants
        igWorkingSection = 0
        igBackgroundSection = 1
    End Enum

    Public Class DraftDocument
        Inherits SolidEdgeDocument

        Friend Sub New(app As Application, data As DocumentFile)
            MyBase.New(app, data)
        End Sub

        Public ReadOnly Property ModelLinks As ItemList(Of ModelLink)
            Get
                Return New ItemList(Of ModelLink)(Enumerable.Range(0, Data.Links.Count).Select(Function(i) New ModelLink(Me, i)))
            End Get
        End Property

        ''' <summary>The first working sheet.</summary>
        Public ReadOnly Property ActiveSheet As Sheet
            Get
                ' This always gives the first working sheet in file order, or Nothing when there
                ' is none, while Solid Edge returns whichever sheet is currently active in the
                ' drawing.
                Return Data.Sheets.Find(Function(s) s.SectionType = SheetSectionTypeConstants.igWorkingSection)
            End Get
        End Property
    End Class

    Public Class ModelLink
        Inherits LinkedFile

        Friend Sub New(doc As SolidEdgeDocument, index As Integer)
            MyBase.New(doc, index)
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return Target
            End Get
        End Property

        Public ReadOnly Property ModelDocument As Object
            Get
                Return Open()
            End Get
        End Property

        ''' <summary>Links another model file; the drawing views are then out of date until UpdateViews.</summary>
        Public Sub ChangeSource(NewSourceFileName As String)
            Target = NewSourceFileName
            SetViews(False)
        End Sub

        Public Sub UpdateViews()
            SetViews(True)
        End Sub

        Private Sub SetViews(upToDate As Boolean)
            ' Every view on every sheet is flagged here, including sheets with views of other
            ' model links. Solid Edge affects only the drawing views of this model link when
            ' changing its source or updating its views.
            For Each s As Sheet In Doc.Data.Sheets
                For Each v As DrawingView In s.Views
                    v.UpToDate = upToDate
                Next
            Next
            Doc.Data.Dirty = True
        End Sub
    End Class

    Public Class Sheet
        Friend ReadOnly Data As DocumentFile, BackgroundName As String
        Friend ReadOnly Views As New List(Of DrawingView), Boxes As New List(Of SolidEdgeFrameworkSupport.TextBox)
        Public ReadOnly Property Name As String
        Public ReadOnly Property SectionType As SheetSectionTypeConstants

        Friend Sub New(data As DocumentFile, name As String, section As SheetSectionTypeConstants, background As String)
            Me.Data = data : Me.Name = name : SectionType = section : BackgroundName = background
        End Sub

        Public ReadOnly Property Background As Sheet
            Get
                Return Data.Sheets.Find(Function(s) s.SectionType = SheetSectionTypeConstants.igBackgroundSection AndAlso s.Name = BackgroundName)
            End Get
        End Property

        Public ReadOnly Property DrawingViews As ItemList(Of DrawingView)
            Get
                Return New ItemList(Of DrawingView)(Views)
            End Get
        End Property

        Public ReadOnly Property TextBoxes As SolidEdgeFrameworkSupport.TextBoxes
            Get
                Return New SolidEdgeFrameworkSupport.TextBoxes(Me)
            End Get
        End Property
    End Class

    Public Class DrawingView
        Private ReadOnly data As DocumentFile
        Friend UpToDate As Boolean
        Public ReadOnly Property ScaleFactor As Double

        Friend Sub New(data As DocumentFile, scale As Double, upToDate As Boolean)
            Me.data = data : ScaleFactor = scale : Me.UpToDate = upToDate
        End Sub

        Public ReadOnly Property IsUpToDate As Boolean
            Get
                Return UpToDate
            End Get
        End Property

        Public Sub Update()
            UpToDate = True
            data.Dirty = True
        End Sub
    End Class

End Namespace

Namespace SolidEdgeFrameworkSupport

    Public Enum TextHorizontalAlignmentConstants
        msoAlignLeft = 0
        msoAlignCenter = 1
        msoAlignRight = 2
    End Enum

    Public Enum TextVerticalAlignmentConstants
        msoVerticalAnchorTop = 1
    End Enum

    Public Enum TextPlacementTypeConstants
        msoFixedText = 1
    End Enum

    Public Class TextBoxes
        Implements IEnumerable
        Private ReadOnly sheet As SolidEdgeDraft.Sheet

        Friend Sub New(sheet As SolidEdgeDraft.Sheet)
            Me.sheet = sheet
        End Sub

        ''' <summary>A text box between two corners; its origin is the top left one.</summary>
        Public Function AddByTwoPoints(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double) As Object
            Dim t As New TextBox(sheet, Math.Min(x1, x2), Math.Max(y1, y2), z1, Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            sheet.Boxes.Add(t)
            sheet.Data.Dirty = True
            Return t
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return sheet.Boxes.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class TextBox
        Private ReadOnly sheet As SolidEdgeDraft.Sheet
        Friend ReadOnly X As Double, Y As Double, Z As Double
        Friend TextValue As String = ""
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double
        Public ReadOnly Property Edit As New TextEdit
        Public Property PlacementType As TextPlacementTypeConstants = TextPlacementTypeConstants.msoFixedText
        Public Property VerticalAlignment As TextVerticalAlignmentConstants = TextVerticalAlignmentConstants.msoVerticalAnchorTop
        Public Property TextScale As Double = 1

        Friend Sub New(sheet As SolidEdgeDraft.Sheet, x As Double, y As Double, z As Double, width As Double, height As Double)
            Me.sheet = sheet : Me.X = x : Me.Y = y : Me.Z = z : Me.Width = width : Me.Height = height
        End Sub

        Public Property Text As String
            Get
                Return TextValue
            End Get
            Set(value As String)
                TextValue = value
                sheet.Data.Dirty = True
            End Set
        End Property

        Public Sub GetOrigin(ByRef x As Double, ByRef y As Double, ByRef z As Double)
            x = Me.X : y = Me.Y : z = Me.Z
        End Sub

        Public Sub Delete()
            sheet.Boxes.Remove(Me)
            sheet.Data.Dirty = True
        End Sub
    End Class

    Public Class TextEdit
        Public Property Font As String = "Arial"
        Public Property TextSize As Double = 0.0035
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property UnderLine As Boolean
        Public Property Color As Integer
        Public Property HorizontalAlignment As TextHorizontalAlignmentConstants
    End Class

End Namespace
