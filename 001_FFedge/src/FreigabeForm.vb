Imports FastFinderCommons.Configuration

''' <summary>
''' Dialog of the release command: the user picks the document status. Status is read before the
''' dialog to preselect the current status and read after OK for the choice; both use the values of
''' SolidEdgeFramework.DocumentStatus.
''' </summary>
Friend Class FreigabeForm
    Inherits ChoiceForm

    Private Class StatusItem
        Public ReadOnly Text As String
        Public ReadOnly Value As Integer
        Public Sub New(ByVal Text As String, ByVal Value As SolidEdgeFramework.DocumentStatus)
            Me.Text = Text
            Me.Value = Value
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Sub New()
        InitializeComponent("FastFinder-Freigabe", "LabelStatus", "Neuer Status des Dokuments:", ListBoxStatus, 138)
        ' Each status of the document is offered under the text the settings give the same
        ' number, as the status is shown elsewhere.
        For Each Value As SolidEdgeFramework.DocumentStatus In [Enum].GetValues(GetType(SolidEdgeFramework.DocumentStatus))
            ListBoxStatus.Items.Add(New StatusItem(Data.Config.AsString(CType(ConfigItem.Status0Text + CInt(Value), ConfigItem)), Value))
        Next
    End Sub

    ''' <summary>
    ''' A value that is not in the list selects nothing, and OK stays disabled until a status is
    ''' picked.
    ''' </summary>
    Public Property Status() As Integer
        Get
            Return CType(ListBoxStatus.SelectedItem, StatusItem).Value
        End Get
        Set(ByVal Value As Integer)
            ListBoxStatus.SelectedIndex = -1
            For Each item As StatusItem In ListBoxStatus.Items
                If item.Value = Value Then ListBoxStatus.SelectedItem = item
            Next
        End Set
    End Property

    Private Sub ListBoxStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxStatus.SelectedIndexChanged
        ButtonOK.Enabled = (ListBoxStatus.SelectedIndex >= 0)
    End Sub

    Private Sub ListBoxStatus_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxStatus.DoubleClick
        If ListBoxStatus.SelectedIndex >= 0 Then Me.DialogResult = DialogResult.OK
    End Sub

    Private WithEvents ListBoxStatus As New System.Windows.Forms.ListBox With {.Name = "ListBoxStatus", .Height = 95}
End Class

''' <summary>
''' The layout FreigabeForm and PrueferForm share: a label over one input control, OK (disabled
''' until the input holds a choice) and Abbrechen.
''' </summary>
Friend Class ChoiceForm
    Inherits System.Windows.Forms.Form

    Protected ButtonOK As System.Windows.Forms.Button

    Protected Sub InitializeComponent(ByVal Caption As String, ByVal LabelName As String, ByVal LabelText As String, ByVal Input As System.Windows.Forms.Control, ByVal ButtonTop As Integer)
        Dim Label As New System.Windows.Forms.Label With {.Name = LabelName, .Text = LabelText, .Location = New System.Drawing.Point(12, 9), .Size = New System.Drawing.Size(260, 20)}
        Me.ButtonOK = New System.Windows.Forms.Button With {.Name = "ButtonOK", .Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Enabled = False,
                                                          .Location = New System.Drawing.Point(116, ButtonTop), .Size = New System.Drawing.Size(75, 23), .TabIndex = 1}
        Dim ButtonCancel As New System.Windows.Forms.Button With {.Name = "ButtonCancel", .Text = "Abbrechen", .DialogResult = System.Windows.Forms.DialogResult.Cancel,
                                                                 .Location = New System.Drawing.Point(197, ButtonTop), .Size = New System.Drawing.Size(75, 23), .TabIndex = 2}
        Input.Location = New System.Drawing.Point(12, 32)
        Input.Width = 260
        Input.TabIndex = 0
        Me.SuspendLayout()
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = ButtonCancel
        Me.ClientSize = New System.Drawing.Size(284, ButtonTop + 35)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Label, Input, Me.ButtonOK, ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Me.GetType().Name
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Caption
        Me.ResumeLayout(False)
    End Sub
End Class
