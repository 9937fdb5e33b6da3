' Stand-in for Solid Edge's file property library (SolidEdgeFileProperties: property sets of a closed document file)
' and for Revision Manager's automation (RevisionManager: a document file's links), as far as FFedge and FFprep use
' them. Both read the document files that the SolidEdgeFramework documents write (format: DocumentFile.vb).
Imports SolidEdgeStandIn

Namespace SolidEdgeFileProperties

    ''' <summary>Property IDs within their sets (the OLE property set IDs).</summary>
    Public Enum PropertyIDs
        igSeTitle = 2
        igSeSubject = 3
        igSeAuthor = 4
        igSeKeywords = 5
        igSeComments = 6
        igSeTemplate = 7
        igSeLastAuthor = 8
        igSeCreateDateTime = 12
        igSeSaveDateTime = 13
        igSeDocCategory = 2
        igSeManager = 14
        igSeCompany = 15
        igSePartNumber = 2
        igSeRevision = 3
        igSeProjectCode = 4
        igSeMatlName = 3
    End Enum

    Public Class PropertySets
        Private data As DocumentFile

        ''' <summary>Reads the property sets of a document file; the file must exist.</summary>
        Public Sub Open(Filename As String, Optional OpenReadOnly As Boolean = False)
            data = DocumentFile.Load(Filename, True)
        End Sub

        ''' <summary>Releases the file's property sets.</summary>
        Public Sub Close()
            data = Nothing
        End Sub

        Default Public ReadOnly Property Item(Name As String) As Properties
            Get
                Return New Properties(data.GetSet(Name))
            End Get
        End Property
    End Class

    ''' <summary>One property set of a file; Item takes a name or a 0-based index.</summary>
    Public Class Properties
        Inherits PropertyList(Of [Property])

        Friend Sub New(s As PropSet)
            MyBase.New(s, 0, Function(p) New [Property](p))
        End Sub
    End Class

    Public Class [Property]
        Private ReadOnly p As PropEntry

        Friend Sub New(p As PropEntry)
            Me.p = p
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return p.Name
            End Get
        End Property

        Public ReadOnly Property ID As Integer
            Get
                Return p.ID
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return p.Value
            End Get
        End Property
    End Class

End Namespace

Namespace RevisionManager

    Public Class Application
        Private quitted As Boolean

        ''' <summary>Opens a document file (it must exist) to read its links.</summary>
        Public Function Open(Filename As String) As Document
            If quitted Then Throw New InvalidOperationException("Revision Manager has quit")
            DocumentFile.Load(Filename, True)
            Return New Document(Filename)
        End Function

        Public Sub Quit()
            quitted = True
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property FullName As String

        Friend Sub New(file As String)
            FullName = file
        End Sub

        ''' <summary>The files the document links to (occurrences, weldment models, model links), 1-based.</summary>
        Public ReadOnly Property LinkedDocuments As LinkedDocuments
            Get
                Return New LinkedDocuments(DocumentFile.Load(FullName, True).Links.Select(Function(l) New Document(l)))
            End Get
        End Property
    End Class

    Public Class LinkedDocuments
        Inherits ItemList(Of Document)

        Friend Sub New(items As IEnumerable(Of Document))
            MyBase.New(items)
        End Sub
    End Class

End Namespace
