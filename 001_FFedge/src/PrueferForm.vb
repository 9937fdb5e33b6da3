Imports FastFinderCommons.Configuration

''' <summary>
''' Dialog of the review command: the user picks the reviewer the document goes to, or the first
''' entry "an Bearbeiter zurückgeben". The reviewers offered are the users of group Prüfer and up
''' in the settings; any other name may be typed. UserName is the user name without its domain.
''' </summary>
Friend Class PrueferForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        ComboBoxPruefer.Items.Add("an Bearbeiter zurückgeben")
        Try
            If Data.IsDataAvailable(False) Then
                Dim Users As New ConfigClass
                Users.Load(Data.Connection, Nothing)
                Dim Names As New List(Of String)
                For Each Login As String In Users.LoadedUsers()
                    If Login <> ConfigClass.GlobalUser AndAlso Users.AsInteger(ConfigItem.CurrentUserGroup, Login) >= UserGroup.Pruefer Then
                        Dim Name As String = Login.Substring(Login.LastIndexOf("\") + 1)
                        If Not Names.Contains(Name) Then Names.Add(Name)
                    End If
                Next
                Names.Sort()
                ComboBoxPruefer.Items.AddRange(Names.ToArray)
            End If
        Catch ex As Exception
            ' Without the user list a name can still be typed.
            Debug.WriteLine("PrueferForm: " & ex.Message)
        End Try
    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return ComboBoxPruefer.Text.Trim
        End Get
    End Property

    Private Sub ComboBoxPruefer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxPruefer.TextChanged
        ButtonOK.Enabled = (UserName <> "")
    End Sub

    Private WithEvents LabelPruefer As System.Windows.Forms.Label
    Private WithEvents ComboBoxPruefer As System.Windows.Forms.ComboBox
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.LabelPruefer = New System.Windows.Forms.Label
        Me.ComboBoxPruefer = New System.Windows.Forms.ComboBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelPruefer
        '
        Me.LabelPruefer.Location = New System.Drawing.Point(12, 9)
        Me.LabelPruefer.Name = "LabelPruefer"
        Me.LabelPruefer.Size = New System.Drawing.Size(260, 20)
        Me.LabelPruefer.Text = "Zur Prüfung geben an:"
        '
        'ComboBoxPruefer
        '
        Me.ComboBoxPruefer.Location = New System.Drawing.Point(12, 32)
        Me.ComboBoxPruefer.Name = "ComboBoxPruefer"
        Me.ComboBoxPruefer.Size = New System.Drawing.Size(260, 21)
        Me.ComboBoxPruefer.TabIndex = 0
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Enabled = False
        Me.ButtonOK.Location = New System.Drawing.Point(116, 68)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(197, 68)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'PrueferForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(284, 103)
        Me.Controls.Add(Me.LabelPruefer)
        Me.Controls.Add(Me.ComboBoxPruefer)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrueferForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Prüfung"
        Me.ResumeLayout(False)
    End Sub
End Class
