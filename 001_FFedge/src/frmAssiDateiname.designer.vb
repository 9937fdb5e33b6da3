Partial Class frmAssiDateiname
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.rbLfdNr = New System.Windows.Forms.RadioButton
        Me.rbDatum = New System.Windows.Forms.RadioButton
        Me.rbTime = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbRange = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.nFrom = New System.Windows.Forms.NumericUpDown
        Me.nTo = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.ButtonVorschau = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.LabelFilename = New System.Windows.Forms.Label
        Me.LblÜberschrift = New System.Windows.Forms.Label
        Me.PrefixText = New System.Windows.Forms.Label
        Me.Prefix = New System.Windows.Forms.ComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrefixAnzahlStellen = New System.Windows.Forms.NumericUpDown
        Me.LfdNummerAnzahlStellen = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.PostfixAnzahlStellen = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Postfix = New System.Windows.Forms.ComboBox
        Me.PostfixText = New System.Windows.Forms.Label
        Me.ButtonListeErzeugen = New System.Windows.Forms.Button
        Me.cbDateinamenAssiSaveChanges = New System.Windows.Forms.CheckBox
        CType(Me.nFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrefixAnzahlStellen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LfdNummerAnzahlStellen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PostfixAnzahlStellen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rbLfdNr
        '
        Me.rbLfdNr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbLfdNr.Location = New System.Drawing.Point(8, 24)
        Me.rbLfdNr.Name = "rbLfdNr"
        Me.rbLfdNr.Size = New System.Drawing.Size(456, 24)
        Me.rbLfdNr.TabIndex = 0
        Me.rbLfdNr.Text = "über laufende Nummer"
        '
        'rbDatum
        '
        Me.rbDatum.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDatum.Location = New System.Drawing.Point(8, 245)
        Me.rbDatum.Name = "rbDatum"
        Me.rbDatum.Size = New System.Drawing.Size(256, 24)
        Me.rbDatum.TabIndex = 1
        Me.rbDatum.Text = "über Datum und eindeutige 3-stellige Nummer"
        '
        'rbTime
        '
        Me.rbTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbTime.Location = New System.Drawing.Point(8, 269)
        Me.rbTime.Name = "rbTime"
        Me.rbTime.Size = New System.Drawing.Size(256, 24)
        Me.rbTime.TabIndex = 2
        Me.rbTime.Text = "über Datum und Uhrzeit"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(35, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 23)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Lfd. Nr. im Bereich:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbRange
        '
        Me.cbRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRange.Items.AddRange(New Object() {"Benutzerdefiniert", "00.000.000 bis 09.999.999", "10.000.000 bis 19.999.999", "20.000.000 bis 29.999.999", "30.000.000 bis 39.999.999", "40.000.000 bis 49.999.999", "50.000.000 bis 59.999.999", "60.000.000 bis 69.999.999", "70.000.000 bis 79.999.999", "80.000.000 bis 89.999.999", "90.000.000 bis 99.999.999"})
        Me.cbRange.Location = New System.Drawing.Point(144, 132)
        Me.cbRange.MaxDropDownItems = 11
        Me.cbRange.Name = "cbRange"
        Me.cbRange.Size = New System.Drawing.Size(325, 21)
        Me.cbRange.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(29, 156)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(103, 23)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "von:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nFrom
        '
        Me.nFrom.Location = New System.Drawing.Point(144, 156)
        Me.nFrom.Maximum = New Decimal(New Integer() {-1530494977, 232830, 0, 0})
        Me.nFrom.Name = "nFrom"
        Me.nFrom.Size = New System.Drawing.Size(325, 20)
        Me.nFrom.TabIndex = 11
        Me.nFrom.ThousandsSeparator = True
        '
        'nTo
        '
        Me.nTo.Location = New System.Drawing.Point(144, 180)
        Me.nTo.Maximum = New Decimal(New Integer() {-1530494977, 232830, 0, 0})
        Me.nTo.Name = "nTo"
        Me.nTo.Size = New System.Drawing.Size(325, 20)
        Me.nTo.TabIndex = 12
        Me.nTo.ThousandsSeparator = True
        Me.nTo.Value = New Decimal(New Integer() {9999999, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(41, 180)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 23)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "bis:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonVorschau
        '
        Me.ButtonVorschau.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonVorschau.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonVorschau.Location = New System.Drawing.Point(8, 309)
        Me.ButtonVorschau.Name = "ButtonVorschau"
        Me.ButtonVorschau.Size = New System.Drawing.Size(75, 23)
        Me.ButtonVorschau.TabIndex = 3
        Me.ButtonVorschau.Text = "Vorschau"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(327, 341)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "OK"
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(407, 341)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "Abbrechen"
        '
        'LabelFilename
        '
        Me.LabelFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelFilename.Location = New System.Drawing.Point(88, 309)
        Me.LabelFilename.Name = "LabelFilename"
        Me.LabelFilename.Size = New System.Drawing.Size(384, 23)
        Me.LabelFilename.TabIndex = 22
        Me.LabelFilename.Text = "LabelFilename"
        Me.LabelFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblÜberschrift
        '
        Me.LblÜberschrift.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblÜberschrift.Location = New System.Drawing.Point(0, 0)
        Me.LblÜberschrift.Name = "LblÜberschrift"
        Me.LblÜberschrift.Size = New System.Drawing.Size(489, 16)
        Me.LblÜberschrift.TabIndex = 23
        Me.LblÜberschrift.Text = "Suche nach unbenutztem Dateinamen..."
        '
        'PrefixText
        '
        Me.PrefixText.Location = New System.Drawing.Point(29, 102)
        Me.PrefixText.Name = "PrefixText"
        Me.PrefixText.Size = New System.Drawing.Size(103, 22)
        Me.PrefixText.TabIndex = 25
        Me.PrefixText.Text = "Prefix:"
        Me.PrefixText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Prefix
        '
        Me.Prefix.Location = New System.Drawing.Point(144, 103)
        Me.Prefix.Name = "Prefix"
        Me.Prefix.Size = New System.Drawing.Size(244, 21)
        Me.Prefix.Sorted = True
        Me.Prefix.TabIndex = 9
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        Me.ToolTip1.ShowAlways = True
        '
        'PrefixAnzahlStellen
        '
        Me.PrefixAnzahlStellen.Location = New System.Drawing.Point(145, 74)
        Me.PrefixAnzahlStellen.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.PrefixAnzahlStellen.Name = "PrefixAnzahlStellen"
        Me.PrefixAnzahlStellen.Size = New System.Drawing.Size(100, 20)
        Me.PrefixAnzahlStellen.TabIndex = 6
        '
        'LfdNummerAnzahlStellen
        '
        Me.LfdNummerAnzahlStellen.Location = New System.Drawing.Point(256, 74)
        Me.LfdNummerAnzahlStellen.Maximum = New Decimal(New Integer() {18, 0, 0, 0})
        Me.LfdNummerAnzahlStellen.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.LfdNummerAnzahlStellen.Name = "LfdNummerAnzahlStellen"
        Me.LfdNummerAnzahlStellen.Size = New System.Drawing.Size(100, 20)
        Me.LfdNummerAnzahlStellen.TabIndex = 7
        Me.LfdNummerAnzahlStellen.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(26, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 20)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Anzahl Stellen:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PostfixAnzahlStellen
        '
        Me.PostfixAnzahlStellen.Location = New System.Drawing.Point(369, 74)
        Me.PostfixAnzahlStellen.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.PostfixAnzahlStellen.Name = "PostfixAnzahlStellen"
        Me.PostfixAnzahlStellen.Size = New System.Drawing.Size(100, 20)
        Me.PostfixAnzahlStellen.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(144, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 20)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Prefix"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(256, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 19)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Lfd. Nummer"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(369, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 20)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Postfix"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Postfix
        '
        Me.Postfix.Location = New System.Drawing.Point(144, 214)
        Me.Postfix.Name = "Postfix"
        Me.Postfix.Size = New System.Drawing.Size(325, 21)
        Me.Postfix.Sorted = True
        Me.Postfix.TabIndex = 34
        '
        'PostfixText
        '
        Me.PostfixText.Location = New System.Drawing.Point(32, 214)
        Me.PostfixText.Name = "PostfixText"
        Me.PostfixText.Size = New System.Drawing.Size(100, 22)
        Me.PostfixText.TabIndex = 35
        Me.PostfixText.Text = "Postfix:"
        Me.PostfixText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonListeErzeugen
        '
        Me.ButtonListeErzeugen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonListeErzeugen.Location = New System.Drawing.Point(394, 102)
        Me.ButtonListeErzeugen.Name = "ButtonListeErzeugen"
        Me.ButtonListeErzeugen.Size = New System.Drawing.Size(75, 23)
        Me.ButtonListeErzeugen.TabIndex = 36
        Me.ButtonListeErzeugen.Text = "Liste erzeugen"
        '
        'cbDateinamenAssiSaveChanges
        '
        Me.cbDateinamenAssiSaveChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDateinamenAssiSaveChanges.AutoSize = True
        Me.cbDateinamenAssiSaveChanges.Location = New System.Drawing.Point(171, 345)
        Me.cbDateinamenAssiSaveChanges.Name = "cbDateinamenAssiSaveChanges"
        Me.cbDateinamenAssiSaveChanges.Size = New System.Drawing.Size(150, 17)
        Me.cbDateinamenAssiSaveChanges.TabIndex = 37
        Me.cbDateinamenAssiSaveChanges.Text = "Einstellungen abspeichern"
        Me.cbDateinamenAssiSaveChanges.UseVisualStyleBackColor = True
        '
        'frmAssiDateiname
        '
        Me.AcceptButton = Me.Button2
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button3
        Me.ClientSize = New System.Drawing.Size(489, 371)
        Me.Controls.Add(Me.cbDateinamenAssiSaveChanges)
        Me.Controls.Add(Me.ButtonListeErzeugen)
        Me.Controls.Add(Me.Postfix)
        Me.Controls.Add(Me.PostfixText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PostfixAnzahlStellen)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LfdNummerAnzahlStellen)
        Me.Controls.Add(Me.PrefixAnzahlStellen)
        Me.Controls.Add(Me.Prefix)
        Me.Controls.Add(Me.PrefixText)
        Me.Controls.Add(Me.LblÜberschrift)
        Me.Controls.Add(Me.LabelFilename)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ButtonVorschau)
        Me.Controls.Add(Me.nTo)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.nFrom)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cbRange)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.rbTime)
        Me.Controls.Add(Me.rbDatum)
        Me.Controls.Add(Me.rbLfdNr)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAssiDateiname"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Assistent für Dateiname"
        CType(Me.nFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrefixAnzahlStellen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LfdNummerAnzahlStellen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PostfixAnzahlStellen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents rbLfdNr As System.Windows.Forms.RadioButton
    Private WithEvents ButtonVorschau As System.Windows.Forms.Button
    Private WithEvents Button2 As System.Windows.Forms.Button
    Private WithEvents Button3 As System.Windows.Forms.Button
    Private WithEvents LabelFilename As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents rbDatum As System.Windows.Forms.RadioButton
    Private WithEvents rbTime As System.Windows.Forms.RadioButton
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents nFrom As System.Windows.Forms.NumericUpDown
    Private WithEvents nTo As System.Windows.Forms.NumericUpDown
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents cbRange As System.Windows.Forms.ComboBox
    Private WithEvents LblÜberschrift As System.Windows.Forms.Label
    Private WithEvents PrefixText As System.Windows.Forms.Label
    Private WithEvents Prefix As System.Windows.Forms.ComboBox
    Private WithEvents PrefixAnzahlStellen As System.Windows.Forms.NumericUpDown
    Private WithEvents LfdNummerAnzahlStellen As System.Windows.Forms.NumericUpDown
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents PostfixAnzahlStellen As System.Windows.Forms.NumericUpDown
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Postfix As System.Windows.Forms.ComboBox
    Private WithEvents PostfixText As System.Windows.Forms.Label
    Private WithEvents ButtonListeErzeugen As System.Windows.Forms.Button
    Private WithEvents cbDateinamenAssiSaveChanges As System.Windows.Forms.CheckBox
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
