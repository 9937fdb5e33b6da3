''' <summary>
''' Bearbeitet eine Auswahlliste von Texten (Schlüsselwörter, Materialien): Eingabefeld mit
''' "Hinzufügen", Liste mit "Entfernen".
''' </summary>
Public Class StringListEditControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Nur bei einer Änderung durch den Benutzer, nicht beim Setzen von Items.</summary>
    Public Event ItemsChanged(ByVal Sender As StringListEditControl)

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind the two button clicks. InitializeComponent
    ''' lays the controls out: the text box and buttons are anchored to the top, and the list
    ''' stretches with the control.
    ''' </summary>
    Private WithEvents TextBoxItem As System.Windows.Forms.TextBox
    Private WithEvents ButtonAdd As System.Windows.Forms.Button
    Private WithEvents ButtonRemove As System.Windows.Forms.Button
    Private WithEvents ListBoxItems As System.Windows.Forms.ListBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBoxItem = New System.Windows.Forms.TextBox
        Me.ButtonAdd = New System.Windows.Forms.Button
        Me.ButtonRemove = New System.Windows.Forms.Button
        Me.ListBoxItems = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'TextBoxItem
        '
        Me.TextBoxItem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxItem.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxItem.Name = "TextBoxItem"
        Me.TextBoxItem.Size = New System.Drawing.Size(132, 20)
        Me.TextBoxItem.TabIndex = 0
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdd.Location = New System.Drawing.Point(136, 0)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(80, 21)
        Me.ButtonAdd.TabIndex = 1
        Me.ButtonAdd.Text = "Hinzufügen"
        '
        'ButtonRemove
        '
        Me.ButtonRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRemove.Location = New System.Drawing.Point(220, 0)
        Me.ButtonRemove.Name = "ButtonRemove"
        Me.ButtonRemove.Size = New System.Drawing.Size(80, 21)
        Me.ButtonRemove.TabIndex = 2
        Me.ButtonRemove.Text = "Entfernen"
        '
        'ListBoxItems
        '
        Me.ListBoxItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxItems.IntegralHeight = False
        Me.ListBoxItems.Location = New System.Drawing.Point(0, 24)
        Me.ListBoxItems.Name = "ListBoxItems"
        Me.ListBoxItems.Size = New System.Drawing.Size(300, 88)
        Me.ListBoxItems.TabIndex = 3
        '
        'StringListEditControl
        '
        Me.Controls.Add(Me.ListBoxItems)
        Me.Controls.Add(Me.ButtonRemove)
        Me.Controls.Add(Me.ButtonAdd)
        Me.Controls.Add(Me.TextBoxItem)
        Me.Name = "StringListEditControl"
        Me.Size = New System.Drawing.Size(300, 112)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>Die Einträge in Listenreihenfolge; Nothing beim Setzen leert die Liste.</summary>
    Public Property Items() As ICollection
        Get
            ' An upper bound of Count - 1 gives an array of exactly Count strings. For an empty
            ' list that is list(-1), an empty array, so the getter never returns Nothing.
            Dim list(ListBoxItems.Items.Count - 1) As String
            ListBoxItems.Items.CopyTo(list, 0)
            Return list
        End Get
        Set(ByVal value As ICollection)
            ' BeginUpdate and EndUpdate stop the list from repainting once per added entry.
            ' Setting Items this way never raises ItemsChanged.
            ListBoxItems.BeginUpdate()
            ListBoxItems.Items.Clear()
            If Not value Is Nothing Then
                For Each s As Object In value
                    ListBoxItems.Items.Add(CStr(s))
                Next
            End If
            ListBoxItems.EndUpdate()
        End Set
    End Property

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        ' The text is trimmed before the duplicate test, so " Stahl " and "Stahl" count as the
        ' same entry. The text box is cleared only when the entry was actually added, so a
        ' rejected duplicate stays there to be edited.
        Dim s As String = TextBoxItem.Text.Trim()
        If s <> "" AndAlso Not ListBoxItems.Items.Contains(s) Then
            ListBoxItems.Items.Add(s)
            TextBoxItem.Text = ""
            RaiseEvent ItemsChanged(Me)
        End If
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        ' SelectedIndex is -1 when nothing is selected. In that case the click does nothing and
        ' raises no event.
        If ListBoxItems.SelectedIndex >= 0 Then
            ListBoxItems.Items.RemoveAt(ListBoxItems.SelectedIndex)
            RaiseEvent ItemsChanged(Me)
        End If
    End Sub
End Class
