Partial Class SchriftkopfForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private WithEvents chbAlwaysBox As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents rdbAendZeile As System.Windows.Forms.RadioButton
    Private WithEvents rdbGesamt As System.Windows.Forms.RadioButton
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Private WithEvents lblHintergrundblatt As System.Windows.Forms.Label
    Private WithEvents lblVorlage As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents cbTabelle As System.Windows.Forms.ComboBox
    Private WithEvents nupAnzahlRevisionen As System.Windows.Forms.NumericUpDown
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents TBVersatzY As System.Windows.Forms.TextBox
    Private WithEvents TBVersatzX As System.Windows.Forms.TextBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ChBFromDraft As System.Windows.Forms.CheckBox
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.chbAlwaysBox = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TBVersatzY = New System.Windows.Forms.TextBox
        Me.TBVersatzX = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbTabelle = New System.Windows.Forms.ComboBox
        Me.lblVorlage = New System.Windows.Forms.Label
        Me.lblHintergrundblatt = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ChBFromDraft = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.nupAnzahlRevisionen = New System.Windows.Forms.NumericUpDown
        Me.rdbAendZeile = New System.Windows.Forms.RadioButton
        Me.rdbGesamt = New System.Windows.Forms.RadioButton
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nupAnzahlRevisionen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chbAlwaysBox
        '
        Me.chbAlwaysBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chbAlwaysBox.Checked = True
        Me.chbAlwaysBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAlwaysBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chbAlwaysBox.Location = New System.Drawing.Point(16, 232)
        Me.chbAlwaysBox.Name = "chbAlwaysBox"
        Me.chbAlwaysBox.Size = New System.Drawing.Size(344, 24)
        Me.chbAlwaysBox.TabIndex = 16
        Me.chbAlwaysBox.Text = "auch leere Textboxen erstellen"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TBVersatzY)
        Me.GroupBox2.Controls.Add(Me.TBVersatzX)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.cbTabelle)
        Me.GroupBox2.Controls.Add(Me.lblVorlage)
        Me.GroupBox2.Controls.Add(Me.lblHintergrundblatt)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(378, 128)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Schriftkopftabelle"
        '
        'TBVersatzY
        '
        Me.TBVersatzY.Location = New System.Drawing.Point(250, 98)
        Me.TBVersatzY.Name = "TBVersatzY"
        Me.TBVersatzY.Size = New System.Drawing.Size(120, 20)
        Me.TBVersatzY.TabIndex = 27
        '
        'TBVersatzX
        '
        Me.TBVersatzX.Location = New System.Drawing.Point(96, 98)
        Me.TBVersatzX.Name = "TBVersatzX"
        Me.TBVersatzX.Size = New System.Drawing.Size(120, 20)
        Me.TBVersatzX.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(229, 100)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 18)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Y:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(74, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 18)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "X:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 18)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Versatz:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbTabelle
        '
        Me.cbTabelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbTabelle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTabelle.Location = New System.Drawing.Point(8, 72)
        Me.cbTabelle.Name = "cbTabelle"
        Me.cbTabelle.Size = New System.Drawing.Size(362, 21)
        Me.cbTabelle.TabIndex = 0
        '
        'lblVorlage
        '
        Me.lblVorlage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVorlage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVorlage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVorlage.Location = New System.Drawing.Point(96, 16)
        Me.lblVorlage.Name = "lblVorlage"
        Me.lblVorlage.Size = New System.Drawing.Size(274, 18)
        Me.lblVorlage.TabIndex = 19
        Me.lblVorlage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHintergrundblatt
        '
        Me.lblHintergrundblatt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHintergrundblatt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHintergrundblatt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHintergrundblatt.Location = New System.Drawing.Point(96, 40)
        Me.lblHintergrundblatt.Name = "lblHintergrundblatt"
        Me.lblHintergrundblatt.Size = New System.Drawing.Size(274, 18)
        Me.lblHintergrundblatt.TabIndex = 20
        Me.lblHintergrundblatt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 18)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Hintergrundblatt:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 18)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Vorlage:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ChBFromDraft)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.nupAnzahlRevisionen)
        Me.GroupBox1.Controls.Add(Me.rdbAendZeile)
        Me.GroupBox1.Controls.Add(Me.rdbGesamt)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(378, 96)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Revisionen"
        '
        'ChBFromDraft
        '
        Me.ChBFromDraft.Location = New System.Drawing.Point(8, 64)
        Me.ChBFromDraft.Name = "ChBFromDraft"
        Me.ChBFromDraft.Size = New System.Drawing.Size(360, 24)
        Me.ChBFromDraft.TabIndex = 25
        Me.ChBFromDraft.Text = "Informationen aus Draft anstatt aus erstem platzierten  Model "
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(280, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Revisionen"
        '
        'nupAnzahlRevisionen
        '
        Me.nupAnzahlRevisionen.Location = New System.Drawing.Point(226, 19)
        Me.nupAnzahlRevisionen.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.nupAnzahlRevisionen.Name = "nupAnzahlRevisionen"
        Me.nupAnzahlRevisionen.Size = New System.Drawing.Size(48, 20)
        Me.nupAnzahlRevisionen.TabIndex = 23
        Me.nupAnzahlRevisionen.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'rdbAendZeile
        '
        Me.rdbAendZeile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbAendZeile.Location = New System.Drawing.Point(8, 40)
        Me.rdbAendZeile.Name = "rdbAendZeile"
        Me.rdbAendZeile.Size = New System.Drawing.Size(237, 18)
        Me.rdbAendZeile.TabIndex = 1
        Me.rdbAendZeile.Text = "Nur Änderungszeile der höchsten Revision"
        '
        'rdbGesamt
        '
        Me.rdbGesamt.Checked = True
        Me.rdbGesamt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbGesamt.Location = New System.Drawing.Point(8, 18)
        Me.rdbGesamt.Name = "rdbGesamt"
        Me.rdbGesamt.Size = New System.Drawing.Size(216, 18)
        Me.rdbGesamt.TabIndex = 0
        Me.rdbGesamt.TabStop = True
        Me.rdbGesamt.Text = "Gesamter Schriftkopf aber nur die letzten"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonOK.Location = New System.Drawing.Point(218, 260)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(80, 23)
        Me.ButtonOK.TabIndex = 21
        Me.ButtonOK.Text = "Erstellen"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonCancel.Location = New System.Drawing.Point(306, 260)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 23)
        Me.ButtonCancel.TabIndex = 22
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 1
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 1000
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        '
        'SchriftkopfForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(394, 288)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.chbAlwaysBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SchriftkopfForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schriftkopf"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.nupAnzahlRevisionen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
