''' <summary>
''' Fragt den Windows-Anmeldenamen eines neuen FastFinder-Benutzers ab, als Domäne und Benutzername.
''' Zur Auswahl stehen die Domänen der schon eingetragenen Benutzer und der Server selbst (lokale Konten).
''' </summary>
Public Class AddUserForm
    Inherits System.Windows.Forms.Form

    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents ComboBoxDomain As System.Windows.Forms.ComboBox
    Private WithEvents TextBoxName As System.Windows.Forms.TextBox
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' An empty string means no server entry is added to the domain list.
    ''' </summary>
    Private _ServerName As String = ""
    ''' <summary>
    ''' This may be set to Nothing, and FillDomains then adds only the server.
    ''' </summary>
    Private _Domains As New ArrayList()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxDomain = New System.Windows.Forms.ComboBox
        Me.TextBoxName = New System.Windows.Forms.TextBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.Text = "Domäne:"
        '
        'ComboBoxDomain
        '
        Me.ComboBoxDomain.Location = New System.Drawing.Point(104, 8)
        Me.ComboBoxDomain.Name = "ComboBoxDomain"
        Me.ComboBoxDomain.Size = New System.Drawing.Size(200, 21)
        Me.ComboBoxDomain.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.Text = "Benutzername:"
        '
        'TextBoxName
        '
        Me.TextBoxName.Location = New System.Drawing.Point(104, 36)
        Me.TextBoxName.Name = "TextBoxName"
        Me.TextBoxName.Size = New System.Drawing.Size(200, 20)
        Me.TextBoxName.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Enabled = False
        Me.ButtonOK.Location = New System.Drawing.Point(148, 68)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(229, 68)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'AddUserForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(312, 99)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBoxDomain)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddUserForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Benutzer hinzufügen"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>Der SQL-Server; sein Name steht als Domäne seiner lokalen Konten zur Wahl.</summary>
    Public Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
            FillDomains()
        End Set
    End Property

    ''' <summary>Die Domänen der schon eingetragenen Benutzer.</summary>
    Public Property Domains() As ArrayList
        Get
            Return _Domains
        End Get
        Set(ByVal value As ArrayList)
            _Domains = value
            FillDomains()
        End Set
    End Property

    ''' <summary>Der Anmeldename "Domäne\Benutzer"; beim Setzen wird er am letzten "\" geteilt.</summary>
    Public Property UserName() As String
        Get
            ' When the domain is blank, only the bare name is returned, without a backslash.
            If ComboBoxDomain.Text.Trim() = "" Then Return TextBoxName.Text.Trim()
            Return ComboBoxDomain.Text.Trim() & "\" & TextBoxName.Text.Trim()
        End Get
        Set(ByVal value As String)
            Dim spl As Integer = value.LastIndexOf("\")
            ComboBoxDomain.Text = value.Substring(0, spl + 1).TrimEnd("\"c)
            TextBoxName.Text = value.Substring(spl + 1)
        End Set
    End Property

    ''' <summary>
    ''' Both setters call this, so ServerName and Domains can be set in either order. The typed text
    ''' is saved before the items are cleared and put back afterwards. The server name is added
    ''' last, and only if it is not already one of the domains.
    ''' </summary>
    Private Sub FillDomains()
        Dim text As String = ComboBoxDomain.Text
        ComboBoxDomain.Items.Clear()
        If Not _Domains Is Nothing Then
            For Each Domain As String In _Domains
                ComboBoxDomain.Items.Add(Domain)
            Next
        End If
        If _ServerName <> "" AndAlso Not ComboBoxDomain.Items.Contains(_ServerName) Then
            ComboBoxDomain.Items.Add(_ServerName)
        End If
        ComboBoxDomain.Text = text
    End Sub

    Private Sub TextBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged
        ' Only the name is required, so a blank domain is accepted.
        ButtonOK.Enabled = TextBoxName.Text.Trim() <> ""
    End Sub
End Class
