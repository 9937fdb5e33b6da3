Option Strict Off
Option Explicit On

Partial Friend Class FFDocument

    ''' <summary>
    ''' Workflow stages as Status reports them: 0 is the document's own Available (DLM InWork), 1 its
    ''' InWork (DLM IPVerteilt), 2 its InReview (DLM Geprueft). BeforeDocumentSave stamps the editor
    ''' below freigegeben and the releaser from freigegeben on, so a reviewer entered when the
    ''' document goes to review is kept.
    ''' </summary>
    Friend Enum StatusTypen
        inArbeit
        inRevision
        freigegeben
    End Enum

#Region "PropertyAccess"
    ''' <summary>
    ''' Writes by name or by property ID into the named set. A name that is not in the set yet is
    ''' added there as a new entry; errors go to the caller.
    ''' </summary>
    Private Sub SetProperty(ByVal SetName As String, ByVal IDName As Object, ByVal Value As Object, ByVal ByName As Boolean)
        Dim props As SolidEdgeFramework.Properties

        props = CType(TheDoc.Properties, SolidEdgeFramework.PropertySets).Item(SetName)
        If ByName Then
            If HasPropertyByName(props, IDName) Then
                props.Item(IDName).Value = Value
            Else
                props.Add(IDName, Value)
            End If
        Else
            props.PropertyByID(IDName).Value = Value
        End If
    End Sub
#End Region

End Class
