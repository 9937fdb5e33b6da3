''' <summary>
''' A combo box that collects several entries in its text: an item picked from the list is added
''' to the text already there, joined by Separator, instead of replacing it. An item already in the
''' text is not added twice.
''' </summary>
Friend Class MultiComboBox
    Inherits System.Windows.Forms.ComboBox

    Private _Separator As String = "; "
    ''' <summary>
    ''' The text as it was before the pick, so the picked item can be added to it.
    ''' </summary>
    Private TextBefore As String = ""

    Public Property Separator() As String
        Get
            Return _Separator
        End Get
        Set(ByVal Value As String)
            _Separator = Value
        End Set
    End Property

    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        TextBefore = Me.Text
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        TextBefore = Me.Text
        MyBase.OnDropDown(e)
    End Sub

    Protected Overrides Sub OnTextUpdate(ByVal e As System.EventArgs)
        TextBefore = Me.Text
        MyBase.OnTextUpdate(e)
    End Sub

    Protected Overrides Sub OnSelectionChangeCommitted(ByVal e As System.EventArgs)
        MyBase.OnSelectionChangeCommitted(e)
        If Me.SelectedIndex < 0 Then Return

        Dim NewText As String = Join(TextBefore, Me.GetItemText(Me.SelectedItem))
        ' The list sets the picked item as the text after this event, so the joined text is
        ' put in afterwards.
        If Me.IsHandleCreated Then
            Me.BeginInvoke(New Action(Of String)(AddressOf SetJoinedText), NewText)
        Else
            SetJoinedText(NewText)
        End If
    End Sub

    ''' <summary>
    ''' "Stahl; Guss" joined with "Blech" gives "Stahl; Guss; Blech"; joined with "Guss" it stays.
    ''' </summary>
    Private Function Join(ByVal Text As String, ByVal Item As String) As String
        If Text.Trim = "" Then Return Item
        For Each Entry As String In Text.Split(New String() {_Separator.Trim}, StringSplitOptions.None)
            If Entry.Trim = Item.Trim Then Return Text
        Next
        Return Text & _Separator & Item
    End Function

    Private Sub SetJoinedText(ByVal NewText As String)
        Me.SelectedIndex = -1
        Me.Text = NewText
        TextBefore = NewText
        Me.SelectionStart = NewText.Length
    End Sub
End Class
