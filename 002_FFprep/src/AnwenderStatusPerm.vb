' The row is a UserControl with a status label and three radio buttons. Each button carries its
' DeletePermission value in its Tag. The Permission setter checks the button whose Tag matches the
' value. The shared CheckedChanged handler compares the checked button's Tag with the stored value
' and raises PermissionChanged only when they differ.
Imports FastFinderCommons
Imports FastFinderCommons.Configuration

''' <summary>
''' Eine Zeile der Löschberechtigungen im Konfigurationsdialog: links das Status-Symbol mit seiner
''' Bezeichnung, rechts je ein Optionsfeld für die Spalten "Nein", "in DB" und "im Verz.".
''' </summary>
Public Class AnwenderStatusPerm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Nur bei einer Änderung durch den Benutzer, nicht beim Setzen von Permission.</summary>
    Public Event PermissionChanged(ByVal Sender As AnwenderStatusPerm)

    Friend WithEvents StatusLabel2 As FastFinderCommons.StatusLabel
    Private WithEvents RadioButtonNein As System.Windows.Forms.RadioButton
    Private WithEvents RadioButtonDB As System.Windows.Forms.RadioButton
    Private WithEvents RadioButtonVerz As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Disabled matches RadioButtonNein, which starts checked.
    ''' </summary>
    Private _Permission As DeletePermission = DeletePermission.Disabled

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.StatusLabel2 = New FastFinderCommons.StatusLabel
        Me.RadioButtonNein = NewRadioButton("RadioButtonNein", 150, DeletePermission.Disabled)
        Me.RadioButtonNein.Checked = True
        Me.RadioButtonDB = NewRadioButton("RadioButtonDB", 190, DeletePermission.Database)
        Me.RadioButtonVerz = NewRadioButton("RadioButtonVerz", 230, DeletePermission.DatabaseAndFile)
        Me.SuspendLayout()
        '
        'StatusLabel2
        '
        Me.StatusLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel2.Config = Nothing
        Me.StatusLabel2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabel2.Location = New System.Drawing.Point(0, 0)
        Me.StatusLabel2.Name = "StatusLabel2"
        Me.StatusLabel2.Size = New System.Drawing.Size(146, 16)
        Me.StatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.StatusLabel2.TextDistance = 7
        Me.StatusLabel2.UseDescription = True
        '
        'AnwenderStatusPerm
        '
        Me.Controls.Add(Me.RadioButtonVerz)
        Me.Controls.Add(Me.RadioButtonDB)
        Me.Controls.Add(Me.RadioButtonNein)
        Me.Controls.Add(Me.StatusLabel2)
        Me.Name = "AnwenderStatusPerm"
        Me.Size = New System.Drawing.Size(262, 16)
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>Das Optionsfeld einer Spalte: rechts verankert, für den Wert Tag.</summary>
    Private Shared Function NewRadioButton(ByVal Name As String, ByVal X As Integer, ByVal Tag As DeletePermission) As System.Windows.Forms.RadioButton
        ' The Tag is what both the Permission setter and the CheckedChanged handler compare
        ' against.
        Return New System.Windows.Forms.RadioButton With {.Name = Name, .Tag = Tag, .Location = New System.Drawing.Point(X, 0), .Size = New System.Drawing.Size(16, 16),
                                                          .Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right}
    End Function

    ''' <summary>Der Dokumentstatus (0 bis 5), dessen Symbol und Bezeichnung die Zeile zeigt.</summary>
    Public Property Status() As Integer
        Get
            Return StatusLabel2.Status
        End Get
        Set(ByVal value As Integer)
            StatusLabel2.Status = value
            ' The image index equals the status number, so the label's image list must be in
            ' status order.
            StatusLabel2.ImageIndex = value
        End Set
    End Property

    Public Property Permission() As DeletePermission
        Get
            Return _Permission
        End Get
        Set(ByVal value As DeletePermission)
            ' The field is stored before the loop. When the loop checks a button, the handler then
            ' finds the Tag equal to _Permission and stays silent.
            _Permission = value
            For Each rb As System.Windows.Forms.RadioButton In New System.Windows.Forms.RadioButton() {RadioButtonNein, RadioButtonDB, RadioButtonVerz}
                rb.Checked = (rb.Tag = value)
            Next
        End Set
    End Property

    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonNein.CheckedChanged, RadioButtonDB.CheckedChanged, RadioButtonVerz.CheckedChanged
        ' The handler runs both for the button that loses its check and for the one that gains it.
        ' Only the checked one passes the test below.
        Dim rb As System.Windows.Forms.RadioButton = sender
        ' Beim Setzen von Permission stimmt der Wert schon, daher meldet nur ein Klick eine Änderung.
        If rb.Checked AndAlso _Permission <> rb.Tag Then
            _Permission = rb.Tag
            RaiseEvent PermissionChanged(Me)
        End If
    End Sub
End Class
