Imports System.Runtime.Serialization

Namespace Configuration

    ''' <summary>
    ''' Rights of a user in group Anwender. Kept in DLM_Ini2.AsObject (see ConfigClass).
    ''' </summary>
    <DataContract()> _
    Public Class AnwenderPermissions
        <DataMember()> Private DeleteStatus As DeletePermission() = New DeletePermission(5) {}
        <DataMember()> Private m_MayKat As Boolean = True
        <DataMember()> Private m_MayKatAll As Boolean
        <DataMember()> Private m_UndoFreigabe As Boolean
        <DataMember()> Private m_UndoFreigabeAll As Boolean

        ''' <summary>What the user may delete of his own documents in state Status (0 to 5).</summary>
        Public Property MayDeleteStatus(ByVal Status As Integer) As DeletePermission
            Get
                Return DeleteStatus(Status)
            End Get
            Set(ByVal Value As DeletePermission)
                DeleteStatus(Status) = Value
            End Set
        End Property

        ''' <summary>May categorise his own documents.</summary>
        Public Property MayKat() As Boolean
            Get
                Return m_MayKat
            End Get
            Set(ByVal Value As Boolean)
                m_MayKat = Value
            End Set
        End Property

        ''' <summary>May categorise all documents.</summary>
        Public Property MayKatAll() As Boolean
            Get
                Return m_MayKatAll
            End Get
            Set(ByVal Value As Boolean)
                m_MayKatAll = Value
            End Set
        End Property

        ''' <summary>May undo the release of his own documents.</summary>
        Public Property UndoFreigabe() As Boolean
            Get
                Return m_UndoFreigabe
            End Get
            Set(ByVal Value As Boolean)
                m_UndoFreigabe = Value
            End Set
        End Property

        ''' <summary>May undo the release of all documents.</summary>
        Public Property UndoFreigabeAll() As Boolean
            Get
                Return m_UndoFreigabeAll
            End Get
            Set(ByVal Value As Boolean)
                m_UndoFreigabeAll = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Rights of a user in group Prüfer.
    ''' </summary>
    <DataContract()> _
    Public Class PrueferPermissions
        <DataMember()> Private DeleteStatus As DeletePermission() = New DeletePermission(5) {}
        <DataMember()> Private m_MayKat As Boolean = True
        <DataMember()> Private m_MayUndoFreigabe As Boolean

        ''' <summary>What the user may delete of documents in state Status (0 to 5).</summary>
        Public Property MayDeleteStatus(ByVal Status As Integer) As DeletePermission
            Get
                Return DeleteStatus(Status)
            End Get
            Set(ByVal Value As DeletePermission)
                DeleteStatus(Status) = Value
            End Set
        End Property

        Public Property MayKat() As Boolean
            Get
                Return m_MayKat
            End Get
            Set(ByVal Value As Boolean)
                m_MayKat = Value
            End Set
        End Property

        Public Property MayUndoFreigabe() As Boolean
            Get
                Return m_MayUndoFreigabe
            End Get
            Set(ByVal Value As Boolean)
                m_MayUndoFreigabe = Value
            End Set
        End Property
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
