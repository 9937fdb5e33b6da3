Imports System.Runtime.Serialization

Namespace Configuration

    ''' <summary>
    ''' What Anwender and Prüfer share. Its members come first in the data contract XML, as their
    ''' names sort first, so the stored XML of both is as it was before this class.
    ''' </summary>
    <DataContract()> _
    Public MustInherit Class DocumentPermissions
        <DataMember()> Private DeleteStatus As DeletePermission() = New DeletePermission(5) {}

        ''' <summary>What the user may delete of (for Anwender: his own) documents in state Status (0 to 5).</summary>
        Public Property MayDeleteStatus(ByVal Status As Integer) As DeletePermission
            Get
                Return DeleteStatus(Status)
            End Get
            Set(ByVal Value As DeletePermission)
                DeleteStatus(Status) = Value
            End Set
        End Property

        ''' <summary>May categorise (for Anwender: his own) documents.</summary>
        <DataMember(Name:="m_MayKat")> Public Property MayKat() As Boolean = True
    End Class

    ''' <summary>
    ''' Rights of a user in group Anwender. Kept in DLM_Ini2.AsObject (see ConfigClass).
    ''' </summary>
    <DataContract()> _
    Public Class AnwenderPermissions
        Inherits DocumentPermissions

        ''' <summary>May categorise all documents.</summary>
        <DataMember(Name:="m_MayKatAll")> Public Property MayKatAll() As Boolean
        ''' <summary>May undo the release of his own documents.</summary>
        <DataMember(Name:="m_UndoFreigabe")> Public Property UndoFreigabe() As Boolean
        ''' <summary>May undo the release of all documents.</summary>
        <DataMember(Name:="m_UndoFreigabeAll")> Public Property UndoFreigabeAll() As Boolean
    End Class

    ''' <summary>
    ''' Rights of a user in group Prüfer.
    ''' </summary>
    <DataContract()> _
    Public Class PrueferPermissions
        Inherits DocumentPermissions

        <DataMember(Name:="m_MayUndoFreigabe")> Public Property MayUndoFreigabe() As Boolean
    End Class

    ''' <summary>
    ''' Rights of a user in group Viewer: which document states he sees. By default only released
    ''' documents (state 3).
    ''' </summary>
    <DataContract()> _
    Public Class ViewerPermissions
        <DataMember()> Private ViewStatus As Boolean() = New Boolean() {False, False, False, True, False, False}

        Public Property MayViewStatus(ByVal Status As Integer) As Boolean
            Get
                Return ViewStatus(Status)
            End Get
            Set(ByVal Value As Boolean)
                ViewStatus(Status) = Value
            End Set
        End Property
    End Class

End Namespace
