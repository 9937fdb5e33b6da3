Partial Class MetadatenForm
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form-Designer generierter Code "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonModelToDraft = New System.Windows.Forms.Button
        Me.OpenZusDoku = New System.Windows.Forms.OpenFileDialog
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.bBenDefCommit = New System.Windows.Forms.Button
        Me.bBenDefRemove = New System.Windows.Forms.Button
        Me.cbBenDefType = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.tbBenDefName = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cbBenDefValue = New FastFinderCommons.AutoCompleteCombobox
        Me.LVBenDef = New System.Windows.Forms.ListView
        Me.BenDefName = New System.Windows.Forms.ColumnHeader
        Me.BenDefWert = New System.Windows.Forms.ColumnHeader
        Me.Typ = New System.Windows.Forms.ColumnHeader
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.BtnOeffnen = New System.Windows.Forms.Button
        Me.BtnEntfernen = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.lvZusDoku = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.tbHWG = New System.Windows.Forms.TextBox
        Me.tbHWF = New System.Windows.Forms.TextBox
        Me.tbHWE = New System.Windows.Forms.TextBox
        Me.tbHWD = New System.Windows.Forms.TextBox
        Me.tbHWC = New System.Windows.Forms.TextBox
        Me.tbHWB = New System.Windows.Forms.TextBox
        Me.tbHWA = New System.Windows.Forms.TextBox
        Me.lblAliasG = New System.Windows.Forms.Label
        Me.lblAliasF = New System.Windows.Forms.Label
        Me.lblAliasE = New System.Windows.Forms.Label
        Me.lblAliasD = New System.Windows.Forms.Label
        Me.lblAliasC = New System.Windows.Forms.Label
        Me.lblAliasB = New System.Windows.Forms.Label
        Me.lblAliasA = New System.Windows.Forms.Label
        Me.cbAliasG = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasF = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasE = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasD = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasC = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasB = New FastFinderCommons.AutoCompleteCombobox
        Me.cbAliasA = New FastFinderCommons.AutoCompleteCombobox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.BtnKategorisieren = New System.Windows.Forms.Button
        Me.Anmerkungen = New System.Windows.Forms.TextBox
        Me.lblKommentar = New System.Windows.Forms.Label
        Me.lblSchluesselwoerter = New System.Windows.Forms.Label
        Me.lblKategorie = New System.Windows.Forms.Label
        Me.lblManager = New System.Windows.Forms.Label
        Me.lblFirma = New System.Windows.Forms.Label
        Me.lblAutor = New System.Windows.Forms.Label
        Me.lblTitel = New System.Windows.Forms.Label
        Me.lblThema = New System.Windows.Forms.Label
        Me.Kategorie = New FastFinderCommons.AutoCompleteCombobox
        Me.Firma = New FastFinderCommons.AutoCompleteCombobox
        Me.Manager = New FastFinderCommons.AutoCompleteCombobox
        Me.Autor = New FastFinderCommons.AutoCompleteCombobox
        Me.Thema = New FastFinderCommons.AutoCompleteCombobox
        Me.Titel = New FastFinderCommons.AutoCompleteCombobox
        Me.Schlüsselwörter = New FFedge.MultiComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.ErstelltDatumOriginal = New System.Windows.Forms.TextBox
        Me.ErstelltNameOriginal = New System.Windows.Forms.TextBox
        Me.Gewicht = New System.Windows.Forms.TextBox
        Me.lblErstelltAm = New System.Windows.Forms.Label
        Me.lblErstelltVon = New System.Windows.Forms.Label
        Me.Benennung3 = New FastFinderCommons.AutoCompleteCombobox
        Me.Benennung2 = New FastFinderCommons.AutoCompleteCombobox
        Me.Benennung1 = New FastFinderCommons.AutoCompleteCombobox
        Me.lblBenennung3 = New System.Windows.Forms.Label
        Me.lblBenennung2 = New System.Windows.Forms.Label
        Me.lblBenennung1 = New System.Windows.Forms.Label
        Me.lblGewicht = New System.Windows.Forms.Label
        Me.lblMaterial = New System.Windows.Forms.Label
        Me.lblProjekt = New System.Windows.Forms.Label
        Me.Material = New FastFinderCommons.AutoCompleteCombobox
        Me.Projekt = New FastFinderCommons.AutoCompleteCombobox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.RevBez = New System.Windows.Forms.TextBox
        Me.RevText = New System.Windows.Forms.TextBox
        Me.ANr = New System.Windows.Forms.TextBox
        Me.DokuBez = New System.Windows.Forms.TextBox
        Me.lblRevision = New System.Windows.Forms.Label
        Me.LabelRevInfo = New System.Windows.Forms.Label
        Me.lblRevisionsbeschreibung = New System.Windows.Forms.Label
        Me.ButtonANrFromFile = New System.Windows.Forms.Button
        Me.lblArtikelnummer = New System.Windows.Forms.Label
        Me.ButtonDokuBezFromFile = New System.Windows.Forms.Button
        Me.lblDokuBez = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage8.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonOK.Location = New System.Drawing.Point(376, 411)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(80, 23)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonCancel.Location = New System.Drawing.Point(464, 411)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'ButtonModelToDraft
        '
        Me.ButtonModelToDraft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonModelToDraft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonModelToDraft.Location = New System.Drawing.Point(8, 411)
        Me.ButtonModelToDraft.Name = "ButtonModelToDraft"
        Me.ButtonModelToDraft.Size = New System.Drawing.Size(152, 23)
        Me.ButtonModelToDraft.TabIndex = 3
        Me.ButtonModelToDraft.Text = "Von Modell übernehmen..."
        '
        'OpenZusDoku
        '
        Me.OpenZusDoku.AddExtension = False
        Me.OpenZusDoku.Filter = "Alle Dateien|*.*"
        Me.OpenZusDoku.Multiselect = True
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Dateiname"
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Pfad- und Dateiname"
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage8.Controls.Add(Me.bBenDefCommit)
        Me.TabPage8.Controls.Add(Me.bBenDefRemove)
        Me.TabPage8.Controls.Add(Me.cbBenDefType)
        Me.TabPage8.Controls.Add(Me.Label16)
        Me.TabPage8.Controls.Add(Me.Label15)
        Me.TabPage8.Controls.Add(Me.tbBenDefName)
        Me.TabPage8.Controls.Add(Me.Label14)
        Me.TabPage8.Controls.Add(Me.cbBenDefValue)
        Me.TabPage8.Controls.Add(Me.LVBenDef)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(528, 369)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Benutzerdef."
        '
        'bBenDefCommit
        '
        Me.bBenDefCommit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bBenDefCommit.Location = New System.Drawing.Point(432, 160)
        Me.bBenDefCommit.Name = "bBenDefCommit"
        Me.bBenDefCommit.Size = New System.Drawing.Size(88, 23)
        Me.bBenDefCommit.TabIndex = 125
        Me.bBenDefCommit.Text = "Button5"
        '
        'bBenDefRemove
        '
        Me.bBenDefRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bBenDefRemove.Location = New System.Drawing.Point(336, 160)
        Me.bBenDefRemove.Name = "bBenDefRemove"
        Me.bBenDefRemove.Size = New System.Drawing.Size(88, 23)
        Me.bBenDefRemove.TabIndex = 124
        Me.bBenDefRemove.Text = "Entfernen"
        '
        'cbBenDefType
        '
        Me.cbBenDefType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbBenDefType.Location = New System.Drawing.Point(336, 120)
        Me.cbBenDefType.Name = "cbBenDefType"
        Me.cbBenDefType.Size = New System.Drawing.Size(184, 21)
        Me.cbBenDefType.TabIndex = 123
        Me.cbBenDefType.Text = "ComboBox1"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.Location = New System.Drawing.Point(336, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(128, 16)
        Me.Label16.TabIndex = 122
        Me.Label16.Text = "Typ:"
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.Location = New System.Drawing.Point(336, 56)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(128, 16)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Wert:"
        '
        'tbBenDefName
        '
        Me.tbBenDefName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbBenDefName.Location = New System.Drawing.Point(336, 24)
        Me.tbBenDefName.Name = "tbBenDefName"
        Me.tbBenDefName.Size = New System.Drawing.Size(184, 20)
        Me.tbBenDefName.TabIndex = 3
        Me.tbBenDefName.Text = "TextBox1"
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.Location = New System.Drawing.Point(336, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(128, 16)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Name:"
        '
        'cbBenDefValue
        '
        Me.cbBenDefValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbBenDefValue.CaseSensitive = True
        Me.cbBenDefValue.Location = New System.Drawing.Point(336, 72)
        Me.cbBenDefValue.Name = "cbBenDefValue"
        Me.cbBenDefValue.Size = New System.Drawing.Size(184, 21)
        Me.cbBenDefValue.Sorted = True
        Me.cbBenDefValue.TabIndex = 121
        Me.cbBenDefValue.Text = "AutoCompleteCombobox1"
        '
        'LVBenDef
        '
        Me.LVBenDef.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVBenDef.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BenDefName, Me.BenDefWert, Me.Typ})
        Me.LVBenDef.FullRowSelect = True
        Me.LVBenDef.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LVBenDef.HideSelection = False
        Me.LVBenDef.Location = New System.Drawing.Point(8, 8)
        Me.LVBenDef.MultiSelect = False
        Me.LVBenDef.Name = "LVBenDef"
        Me.LVBenDef.Size = New System.Drawing.Size(320, 355)
        Me.LVBenDef.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.LVBenDef.TabIndex = 1
        Me.LVBenDef.UseCompatibleStateImageBehavior = False
        Me.LVBenDef.View = System.Windows.Forms.View.Details
        '
        'BenDefName
        '
        Me.BenDefName.Text = "Name"
        '
        'BenDefWert
        '
        Me.BenDefWert.Text = "Wert"
        Me.BenDefWert.Width = 180
        '
        'Typ
        '
        Me.Typ.Text = "Typ"
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.BtnOeffnen)
        Me.TabPage7.Controls.Add(Me.BtnEntfernen)
        Me.TabPage7.Controls.Add(Me.Button1)
        Me.TabPage7.Controls.Add(Me.lvZusDoku)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(528, 369)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Zus. Dokumente"
        '
        'BtnOeffnen
        '
        Me.BtnOeffnen.Enabled = False
        Me.BtnOeffnen.Location = New System.Drawing.Point(8, 72)
        Me.BtnOeffnen.Name = "BtnOeffnen"
        Me.BtnOeffnen.Size = New System.Drawing.Size(96, 23)
        Me.BtnOeffnen.TabIndex = 3
        Me.BtnOeffnen.Text = "Öffnen"
        '
        'BtnEntfernen
        '
        Me.BtnEntfernen.Enabled = False
        Me.BtnEntfernen.Location = New System.Drawing.Point(8, 40)
        Me.BtnEntfernen.Name = "BtnEntfernen"
        Me.BtnEntfernen.Size = New System.Drawing.Size(96, 23)
        Me.BtnEntfernen.TabIndex = 2
        Me.BtnEntfernen.Text = "Entfernen"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Hinzufügen..."
        '
        'lvZusDoku
        '
        Me.lvZusDoku.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvZusDoku.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvZusDoku.FullRowSelect = True
        Me.lvZusDoku.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvZusDoku.HideSelection = False
        Me.lvZusDoku.Location = New System.Drawing.Point(112, 8)
        Me.lvZusDoku.Name = "lvZusDoku"
        Me.lvZusDoku.Size = New System.Drawing.Size(408, 355)
        Me.lvZusDoku.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvZusDoku.TabIndex = 0
        Me.lvZusDoku.UseCompatibleStateImageBehavior = False
        Me.lvZusDoku.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Dateiname"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Pfad- und Dateiname"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Controls.Add(Me.Button4)
        Me.TabPage6.Controls.Add(Me.Label13)
        Me.TabPage6.Controls.Add(Me.Label12)
        Me.TabPage6.Controls.Add(Me.tbHWG)
        Me.TabPage6.Controls.Add(Me.tbHWF)
        Me.TabPage6.Controls.Add(Me.tbHWE)
        Me.TabPage6.Controls.Add(Me.tbHWD)
        Me.TabPage6.Controls.Add(Me.tbHWC)
        Me.TabPage6.Controls.Add(Me.tbHWB)
        Me.TabPage6.Controls.Add(Me.tbHWA)
        Me.TabPage6.Controls.Add(Me.lblAliasG)
        Me.TabPage6.Controls.Add(Me.lblAliasF)
        Me.TabPage6.Controls.Add(Me.lblAliasE)
        Me.TabPage6.Controls.Add(Me.lblAliasD)
        Me.TabPage6.Controls.Add(Me.lblAliasC)
        Me.TabPage6.Controls.Add(Me.lblAliasB)
        Me.TabPage6.Controls.Add(Me.lblAliasA)
        Me.TabPage6.Controls.Add(Me.cbAliasG)
        Me.TabPage6.Controls.Add(Me.cbAliasF)
        Me.TabPage6.Controls.Add(Me.cbAliasE)
        Me.TabPage6.Controls.Add(Me.cbAliasD)
        Me.TabPage6.Controls.Add(Me.cbAliasC)
        Me.TabPage6.Controls.Add(Me.cbAliasB)
        Me.TabPage6.Controls.Add(Me.cbAliasA)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(528, 369)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Hauptwerte"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(63, 323)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(152, 23)
        Me.Button4.TabIndex = 143
        Me.Button4.Text = "aus Kategorisierung"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(394, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 16)
        Me.Label13.TabIndex = 142
        Me.Label13.Text = "Werte"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(60, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 16)
        Me.Label12.TabIndex = 141
        Me.Label12.Text = "Bezeichnung/Alias"
        '
        'tbHWG
        '
        Me.tbHWG.Location = New System.Drawing.Point(394, 286)
        Me.tbHWG.Name = "tbHWG"
        Me.tbHWG.Size = New System.Drawing.Size(96, 20)
        Me.tbHWG.TabIndex = 140
        Me.tbHWG.Text = "TextBox7"
        '
        'tbHWF
        '
        Me.tbHWF.Location = New System.Drawing.Point(394, 246)
        Me.tbHWF.Name = "tbHWF"
        Me.tbHWF.Size = New System.Drawing.Size(96, 20)
        Me.tbHWF.TabIndex = 137
        Me.tbHWF.Text = "TextBox6"
        '
        'tbHWE
        '
        Me.tbHWE.Location = New System.Drawing.Point(394, 207)
        Me.tbHWE.Name = "tbHWE"
        Me.tbHWE.Size = New System.Drawing.Size(96, 20)
        Me.tbHWE.TabIndex = 134
        Me.tbHWE.Text = "TextBox5"
        '
        'tbHWD
        '
        Me.tbHWD.Location = New System.Drawing.Point(394, 168)
        Me.tbHWD.Name = "tbHWD"
        Me.tbHWD.Size = New System.Drawing.Size(96, 20)
        Me.tbHWD.TabIndex = 131
        Me.tbHWD.Text = "TextBox4"
        '
        'tbHWC
        '
        Me.tbHWC.Location = New System.Drawing.Point(394, 130)
        Me.tbHWC.Name = "tbHWC"
        Me.tbHWC.Size = New System.Drawing.Size(96, 20)
        Me.tbHWC.TabIndex = 128
        Me.tbHWC.Text = "TextBox3"
        '
        'tbHWB
        '
        Me.tbHWB.Location = New System.Drawing.Point(394, 88)
        Me.tbHWB.Name = "tbHWB"
        Me.tbHWB.Size = New System.Drawing.Size(96, 20)
        Me.tbHWB.TabIndex = 125
        Me.tbHWB.Text = "TextBox2"
        '
        'tbHWA
        '
        Me.tbHWA.Location = New System.Drawing.Point(394, 48)
        Me.tbHWA.Name = "tbHWA"
        Me.tbHWA.Size = New System.Drawing.Size(96, 20)
        Me.tbHWA.TabIndex = 122
        Me.tbHWA.Text = "TextBox1"
        '
        'lblAliasG
        '
        Me.lblAliasG.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasG.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasG.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasG.Location = New System.Drawing.Point(31, 286)
        Me.lblAliasG.Name = "lblAliasG"
        Me.lblAliasG.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasG.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasG.TabIndex = 139
        Me.lblAliasG.Text = "G:"
        Me.lblAliasG.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasF
        '
        Me.lblAliasF.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasF.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasF.Location = New System.Drawing.Point(31, 246)
        Me.lblAliasF.Name = "lblAliasF"
        Me.lblAliasF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasF.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasF.TabIndex = 136
        Me.lblAliasF.Text = "F:"
        Me.lblAliasF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasE
        '
        Me.lblAliasE.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasE.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasE.Location = New System.Drawing.Point(31, 207)
        Me.lblAliasE.Name = "lblAliasE"
        Me.lblAliasE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasE.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasE.TabIndex = 133
        Me.lblAliasE.Text = "E:"
        Me.lblAliasE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasD
        '
        Me.lblAliasD.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasD.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasD.Location = New System.Drawing.Point(31, 168)
        Me.lblAliasD.Name = "lblAliasD"
        Me.lblAliasD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasD.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasD.TabIndex = 130
        Me.lblAliasD.Text = "D:"
        Me.lblAliasD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasC
        '
        Me.lblAliasC.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasC.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasC.Location = New System.Drawing.Point(31, 130)
        Me.lblAliasC.Name = "lblAliasC"
        Me.lblAliasC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasC.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasC.TabIndex = 127
        Me.lblAliasC.Text = "C:"
        Me.lblAliasC.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasB
        '
        Me.lblAliasB.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasB.Location = New System.Drawing.Point(31, 88)
        Me.lblAliasB.Name = "lblAliasB"
        Me.lblAliasB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasB.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasB.TabIndex = 124
        Me.lblAliasB.Text = "B:"
        Me.lblAliasB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAliasA
        '
        Me.lblAliasA.BackColor = System.Drawing.Color.Transparent
        Me.lblAliasA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAliasA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAliasA.Location = New System.Drawing.Point(31, 48)
        Me.lblAliasA.Name = "lblAliasA"
        Me.lblAliasA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAliasA.Size = New System.Drawing.Size(32, 20)
        Me.lblAliasA.TabIndex = 121
        Me.lblAliasA.Text = "A:"
        Me.lblAliasA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbAliasG
        '
        Me.cbAliasG.CaseSensitive = True
        Me.cbAliasG.Location = New System.Drawing.Point(63, 286)
        Me.cbAliasG.Name = "cbAliasG"
        Me.cbAliasG.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasG.Sorted = True
        Me.cbAliasG.TabIndex = 138
        Me.cbAliasG.Text = "AutoCompleteCombobox7"
        '
        'cbAliasF
        '
        Me.cbAliasF.CaseSensitive = True
        Me.cbAliasF.Location = New System.Drawing.Point(63, 246)
        Me.cbAliasF.Name = "cbAliasF"
        Me.cbAliasF.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasF.Sorted = True
        Me.cbAliasF.TabIndex = 135
        Me.cbAliasF.Text = "AutoCompleteCombobox6"
        '
        'cbAliasE
        '
        Me.cbAliasE.CaseSensitive = True
        Me.cbAliasE.Location = New System.Drawing.Point(63, 207)
        Me.cbAliasE.Name = "cbAliasE"
        Me.cbAliasE.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasE.Sorted = True
        Me.cbAliasE.TabIndex = 132
        Me.cbAliasE.Text = "AutoCompleteCombobox5"
        '
        'cbAliasD
        '
        Me.cbAliasD.CaseSensitive = True
        Me.cbAliasD.Location = New System.Drawing.Point(63, 168)
        Me.cbAliasD.Name = "cbAliasD"
        Me.cbAliasD.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasD.Sorted = True
        Me.cbAliasD.TabIndex = 129
        Me.cbAliasD.Text = "AutoCompleteCombobox4"
        '
        'cbAliasC
        '
        Me.cbAliasC.CaseSensitive = True
        Me.cbAliasC.Location = New System.Drawing.Point(63, 130)
        Me.cbAliasC.Name = "cbAliasC"
        Me.cbAliasC.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasC.Sorted = True
        Me.cbAliasC.TabIndex = 126
        Me.cbAliasC.Text = "AutoCompleteCombobox3"
        '
        'cbAliasB
        '
        Me.cbAliasB.CaseSensitive = True
        Me.cbAliasB.Location = New System.Drawing.Point(63, 88)
        Me.cbAliasB.Name = "cbAliasB"
        Me.cbAliasB.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasB.Sorted = True
        Me.cbAliasB.TabIndex = 123
        Me.cbAliasB.Text = "AutoCompleteCombobox2"
        '
        'cbAliasA
        '
        Me.cbAliasA.CaseSensitive = True
        Me.cbAliasA.Location = New System.Drawing.Point(63, 48)
        Me.cbAliasA.Name = "cbAliasA"
        Me.cbAliasA.Size = New System.Drawing.Size(325, 21)
        Me.cbAliasA.Sorted = True
        Me.cbAliasA.TabIndex = 120
        Me.cbAliasA.Text = "AutoCompleteCombobox1"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.BtnKategorisieren)
        Me.TabPage3.Controls.Add(Me.Anmerkungen)
        Me.TabPage3.Controls.Add(Me.lblKommentar)
        Me.TabPage3.Controls.Add(Me.lblSchluesselwoerter)
        Me.TabPage3.Controls.Add(Me.lblKategorie)
        Me.TabPage3.Controls.Add(Me.lblManager)
        Me.TabPage3.Controls.Add(Me.lblFirma)
        Me.TabPage3.Controls.Add(Me.lblAutor)
        Me.TabPage3.Controls.Add(Me.lblTitel)
        Me.TabPage3.Controls.Add(Me.lblThema)
        Me.TabPage3.Controls.Add(Me.Kategorie)
        Me.TabPage3.Controls.Add(Me.Firma)
        Me.TabPage3.Controls.Add(Me.Manager)
        Me.TabPage3.Controls.Add(Me.Autor)
        Me.TabPage3.Controls.Add(Me.Thema)
        Me.TabPage3.Controls.Add(Me.Titel)
        Me.TabPage3.Controls.Add(Me.Schlüsselwörter)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(528, 369)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Info"
        '
        'BtnKategorisieren
        '
        Me.BtnKategorisieren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnKategorisieren.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnKategorisieren.Location = New System.Drawing.Point(110, 193)
        Me.BtnKategorisieren.Name = "BtnKategorisieren"
        Me.BtnKategorisieren.Size = New System.Drawing.Size(96, 20)
        Me.BtnKategorisieren.TabIndex = 130
        Me.BtnKategorisieren.Text = "Kategorisieren"
        '
        'Anmerkungen
        '
        Me.Anmerkungen.AcceptsReturn = True
        Me.Anmerkungen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Anmerkungen.BackColor = System.Drawing.SystemColors.Window
        Me.Anmerkungen.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Anmerkungen.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Anmerkungen.Location = New System.Drawing.Point(110, 248)
        Me.Anmerkungen.MaxLength = 0
        Me.Anmerkungen.Multiline = True
        Me.Anmerkungen.Name = "Anmerkungen"
        Me.Anmerkungen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Anmerkungen.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Anmerkungen.Size = New System.Drawing.Size(400, 78)
        Me.Anmerkungen.TabIndex = 129
        '
        'lblKommentar
        '
        Me.lblKommentar.BackColor = System.Drawing.Color.Transparent
        Me.lblKommentar.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKommentar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKommentar.Location = New System.Drawing.Point(9, 246)
        Me.lblKommentar.Name = "lblKommentar"
        Me.lblKommentar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKommentar.Size = New System.Drawing.Size(90, 20)
        Me.lblKommentar.TabIndex = 128
        Me.lblKommentar.Text = "Kommentar:"
        Me.lblKommentar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSchluesselwoerter
        '
        Me.lblSchluesselwoerter.BackColor = System.Drawing.Color.Transparent
        Me.lblSchluesselwoerter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSchluesselwoerter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSchluesselwoerter.Location = New System.Drawing.Point(9, 218)
        Me.lblSchluesselwoerter.Name = "lblSchluesselwoerter"
        Me.lblSchluesselwoerter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSchluesselwoerter.Size = New System.Drawing.Size(90, 20)
        Me.lblSchluesselwoerter.TabIndex = 126
        Me.lblSchluesselwoerter.Text = "Schlüsselwörter:"
        Me.lblSchluesselwoerter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblKategorie
        '
        Me.lblKategorie.BackColor = System.Drawing.Color.Transparent
        Me.lblKategorie.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKategorie.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKategorie.Location = New System.Drawing.Point(9, 165)
        Me.lblKategorie.Name = "lblKategorie"
        Me.lblKategorie.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKategorie.Size = New System.Drawing.Size(90, 20)
        Me.lblKategorie.TabIndex = 124
        Me.lblKategorie.Text = "Kategorie:"
        Me.lblKategorie.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblManager
        '
        Me.lblManager.BackColor = System.Drawing.Color.Transparent
        Me.lblManager.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblManager.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblManager.Location = New System.Drawing.Point(9, 111)
        Me.lblManager.Name = "lblManager"
        Me.lblManager.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblManager.Size = New System.Drawing.Size(90, 20)
        Me.lblManager.TabIndex = 118
        Me.lblManager.Text = "Manager:"
        Me.lblManager.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFirma
        '
        Me.lblFirma.BackColor = System.Drawing.Color.Transparent
        Me.lblFirma.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFirma.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFirma.Location = New System.Drawing.Point(9, 138)
        Me.lblFirma.Name = "lblFirma"
        Me.lblFirma.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFirma.Size = New System.Drawing.Size(90, 20)
        Me.lblFirma.TabIndex = 117
        Me.lblFirma.Text = "Firma:"
        Me.lblFirma.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAutor
        '
        Me.lblAutor.BackColor = System.Drawing.Color.Transparent
        Me.lblAutor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAutor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAutor.Location = New System.Drawing.Point(9, 86)
        Me.lblAutor.Name = "lblAutor"
        Me.lblAutor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAutor.Size = New System.Drawing.Size(90, 20)
        Me.lblAutor.TabIndex = 116
        Me.lblAutor.Text = "Autor:"
        Me.lblAutor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTitel
        '
        Me.lblTitel.BackColor = System.Drawing.Color.Transparent
        Me.lblTitel.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitel.Location = New System.Drawing.Point(9, 30)
        Me.lblTitel.Name = "lblTitel"
        Me.lblTitel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTitel.Size = New System.Drawing.Size(90, 20)
        Me.lblTitel.TabIndex = 115
        Me.lblTitel.Text = "Titel:"
        Me.lblTitel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblThema
        '
        Me.lblThema.BackColor = System.Drawing.Color.Transparent
        Me.lblThema.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblThema.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblThema.Location = New System.Drawing.Point(9, 57)
        Me.lblThema.Name = "lblThema"
        Me.lblThema.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblThema.Size = New System.Drawing.Size(90, 20)
        Me.lblThema.TabIndex = 114
        Me.lblThema.Text = "Thema:"
        Me.lblThema.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Kategorie
        '
        Me.Kategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Kategorie.CaseSensitive = True
        Me.Kategorie.Location = New System.Drawing.Point(110, 166)
        Me.Kategorie.Name = "Kategorie"
        Me.Kategorie.Size = New System.Drawing.Size(400, 21)
        Me.Kategorie.Sorted = True
        Me.Kategorie.TabIndex = 125
        Me.Kategorie.Text = "AutoCompleteCombobox7"
        '
        'Firma
        '
        Me.Firma.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Firma.CaseSensitive = True
        Me.Firma.Location = New System.Drawing.Point(110, 139)
        Me.Firma.Name = "Firma"
        Me.Firma.Size = New System.Drawing.Size(400, 21)
        Me.Firma.Sorted = True
        Me.Firma.TabIndex = 123
        Me.Firma.Text = "AutoCompleteCombobox5"
        '
        'Manager
        '
        Me.Manager.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Manager.CaseSensitive = True
        Me.Manager.Location = New System.Drawing.Point(110, 112)
        Me.Manager.Name = "Manager"
        Me.Manager.Size = New System.Drawing.Size(400, 21)
        Me.Manager.Sorted = True
        Me.Manager.TabIndex = 122
        Me.Manager.Text = "AutoCompleteCombobox4"
        '
        'Autor
        '
        Me.Autor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Autor.CaseSensitive = True
        Me.Autor.Location = New System.Drawing.Point(110, 85)
        Me.Autor.Name = "Autor"
        Me.Autor.Size = New System.Drawing.Size(400, 21)
        Me.Autor.Sorted = True
        Me.Autor.TabIndex = 121
        Me.Autor.Text = "AutoCompleteCombobox3"
        '
        'Thema
        '
        Me.Thema.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Thema.CaseSensitive = True
        Me.Thema.Location = New System.Drawing.Point(110, 58)
        Me.Thema.Name = "Thema"
        Me.Thema.Size = New System.Drawing.Size(400, 21)
        Me.Thema.Sorted = True
        Me.Thema.TabIndex = 120
        Me.Thema.Text = "AutoCompleteCombobox2"
        '
        'Titel
        '
        Me.Titel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Titel.CaseSensitive = True
        Me.Titel.Location = New System.Drawing.Point(110, 31)
        Me.Titel.Name = "Titel"
        Me.Titel.Size = New System.Drawing.Size(400, 21)
        Me.Titel.Sorted = True
        Me.Titel.TabIndex = 119
        Me.Titel.Text = "AutoCompleteCombobox1"
        '
        'Schlüsselwörter
        '
        Me.Schlüsselwörter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Schlüsselwörter.DropDownWidth = 320
        Me.Schlüsselwörter.ItemHeight = 13
        Me.Schlüsselwörter.Location = New System.Drawing.Point(110, 219)
        Me.Schlüsselwörter.MaxDropDownItems = 8
        Me.Schlüsselwörter.Name = "Schlüsselwörter"
        Me.Schlüsselwörter.Separator = "; "
        Me.Schlüsselwörter.Size = New System.Drawing.Size(400, 21)
        Me.Schlüsselwörter.TabIndex = 127
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.ErstelltDatumOriginal)
        Me.TabPage2.Controls.Add(Me.ErstelltNameOriginal)
        Me.TabPage2.Controls.Add(Me.Gewicht)
        Me.TabPage2.Controls.Add(Me.lblErstelltAm)
        Me.TabPage2.Controls.Add(Me.lblErstelltVon)
        Me.TabPage2.Controls.Add(Me.Benennung3)
        Me.TabPage2.Controls.Add(Me.Benennung2)
        Me.TabPage2.Controls.Add(Me.Benennung1)
        Me.TabPage2.Controls.Add(Me.lblBenennung3)
        Me.TabPage2.Controls.Add(Me.lblBenennung2)
        Me.TabPage2.Controls.Add(Me.lblBenennung1)
        Me.TabPage2.Controls.Add(Me.lblGewicht)
        Me.TabPage2.Controls.Add(Me.lblMaterial)
        Me.TabPage2.Controls.Add(Me.lblProjekt)
        Me.TabPage2.Controls.Add(Me.Material)
        Me.TabPage2.Controls.Add(Me.Projekt)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(528, 369)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Allgemein"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(432, 297)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 23)
        Me.Button2.TabIndex = 131
        Me.Button2.Text = "jetzt füllen"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(109, 294)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(309, 35)
        Me.Label4.TabIndex = 130
        Me.Label4.Text = "Sind diese Felder beide leer, werden sie beim Speichern des Dokuments automatisch" & _
            " gefüllt."
        '
        'ErstelltDatumOriginal
        '
        Me.ErstelltDatumOriginal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErstelltDatumOriginal.Location = New System.Drawing.Point(112, 271)
        Me.ErstelltDatumOriginal.Name = "ErstelltDatumOriginal"
        Me.ErstelltDatumOriginal.Size = New System.Drawing.Size(408, 20)
        Me.ErstelltDatumOriginal.TabIndex = 129
        Me.ErstelltDatumOriginal.Text = "TextBox2"
        '
        'ErstelltNameOriginal
        '
        Me.ErstelltNameOriginal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErstelltNameOriginal.Location = New System.Drawing.Point(112, 245)
        Me.ErstelltNameOriginal.Name = "ErstelltNameOriginal"
        Me.ErstelltNameOriginal.Size = New System.Drawing.Size(408, 20)
        Me.ErstelltNameOriginal.TabIndex = 127
        Me.ErstelltNameOriginal.Text = "TextBox1"
        '
        'Gewicht
        '
        Me.Gewicht.BackColor = System.Drawing.SystemColors.Window
        Me.Gewicht.Location = New System.Drawing.Point(112, 83)
        Me.Gewicht.Name = "Gewicht"
        Me.Gewicht.Size = New System.Drawing.Size(112, 20)
        Me.Gewicht.TabIndex = 122
        Me.Gewicht.Text = "TextBox2"
        '
        'lblErstelltAm
        '
        Me.lblErstelltAm.Location = New System.Drawing.Point(42, 270)
        Me.lblErstelltAm.Name = "lblErstelltAm"
        Me.lblErstelltAm.Size = New System.Drawing.Size(64, 20)
        Me.lblErstelltAm.TabIndex = 128
        Me.lblErstelltAm.Text = "Erstellt am:"
        Me.lblErstelltAm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblErstelltVon
        '
        Me.lblErstelltVon.Location = New System.Drawing.Point(42, 244)
        Me.lblErstelltVon.Name = "lblErstelltVon"
        Me.lblErstelltVon.Size = New System.Drawing.Size(64, 20)
        Me.lblErstelltVon.TabIndex = 126
        Me.lblErstelltVon.Text = "Erstellt von:"
        Me.lblErstelltVon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Benennung3
        '
        Me.Benennung3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Benennung3.CaseSensitive = True
        Me.Benennung3.Location = New System.Drawing.Point(112, 187)
        Me.Benennung3.Name = "Benennung3"
        Me.Benennung3.Size = New System.Drawing.Size(408, 21)
        Me.Benennung3.Sorted = True
        Me.Benennung3.TabIndex = 125
        Me.Benennung3.Text = "AutoCompleteCombobox12"
        '
        'Benennung2
        '
        Me.Benennung2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Benennung2.CaseSensitive = True
        Me.Benennung2.Location = New System.Drawing.Point(112, 160)
        Me.Benennung2.Name = "Benennung2"
        Me.Benennung2.Size = New System.Drawing.Size(408, 21)
        Me.Benennung2.Sorted = True
        Me.Benennung2.TabIndex = 124
        Me.Benennung2.Text = "AutoCompleteCombobox11"
        '
        'Benennung1
        '
        Me.Benennung1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Benennung1.CaseSensitive = True
        Me.Benennung1.Location = New System.Drawing.Point(112, 133)
        Me.Benennung1.Name = "Benennung1"
        Me.Benennung1.Size = New System.Drawing.Size(408, 21)
        Me.Benennung1.Sorted = True
        Me.Benennung1.TabIndex = 123
        Me.Benennung1.Text = "AutoCompleteCombobox10"
        '
        'lblBenennung3
        '
        Me.lblBenennung3.BackColor = System.Drawing.Color.Transparent
        Me.lblBenennung3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBenennung3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBenennung3.Location = New System.Drawing.Point(2, 186)
        Me.lblBenennung3.Name = "lblBenennung3"
        Me.lblBenennung3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBenennung3.Size = New System.Drawing.Size(104, 20)
        Me.lblBenennung3.TabIndex = 92
        Me.lblBenennung3.Text = "Benennung3:"
        Me.lblBenennung3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBenennung2
        '
        Me.lblBenennung2.BackColor = System.Drawing.Color.Transparent
        Me.lblBenennung2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBenennung2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBenennung2.Location = New System.Drawing.Point(2, 159)
        Me.lblBenennung2.Name = "lblBenennung2"
        Me.lblBenennung2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBenennung2.Size = New System.Drawing.Size(104, 20)
        Me.lblBenennung2.TabIndex = 93
        Me.lblBenennung2.Text = "Benennung2:"
        Me.lblBenennung2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblBenennung1
        '
        Me.lblBenennung1.BackColor = System.Drawing.Color.Transparent
        Me.lblBenennung1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBenennung1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBenennung1.Location = New System.Drawing.Point(2, 132)
        Me.lblBenennung1.Name = "lblBenennung1"
        Me.lblBenennung1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBenennung1.Size = New System.Drawing.Size(104, 20)
        Me.lblBenennung1.TabIndex = 94
        Me.lblBenennung1.Text = "Benennung1:"
        Me.lblBenennung1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGewicht
        '
        Me.lblGewicht.BackColor = System.Drawing.Color.Transparent
        Me.lblGewicht.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGewicht.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGewicht.Location = New System.Drawing.Point(2, 82)
        Me.lblGewicht.Name = "lblGewicht"
        Me.lblGewicht.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGewicht.Size = New System.Drawing.Size(104, 20)
        Me.lblGewicht.TabIndex = 95
        Me.lblGewicht.Text = "Gewicht:"
        Me.lblGewicht.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMaterial
        '
        Me.lblMaterial.BackColor = System.Drawing.Color.Transparent
        Me.lblMaterial.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMaterial.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaterial.Location = New System.Drawing.Point(2, 55)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMaterial.Size = New System.Drawing.Size(104, 20)
        Me.lblMaterial.TabIndex = 96
        Me.lblMaterial.Text = "Material:"
        Me.lblMaterial.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProjekt
        '
        Me.lblProjekt.BackColor = System.Drawing.Color.Transparent
        Me.lblProjekt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProjekt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProjekt.Location = New System.Drawing.Point(2, 28)
        Me.lblProjekt.Name = "lblProjekt"
        Me.lblProjekt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProjekt.Size = New System.Drawing.Size(104, 20)
        Me.lblProjekt.TabIndex = 97
        Me.lblProjekt.Text = "Projekt:"
        Me.lblProjekt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Material
        '
        Me.Material.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Material.CaseSensitive = True
        Me.Material.Location = New System.Drawing.Point(112, 56)
        Me.Material.Name = "Material"
        Me.Material.Size = New System.Drawing.Size(408, 21)
        Me.Material.Sorted = True
        Me.Material.TabIndex = 121
        Me.Material.Text = "AutoCompleteCombobox9"
        '
        'Projekt
        '
        Me.Projekt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Projekt.CaseSensitive = True
        Me.Projekt.Location = New System.Drawing.Point(112, 29)
        Me.Projekt.Name = "Projekt"
        Me.Projekt.Size = New System.Drawing.Size(408, 21)
        Me.Projekt.Sorted = True
        Me.Projekt.TabIndex = 120
        Me.Projekt.Text = "AutoCompleteCombobox8"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Controls.Add(Me.RevBez)
        Me.TabPage1.Controls.Add(Me.RevText)
        Me.TabPage1.Controls.Add(Me.ANr)
        Me.TabPage1.Controls.Add(Me.DokuBez)
        Me.TabPage1.Controls.Add(Me.lblRevision)
        Me.TabPage1.Controls.Add(Me.LabelRevInfo)
        Me.TabPage1.Controls.Add(Me.lblRevisionsbeschreibung)
        Me.TabPage1.Controls.Add(Me.ButtonANrFromFile)
        Me.TabPage1.Controls.Add(Me.lblArtikelnummer)
        Me.TabPage1.Controls.Add(Me.ButtonDokuBezFromFile)
        Me.TabPage1.Controls.Add(Me.lblDokuBez)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(528, 369)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Kennung"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.picPreview)
        Me.Panel2.Location = New System.Drawing.Point(108, 178)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(412, 175)
        Me.Panel2.TabIndex = 11
        '
        'picPreview
        '
        Me.picPreview.Location = New System.Drawing.Point(23, 22)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(84, 69)
        Me.picPreview.TabIndex = 0
        Me.picPreview.TabStop = False
        '
        'RevBez
        '
        Me.RevBez.Location = New System.Drawing.Point(108, 71)
        Me.RevBez.Name = "RevBez"
        Me.RevBez.Size = New System.Drawing.Size(80, 20)
        Me.RevBez.TabIndex = 9
        Me.RevBez.Text = "TextBox2"
        '
        'RevText
        '
        Me.RevText.AcceptsReturn = True
        Me.RevText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RevText.Location = New System.Drawing.Point(108, 98)
        Me.RevText.MaxLength = 255
        Me.RevText.Multiline = True
        Me.RevText.Name = "RevText"
        Me.RevText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RevText.Size = New System.Drawing.Size(412, 76)
        Me.RevText.TabIndex = 10
        Me.RevText.Text = "TextBox1"
        '
        'ANr
        '
        Me.ANr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ANr.Location = New System.Drawing.Point(108, 34)
        Me.ANr.Name = "ANr"
        Me.ANr.Size = New System.Drawing.Size(308, 20)
        Me.ANr.TabIndex = 4
        Me.ANr.Text = "TextBox2"
        '
        'DokuBez
        '
        Me.DokuBez.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DokuBez.Location = New System.Drawing.Point(108, 8)
        Me.DokuBez.Name = "DokuBez"
        Me.DokuBez.Size = New System.Drawing.Size(308, 20)
        Me.DokuBez.TabIndex = 1
        Me.DokuBez.Text = "TextBox1"
        '
        'lblRevision
        '
        Me.lblRevision.Location = New System.Drawing.Point(2, 70)
        Me.lblRevision.Name = "lblRevision"
        Me.lblRevision.Size = New System.Drawing.Size(100, 20)
        Me.lblRevision.TabIndex = 9
        Me.lblRevision.Text = "Revision:"
        Me.lblRevision.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRevInfo
        '
        Me.LabelRevInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelRevInfo.Location = New System.Drawing.Point(104, 176)
        Me.LabelRevInfo.Name = "LabelRevInfo"
        Me.LabelRevInfo.Size = New System.Drawing.Size(416, 16)
        Me.LabelRevInfo.TabIndex = 8
        Me.LabelRevInfo.Text = "Label1"
        '
        'lblRevisionsbeschreibung
        '
        Me.lblRevisionsbeschreibung.Location = New System.Drawing.Point(4, 98)
        Me.lblRevisionsbeschreibung.Name = "lblRevisionsbeschreibung"
        Me.lblRevisionsbeschreibung.Size = New System.Drawing.Size(100, 28)
        Me.lblRevisionsbeschreibung.TabIndex = 6
        Me.lblRevisionsbeschreibung.Text = "Revisions- beschreibung:"
        Me.lblRevisionsbeschreibung.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonANrFromFile
        '
        Me.ButtonANrFromFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonANrFromFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonANrFromFile.Location = New System.Drawing.Point(422, 33)
        Me.ButtonANrFromFile.Name = "ButtonANrFromFile"
        Me.ButtonANrFromFile.Size = New System.Drawing.Size(96, 20)
        Me.ButtonANrFromFile.TabIndex = 5
        Me.ButtonANrFromFile.Text = "aus Dateiname"
        '
        'lblArtikelnummer
        '
        Me.lblArtikelnummer.Location = New System.Drawing.Point(2, 33)
        Me.lblArtikelnummer.Name = "lblArtikelnummer"
        Me.lblArtikelnummer.Size = New System.Drawing.Size(100, 20)
        Me.lblArtikelnummer.TabIndex = 3
        Me.lblArtikelnummer.Text = "Label2"
        Me.lblArtikelnummer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonDokuBezFromFile
        '
        Me.ButtonDokuBezFromFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDokuBezFromFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonDokuBezFromFile.Location = New System.Drawing.Point(422, 7)
        Me.ButtonDokuBezFromFile.Name = "ButtonDokuBezFromFile"
        Me.ButtonDokuBezFromFile.Size = New System.Drawing.Size(96, 20)
        Me.ButtonDokuBezFromFile.TabIndex = 2
        Me.ButtonDokuBezFromFile.Text = "aus Dateiname"
        '
        'lblDokuBez
        '
        Me.lblDokuBez.Location = New System.Drawing.Point(2, 7)
        Me.lblDokuBez.Name = "lblDokuBez"
        Me.lblDokuBez.Size = New System.Drawing.Size(100, 20)
        Me.lblDokuBez.TabIndex = 0
        Me.lblDokuBez.Text = "Label1"
        Me.lblDokuBez.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 395)
        Me.TabControl1.TabIndex = 0
        '
        'MetadatenForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(554, 441)
        Me.Controls.Add(Me.ButtonModelToDraft)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MetadatenForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Metadaten bearbeiten"
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
