Imports FastFinderCommons.Configuration

''' <summary>
''' Dialog of the release command: the user picks the document status. Status is read before the
''' dialog to preselect the current status and read after OK for the choice; both use the values of
''' SolidEdgeFramework.DocumentStatus.
''' </summary>
Friend Class FreigabeForm
    Inherits System.Windows.Forms.Form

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
        InitializeComponent()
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

    Private WithEvents LabelStatus As System.Windows.Forms.Label
    Private WithEvents ListBoxStatus As System.Windows.Forms.ListBox
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.LabelStatus = New System.Windows.Forms.Label
        Me.ListBoxStatus = New System.Windows.Forms.ListBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelStatus
        '
        Me.LabelStatus.Location = New System.Drawing.Point(12, 9)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(260, 20)
        Me.LabelStatus.Text = "Neuer Status des Dokuments:"
        '
        'ListBoxStatus
        '
        Me.ListBoxStatus.Location = New System.Drawing.Point(12, 32)
        Me.ListBoxStatus.Name = "ListBoxStatus"
        Me.ListBoxStatus.Size = New System.Drawing.Size(260, 95)
        Me.ListBoxStatus.TabIndex = 0
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Enabled = False
        Me.ButtonOK.Location = New System.Drawing.Point(116, 138)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(197, 138)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'FreigabeForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(284, 173)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.ListBoxStatus)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FreigabeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FastFinder-Freigabe"
        Me.ResumeLayout(False)
    End Sub
End Class
