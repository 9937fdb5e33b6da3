Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigForm))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BtnAbbrechen = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PanelSelection = New System.Windows.Forms.Panel()
        Me.PanelPages = New System.Windows.Forms.Panel()
        Me.GroupBoxAnwender = New System.Windows.Forms.GroupBox()
        Me.CBAnwMayUndoFreigabe = New System.Windows.Forms.CheckBox()
        Me.CBAnwMayUndoFreigabeAll = New System.Windows.Forms.CheckBox()
        Me.CBAnwMayKat = New System.Windows.Forms.CheckBox()
        Me.CBAnwKatALL = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.AnwenderStatus5Perm = New FFprep.AnwenderStatusPerm()
        Me.AnwenderStatus4Perm = New FFprep.AnwenderStatusPerm()
        Me.AnwenderStatus3Perm = New FFprep.AnwenderStatusPerm()
        Me.AnwenderStatus2Perm = New FFprep.AnwenderStatusPerm()
        Me.AnwenderStatus1Perm = New FFprep.AnwenderStatusPerm()
        Me.AnwenderStatus0Perm = New FFprep.AnwenderStatusPerm()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBoxPruefer = New System.Windows.Forms.GroupBox()
        Me.CBPruefMayUndoFreigabe = New System.Windows.Forms.CheckBox()
        Me.CBPruefMayKat = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PrueferStatus5Perm = New FFprep.AnwenderStatusPerm()
        Me.PrueferStatus4Perm = New FFprep.AnwenderStatusPerm()
        Me.PrueferStatus3Perm = New FFprep.AnwenderStatusPerm()
        Me.PrueferStatus2Perm = New FFprep.AnwenderStatusPerm()
        Me.PrueferStatus1Perm = New FFprep.AnwenderStatusPerm()
        Me.PrueferStatus0Perm = New FFprep.AnwenderStatusPerm()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBoxSysAdmin = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBoxViewer = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBoxBenutzerBetrachterOptionen = New System.Windows.Forms.GroupBox()
        Me.CheckBoxViewerStatus6 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxViewerStatus5 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxViewerStatus4 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxViewerStatus3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxViewerStatus2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxViewerStatus1 = New System.Windows.Forms.CheckBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.ButtonImportUserXLS = New System.Windows.Forms.Button()
        Me.TextBoxAlias = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TBEMail = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.CBStandardBeibehalten = New System.Windows.Forms.CheckBox()
        Me.TextBoxUsername = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxGroup = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelNoSelection = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.BtnEntfernen = New System.Windows.Forms.Button()
        Me.BtnHinzufuegen = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Benutzer = New System.Windows.Forms.TabPage()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Sondertabellen = New System.Windows.Forms.TabPage()
        Me.GroupBoxSondertabelle3 = New System.Windows.Forms.GroupBox()
        Me.BtnSondertabelle3 = New System.Windows.Forms.Button()
        Me.TextBoxSpecial3Path = New System.Windows.Forms.TextBox()
        Me.TextBoxSpecial3Name = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.CheckBoxSpecial3 = New System.Windows.Forms.CheckBox()
        Me.GroupBoxSondertabelle2 = New System.Windows.Forms.GroupBox()
        Me.BtnSondertabelle2 = New System.Windows.Forms.Button()
        Me.TextBoxSpecial2Path = New System.Windows.Forms.TextBox()
        Me.TextBoxSpecial2Name = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CheckBoxSpecial2 = New System.Windows.Forms.CheckBox()
        Me.GroupBoxSondertabelle1 = New System.Windows.Forms.GroupBox()
        Me.BtnSondertabelle1 = New System.Windows.Forms.Button()
        Me.TextBoxSpecial1Path = New System.Windows.Forms.TextBox()
        Me.TextBoxSpecial1Name = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CheckBoxSpecial1 = New System.Windows.Forms.CheckBox()
        Me.Auswahllisten = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.MaterialList = New StringListEditControl()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.SchluesselwoerterList = New StringListEditControl()
        Me.Bezeichnungen = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBoxBenennung2 = New System.Windows.Forms.TextBox()
        Me.TextBoxBenennung3 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxBenennung1 = New System.Windows.Forms.TextBox()
        Me.GroupBoxBezeichnungenEigenschaften = New System.Windows.Forms.GroupBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBoxMaterial = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.TextBoxKategorie = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TextBoxKommentar = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBoxFirma = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TextBoxManager = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TextBoxThema = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TextBoxTitel = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TextBoxProjekt = New System.Windows.Forms.TextBox()
        Me.TextBoxArtikelNr = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBoxDokuBez = New System.Windows.Forms.TextBox()
        Me.GroupBoxBezeichnungenStatus = New System.Windows.Forms.GroupBox()
        Me.TextBoxStatus5 = New System.Windows.Forms.TextBox()
        Me.TextBoxStatus4 = New System.Windows.Forms.TextBox()
        Me.TextBoxStatus3 = New System.Windows.Forms.TextBox()
        Me.TextBoxStatus2 = New System.Windows.Forms.TextBox()
        Me.TextBoxStatus1 = New System.Windows.Forms.TextBox()
        Me.TextBoxStatus0 = New System.Windows.Forms.TextBox()
        Me.Sonstiges = New System.Windows.Forms.TabPage()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.BtnWatchFolderSelect = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBoxWatchFolder = New System.Windows.Forms.TextBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.BtnLizenzpfad = New System.Windows.Forms.Button()
        Me.TBLizenzpfad = New System.Windows.Forms.TextBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.cbDraftAutomatischAktualisieren = New System.Windows.Forms.CheckBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.cbPflichtfeld = New System.Windows.Forms.CheckBox()
        Me.GroupBoxDateinamensAssistet = New System.Windows.Forms.GroupBox()
        Me.cbUseDateinamenAssi = New System.Windows.Forms.CheckBox()
        Me.cbDateinamenAssiUeberAlleTypen = New System.Windows.Forms.CheckBox()
        Me.Sonstiges2 = New System.Windows.Forms.TabPage()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.NUPDTextLength = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.rbOlderRevisionsShowNormal = New System.Windows.Forms.RadioButton()
        Me.rbOlderRevisionsShowDimmed = New System.Windows.Forms.RadioButton()
        Me.rbOlderRevisionsHide = New System.Windows.Forms.RadioButton()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.tbRevNamePostfix = New System.Windows.Forms.TextBox()
        Me.tbRevNamePrefix = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.tbRevDatumPostfix = New System.Windows.Forms.TextBox()
        Me.tbRevDatumPrefix = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tbRevTextPostfix = New System.Windows.Forms.TextBox()
        Me.tbRevTextPrefix = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbRevBezPostfix = New System.Windows.Forms.TextBox()
        Me.tbRevBezPrefix = New System.Windows.Forms.TextBox()
        Me.cbUseBenRev = New System.Windows.Forms.CheckBox()
        Me.cbNeueRevision = New System.Windows.Forms.CheckBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.ShowPassword = New System.Windows.Forms.CheckBox()
        Me.smtpPasswort = New System.Windows.Forms.TextBox()
        Me.smtpUser = New System.Windows.Forms.TextBox()
        Me.smtpServer = New System.Windows.Forms.TextBox()
        Me.EmailAbsender = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelSelection.SuspendLayout()
        Me.PanelPages.SuspendLayout()
        Me.GroupBoxAnwender.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxPruefer.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxSysAdmin.SuspendLayout()
        Me.GroupBoxViewer.SuspendLayout()
        Me.GroupBoxBenutzerBetrachterOptionen.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Benutzer.SuspendLayout()
        Me.Sondertabellen.SuspendLayout()
        Me.GroupBoxSondertabelle3.SuspendLayout()
        Me.GroupBoxSondertabelle2.SuspendLayout()
        Me.GroupBoxSondertabelle1.SuspendLayout()
        Me.Auswahllisten.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Bezeichnungen.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBoxBezeichnungenEigenschaften.SuspendLayout()
        Me.GroupBoxBezeichnungenStatus.SuspendLayout()
        Me.Sonstiges.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBoxDateinamensAssistet.SuspendLayout()
        Me.Sonstiges2.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.NUPDTextLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BtnAbbrechen)
        Me.Panel2.Controls.Add(Me.BtnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(8, 962)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(552, 32)
        Me.Panel2.TabIndex = 1
        '
        'BtnAbbrechen
        '
        Me.BtnAbbrechen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAbbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAbbrechen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnAbbrechen.Location = New System.Drawing.Point(472, 8)
        Me.BtnAbbrechen.Name = "BtnAbbrechen"
        Me.BtnAbbrechen.Size = New System.Drawing.Size(80, 23)
        Me.BtnAbbrechen.TabIndex = 1
        Me.BtnAbbrechen.Text = "Abbrechen"
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnOK.Location = New System.Drawing.Point(384, 8)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 23)
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Text = "OK"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PanelSelection)
        Me.Panel3.Controls.Add(Me.LabelNoSelection)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(228, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(312, 920)
        Me.Panel3.TabIndex = 1
        '
        'PanelSelection
        '
        Me.PanelSelection.Controls.Add(Me.PanelPages)
        Me.PanelSelection.Controls.Add(Me.Panel6)
        Me.PanelSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSelection.Location = New System.Drawing.Point(0, 32)
        Me.PanelSelection.Name = "PanelSelection"
        Me.PanelSelection.Size = New System.Drawing.Size(312, 888)
        Me.PanelSelection.TabIndex = 5
        Me.PanelSelection.Visible = False
        '
        'PanelPages
        '
        Me.PanelPages.Controls.Add(Me.GroupBoxAnwender)
        Me.PanelPages.Controls.Add(Me.GroupBoxPruefer)
        Me.PanelPages.Controls.Add(Me.GroupBoxSysAdmin)
        Me.PanelPages.Controls.Add(Me.GroupBoxViewer)
        Me.PanelPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPages.Location = New System.Drawing.Point(0, 135)
        Me.PanelPages.Name = "PanelPages"
        Me.PanelPages.Padding = New System.Windows.Forms.Padding(8)
        Me.PanelPages.Size = New System.Drawing.Size(312, 753)
        Me.PanelPages.TabIndex = 1
        '
        'GroupBoxAnwender
        '
        Me.GroupBoxAnwender.Controls.Add(Me.CBAnwMayUndoFreigabe)
        Me.GroupBoxAnwender.Controls.Add(Me.CBAnwMayUndoFreigabeAll)
        Me.GroupBoxAnwender.Controls.Add(Me.CBAnwMayKat)
        Me.GroupBoxAnwender.Controls.Add(Me.CBAnwKatALL)
        Me.GroupBoxAnwender.Controls.Add(Me.GroupBox1)
        Me.GroupBoxAnwender.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxAnwender.Location = New System.Drawing.Point(0, 240)
        Me.GroupBoxAnwender.Name = "GroupBoxAnwender"
        Me.GroupBoxAnwender.Size = New System.Drawing.Size(308, 256)
        Me.GroupBoxAnwender.TabIndex = 1
        Me.GroupBoxAnwender.TabStop = False
        Me.GroupBoxAnwender.Text = "Anwender-Optionen"
        '
        'CBAnwMayUndoFreigabe
        '
        Me.CBAnwMayUndoFreigabe.Location = New System.Drawing.Point(16, 226)
        Me.CBAnwMayUndoFreigabe.Name = "CBAnwMayUndoFreigabe"
        Me.CBAnwMayUndoFreigabe.Size = New System.Drawing.Size(135, 24)
        Me.CBAnwMayUndoFreigabe.TabIndex = 6
        Me.CBAnwMayUndoFreigabe.Text = "eigene Freigabe undo"
        '
        'CBAnwMayUndoFreigabeAll
        '
        Me.CBAnwMayUndoFreigabeAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CBAnwMayUndoFreigabeAll.Location = New System.Drawing.Point(168, 226)
        Me.CBAnwMayUndoFreigabeAll.Name = "CBAnwMayUndoFreigabeAll"
        Me.CBAnwMayUndoFreigabeAll.Size = New System.Drawing.Size(128, 24)
        Me.CBAnwMayUndoFreigabeAll.TabIndex = 5
        Me.CBAnwMayUndoFreigabeAll.Text = "alle Freigabe undo"
        '
        'CBAnwMayKat
        '
        Me.CBAnwMayKat.Location = New System.Drawing.Point(16, 200)
        Me.CBAnwMayKat.Name = "CBAnwMayKat"
        Me.CBAnwMayKat.Size = New System.Drawing.Size(135, 24)
        Me.CBAnwMayKat.TabIndex = 4
        Me.CBAnwMayKat.Text = "eigene Kategorisieren"
        '
        'CBAnwKatALL
        '
        Me.CBAnwKatALL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CBAnwKatALL.Location = New System.Drawing.Point(168, 200)
        Me.CBAnwKatALL.Name = "CBAnwKatALL"
        Me.CBAnwKatALL.Size = New System.Drawing.Size(126, 24)
        Me.CBAnwKatALL.TabIndex = 3
        Me.CBAnwKatALL.Text = "alle Kategorisieren"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus5Perm)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus4Perm)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus3Perm)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus2Perm)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus1Perm)
        Me.GroupBox1.Controls.Add(Me.AnwenderStatus0Perm)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 176)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Berechtigung zum Löschen von eigenen Dokumenten"
        '
        'AnwenderStatus5Perm
        '
        Me.AnwenderStatus5Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus5Perm.Location = New System.Drawing.Point(8, 152)
        Me.AnwenderStatus5Perm.Name = "AnwenderStatus5Perm"
        Me.AnwenderStatus5Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus5Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus5Perm.Status = 5
        Me.AnwenderStatus5Perm.TabIndex = 15
        '
        'AnwenderStatus4Perm
        '
        Me.AnwenderStatus4Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus4Perm.Location = New System.Drawing.Point(8, 128)
        Me.AnwenderStatus4Perm.Name = "AnwenderStatus4Perm"
        Me.AnwenderStatus4Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus4Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus4Perm.Status = 4
        Me.AnwenderStatus4Perm.TabIndex = 14
        '
        'AnwenderStatus3Perm
        '
        Me.AnwenderStatus3Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus3Perm.Location = New System.Drawing.Point(8, 104)
        Me.AnwenderStatus3Perm.Name = "AnwenderStatus3Perm"
        Me.AnwenderStatus3Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus3Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus3Perm.Status = 3
        Me.AnwenderStatus3Perm.TabIndex = 13
        '
        'AnwenderStatus2Perm
        '
        Me.AnwenderStatus2Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus2Perm.Location = New System.Drawing.Point(8, 80)
        Me.AnwenderStatus2Perm.Name = "AnwenderStatus2Perm"
        Me.AnwenderStatus2Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus2Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus2Perm.Status = 2
        Me.AnwenderStatus2Perm.TabIndex = 12
        '
        'AnwenderStatus1Perm
        '
        Me.AnwenderStatus1Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus1Perm.Location = New System.Drawing.Point(8, 56)
        Me.AnwenderStatus1Perm.Name = "AnwenderStatus1Perm"
        Me.AnwenderStatus1Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus1Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus1Perm.Status = 1
        Me.AnwenderStatus1Perm.TabIndex = 11
        '
        'AnwenderStatus0Perm
        '
        Me.AnwenderStatus0Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AnwenderStatus0Perm.Location = New System.Drawing.Point(8, 32)
        Me.AnwenderStatus0Perm.Name = "AnwenderStatus0Perm"
        Me.AnwenderStatus0Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.AnwenderStatus0Perm.Size = New System.Drawing.Size(262, 16)
        Me.AnwenderStatus0Perm.Status = 0
        Me.AnwenderStatus0Perm.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(158, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 16)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Nein"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(238, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "im Verz."
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(198, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "in DB"
        '
        'GroupBoxPruefer
        '
        Me.GroupBoxPruefer.Controls.Add(Me.CBPruefMayUndoFreigabe)
        Me.GroupBoxPruefer.Controls.Add(Me.CBPruefMayKat)
        Me.GroupBoxPruefer.Controls.Add(Me.GroupBox2)
        Me.GroupBoxPruefer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxPruefer.Location = New System.Drawing.Point(3, 448)
        Me.GroupBoxPruefer.Name = "GroupBoxPruefer"
        Me.GroupBoxPruefer.Size = New System.Drawing.Size(308, 264)
        Me.GroupBoxPruefer.TabIndex = 2
        Me.GroupBoxPruefer.TabStop = False
        Me.GroupBoxPruefer.Text = "Prüfer-Optionen"
        '
        'CBPruefMayUndoFreigabe
        '
        Me.CBPruefMayUndoFreigabe.Location = New System.Drawing.Point(8, 225)
        Me.CBPruefMayUndoFreigabe.Name = "CBPruefMayUndoFreigabe"
        Me.CBPruefMayUndoFreigabe.Size = New System.Drawing.Size(248, 24)
        Me.CBPruefMayUndoFreigabe.TabIndex = 5
        Me.CBPruefMayUndoFreigabe.Text = "darf Freigabe aufheben"
        '
        'CBPruefMayKat
        '
        Me.CBPruefMayKat.Location = New System.Drawing.Point(8, 200)
        Me.CBPruefMayKat.Name = "CBPruefMayKat"
        Me.CBPruefMayKat.Size = New System.Drawing.Size(248, 24)
        Me.CBPruefMayKat.TabIndex = 4
        Me.CBPruefMayKat.Text = "darf Kategorisieren"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus5Perm)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus4Perm)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus3Perm)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus2Perm)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus1Perm)
        Me.GroupBox2.Controls.Add(Me.PrueferStatus0Perm)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(290, 176)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Berechtigung zum Löschen von Dokumenten"
        '
        'PrueferStatus5Perm
        '
        Me.PrueferStatus5Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus5Perm.Location = New System.Drawing.Point(8, 152)
        Me.PrueferStatus5Perm.Name = "PrueferStatus5Perm"
        Me.PrueferStatus5Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus5Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus5Perm.Status = 5
        Me.PrueferStatus5Perm.TabIndex = 15
        '
        'PrueferStatus4Perm
        '
        Me.PrueferStatus4Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus4Perm.Location = New System.Drawing.Point(8, 128)
        Me.PrueferStatus4Perm.Name = "PrueferStatus4Perm"
        Me.PrueferStatus4Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus4Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus4Perm.Status = 4
        Me.PrueferStatus4Perm.TabIndex = 14
        '
        'PrueferStatus3Perm
        '
        Me.PrueferStatus3Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus3Perm.Location = New System.Drawing.Point(8, 104)
        Me.PrueferStatus3Perm.Name = "PrueferStatus3Perm"
        Me.PrueferStatus3Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus3Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus3Perm.Status = 3
        Me.PrueferStatus3Perm.TabIndex = 13
        '
        'PrueferStatus2Perm
        '
        Me.PrueferStatus2Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus2Perm.Location = New System.Drawing.Point(8, 80)
        Me.PrueferStatus2Perm.Name = "PrueferStatus2Perm"
        Me.PrueferStatus2Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus2Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus2Perm.Status = 2
        Me.PrueferStatus2Perm.TabIndex = 12
        '
        'PrueferStatus1Perm
        '
        Me.PrueferStatus1Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus1Perm.Location = New System.Drawing.Point(8, 56)
        Me.PrueferStatus1Perm.Name = "PrueferStatus1Perm"
        Me.PrueferStatus1Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus1Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus1Perm.Status = 1
        Me.PrueferStatus1Perm.TabIndex = 11
        '
        'PrueferStatus0Perm
        '
        Me.PrueferStatus0Perm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrueferStatus0Perm.Location = New System.Drawing.Point(8, 32)
        Me.PrueferStatus0Perm.Name = "PrueferStatus0Perm"
        Me.PrueferStatus0Perm.Permission = FastFinderCommons.Configuration.DeletePermission.Disabled
        Me.PrueferStatus0Perm.Size = New System.Drawing.Size(264, 16)
        Me.PrueferStatus0Perm.Status = 0
        Me.PrueferStatus0Perm.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(160, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 16)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Nein"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(240, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "im Verz."
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(200, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "in DB"
        '
        'GroupBoxSysAdmin
        '
        Me.GroupBoxSysAdmin.Controls.Add(Me.Label9)
        Me.GroupBoxSysAdmin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxSysAdmin.Location = New System.Drawing.Point(56, 675)
        Me.GroupBoxSysAdmin.Name = "GroupBoxSysAdmin"
        Me.GroupBoxSysAdmin.Size = New System.Drawing.Size(200, 64)
        Me.GroupBoxSysAdmin.TabIndex = 3
        Me.GroupBoxSysAdmin.TabStop = False
        Me.GroupBoxSysAdmin.Text = "Administrator-Optionen"
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(184, 40)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Administratoren haben uneingeschänkte Rechte"
        '
        'GroupBoxViewer
        '
        Me.GroupBoxViewer.Controls.Add(Me.Label12)
        Me.GroupBoxViewer.Controls.Add(Me.GroupBoxBenutzerBetrachterOptionen)
        Me.GroupBoxViewer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxViewer.Location = New System.Drawing.Point(0, 8)
        Me.GroupBoxViewer.Name = "GroupBoxViewer"
        Me.GroupBoxViewer.Size = New System.Drawing.Size(308, 220)
        Me.GroupBoxViewer.TabIndex = 0
        Me.GroupBoxViewer.TabStop = False
        Me.GroupBoxViewer.Text = "Betrachter-Optionen"
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.Location = New System.Drawing.Point(10, 192)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(288, 24)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Hinweis: Betrachter können keine Dokumente löschen."
        '
        'GroupBoxBenutzerBetrachterOptionen
        '
        Me.GroupBoxBenutzerBetrachterOptionen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus6)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus5)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus4)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus3)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus2)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.CheckBoxViewerStatus1)
        Me.GroupBoxBenutzerBetrachterOptionen.Location = New System.Drawing.Point(8, 16)
        Me.GroupBoxBenutzerBetrachterOptionen.Name = "GroupBoxBenutzerBetrachterOptionen"
        Me.GroupBoxBenutzerBetrachterOptionen.Size = New System.Drawing.Size(288, 168)
        Me.GroupBoxBenutzerBetrachterOptionen.TabIndex = 0
        Me.GroupBoxBenutzerBetrachterOptionen.TabStop = False
        Me.GroupBoxBenutzerBetrachterOptionen.Text = "Anzeige der Dokumente mit Status"
        '
        'CheckBoxViewerStatus6
        '
        Me.CheckBoxViewerStatus6.Location = New System.Drawing.Point(8, 144)
        Me.CheckBoxViewerStatus6.Name = "CheckBoxViewerStatus6"
        Me.CheckBoxViewerStatus6.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus6.TabIndex = 14
        '
        'CheckBoxViewerStatus5
        '
        Me.CheckBoxViewerStatus5.Location = New System.Drawing.Point(8, 120)
        Me.CheckBoxViewerStatus5.Name = "CheckBoxViewerStatus5"
        Me.CheckBoxViewerStatus5.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus5.TabIndex = 12
        '
        'CheckBoxViewerStatus4
        '
        Me.CheckBoxViewerStatus4.Location = New System.Drawing.Point(8, 96)
        Me.CheckBoxViewerStatus4.Name = "CheckBoxViewerStatus4"
        Me.CheckBoxViewerStatus4.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus4.TabIndex = 10
        '
        'CheckBoxViewerStatus3
        '
        Me.CheckBoxViewerStatus3.Location = New System.Drawing.Point(8, 72)
        Me.CheckBoxViewerStatus3.Name = "CheckBoxViewerStatus3"
        Me.CheckBoxViewerStatus3.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus3.TabIndex = 8
        '
        'CheckBoxViewerStatus2
        '
        Me.CheckBoxViewerStatus2.Location = New System.Drawing.Point(8, 48)
        Me.CheckBoxViewerStatus2.Name = "CheckBoxViewerStatus2"
        Me.CheckBoxViewerStatus2.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus2.TabIndex = 6
        '
        'CheckBoxViewerStatus1
        '
        Me.CheckBoxViewerStatus1.Location = New System.Drawing.Point(8, 24)
        Me.CheckBoxViewerStatus1.Name = "CheckBoxViewerStatus1"
        Me.CheckBoxViewerStatus1.Size = New System.Drawing.Size(16, 16)
        Me.CheckBoxViewerStatus1.TabIndex = 4
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.ButtonImportUserXLS)
        Me.Panel6.Controls.Add(Me.TextBoxAlias)
        Me.Panel6.Controls.Add(Me.Label40)
        Me.Panel6.Controls.Add(Me.TBEMail)
        Me.Panel6.Controls.Add(Me.Label35)
        Me.Panel6.Controls.Add(Me.CBStandardBeibehalten)
        Me.Panel6.Controls.Add(Me.TextBoxUsername)
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Controls.Add(Me.ComboBoxGroup)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(312, 135)
        Me.Panel6.TabIndex = 0
        '
        'ButtonImportUserXLS
        '
        Me.ButtonImportUserXLS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonImportUserXLS.Enabled = False
        Me.ButtonImportUserXLS.Location = New System.Drawing.Point(152, 108)
        Me.ButtonImportUserXLS.Name = "ButtonImportUserXLS"
        Me.ButtonImportUserXLS.Size = New System.Drawing.Size(146, 23)
        Me.ButtonImportUserXLS.TabIndex = 9
        Me.ButtonImportUserXLS.Text = "Einstellungen importieren"
        Me.ButtonImportUserXLS.UseVisualStyleBackColor = True
        Me.ButtonImportUserXLS.Visible = False
        '
        'TextBoxAlias
        '
        Me.TextBoxAlias.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxAlias.Location = New System.Drawing.Point(96, 59)
        Me.TextBoxAlias.Name = "TextBoxAlias"
        Me.TextBoxAlias.Size = New System.Drawing.Size(204, 20)
        Me.TextBoxAlias.TabIndex = 8
        Me.TextBoxAlias.Text = "Alias"
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(8, 63)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(88, 16)
        Me.Label40.TabIndex = 7
        Me.Label40.Text = "Alias:"
        '
        'TBEMail
        '
        Me.TBEMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBEMail.Location = New System.Drawing.Point(96, 86)
        Me.TBEMail.Name = "TBEMail"
        Me.TBEMail.Size = New System.Drawing.Size(204, 20)
        Me.TBEMail.TabIndex = 6
        Me.TBEMail.Text = "e-mail"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(8, 90)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(88, 16)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "E-Mail:"
        '
        'CBStandardBeibehalten
        '
        Me.CBStandardBeibehalten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CBStandardBeibehalten.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CBStandardBeibehalten.Location = New System.Drawing.Point(8, 112)
        Me.CBStandardBeibehalten.Name = "CBStandardBeibehalten"
        Me.CBStandardBeibehalten.Size = New System.Drawing.Size(292, 16)
        Me.CBStandardBeibehalten.TabIndex = 4
        Me.CBStandardBeibehalten.Text = "Standard beibehalten"
        '
        'TextBoxUsername
        '
        Me.TextBoxUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxUsername.Enabled = False
        Me.TextBoxUsername.Location = New System.Drawing.Point(96, 8)
        Me.TextBoxUsername.Name = "TextBoxUsername"
        Me.TextBoxUsername.Size = New System.Drawing.Size(204, 20)
        Me.TextBoxUsername.TabIndex = 3
        Me.TextBoxUsername.Text = "TextBoxUsername"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Benutzername:"
        '
        'ComboBoxGroup
        '
        Me.ComboBoxGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGroup.Location = New System.Drawing.Point(96, 32)
        Me.ComboBoxGroup.Name = "ComboBoxGroup"
        Me.ComboBoxGroup.Size = New System.Drawing.Size(204, 21)
        Me.ComboBoxGroup.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Benutzergruppe:"
        '
        'LabelNoSelection
        '
        Me.LabelNoSelection.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelNoSelection.Location = New System.Drawing.Point(0, 0)
        Me.LabelNoSelection.Name = "LabelNoSelection"
        Me.LabelNoSelection.Size = New System.Drawing.Size(312, 32)
        Me.LabelNoSelection.TabIndex = 6
        Me.LabelNoSelection.Text = "Wählen Sie einen Benutzer aus"
        Me.LabelNoSelection.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(221, 920)
        Me.Panel1.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ListView1)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(221, 880)
        Me.Panel4.TabIndex = 1
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(221, 880)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Gruppe"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.BtnEntfernen)
        Me.Panel5.Controls.Add(Me.BtnHinzufuegen)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 880)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(221, 40)
        Me.Panel5.TabIndex = 3
        '
        'BtnEntfernen
        '
        Me.BtnEntfernen.Enabled = False
        Me.BtnEntfernen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnEntfernen.Location = New System.Drawing.Point(96, 9)
        Me.BtnEntfernen.Name = "BtnEntfernen"
        Me.BtnEntfernen.Size = New System.Drawing.Size(80, 23)
        Me.BtnEntfernen.TabIndex = 2
        Me.BtnEntfernen.Text = "Entfernen"
        '
        'BtnHinzufuegen
        '
        Me.BtnHinzufuegen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnHinzufuegen.Location = New System.Drawing.Point(8, 8)
        Me.BtnHinzufuegen.Name = "BtnHinzufuegen"
        Me.BtnHinzufuegen.Size = New System.Drawing.Size(80, 23)
        Me.BtnHinzufuegen.TabIndex = 1
        Me.BtnHinzufuegen.Text = "Hinzufügen..."
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Benutzer)
        Me.TabControl1.Controls.Add(Me.Sondertabellen)
        Me.TabControl1.Controls.Add(Me.Auswahllisten)
        Me.TabControl1.Controls.Add(Me.Bezeichnungen)
        Me.TabControl1.Controls.Add(Me.Sonstiges)
        Me.TabControl1.Controls.Add(Me.Sonstiges2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(552, 954)
        Me.TabControl1.TabIndex = 3
        '
        'Benutzer
        '
        Me.Benutzer.Controls.Add(Me.Panel1)
        Me.Benutzer.Controls.Add(Me.Splitter1)
        Me.Benutzer.Controls.Add(Me.Panel3)
        Me.Benutzer.Location = New System.Drawing.Point(4, 22)
        Me.Benutzer.Name = "Benutzer"
        Me.Benutzer.Padding = New System.Windows.Forms.Padding(4)
        Me.Benutzer.Size = New System.Drawing.Size(544, 928)
        Me.Benutzer.TabIndex = 0
        Me.Benutzer.Text = "Benutzer"
        Me.Benutzer.UseVisualStyleBackColor = True
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(225, 4)
        Me.Splitter1.MinSize = 188
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 920)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'Sondertabellen
        '
        Me.Sondertabellen.Controls.Add(Me.GroupBoxSondertabelle3)
        Me.Sondertabellen.Controls.Add(Me.GroupBoxSondertabelle2)
        Me.Sondertabellen.Controls.Add(Me.GroupBoxSondertabelle1)
        Me.Sondertabellen.Location = New System.Drawing.Point(4, 22)
        Me.Sondertabellen.Name = "Sondertabellen"
        Me.Sondertabellen.Size = New System.Drawing.Size(544, 928)
        Me.Sondertabellen.TabIndex = 3
        Me.Sondertabellen.Text = "Sondertabellen"
        Me.Sondertabellen.UseVisualStyleBackColor = True
        '
        'GroupBoxSondertabelle3
        '
        Me.GroupBoxSondertabelle3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.BtnSondertabelle3)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.TextBoxSpecial3Path)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.TextBoxSpecial3Name)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.Label25)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.Label26)
        Me.GroupBoxSondertabelle3.Controls.Add(Me.CheckBoxSpecial3)
        Me.GroupBoxSondertabelle3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxSondertabelle3.Location = New System.Drawing.Point(8, 216)
        Me.GroupBoxSondertabelle3.Name = "GroupBoxSondertabelle3"
        Me.GroupBoxSondertabelle3.Size = New System.Drawing.Size(517, 96)
        Me.GroupBoxSondertabelle3.TabIndex = 2
        Me.GroupBoxSondertabelle3.TabStop = False
        Me.GroupBoxSondertabelle3.Text = "Sondertabelle 3"
        '
        'BtnSondertabelle3
        '
        Me.BtnSondertabelle3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSondertabelle3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSondertabelle3.Location = New System.Drawing.Point(477, 64)
        Me.BtnSondertabelle3.Name = "BtnSondertabelle3"
        Me.BtnSondertabelle3.Size = New System.Drawing.Size(24, 20)
        Me.BtnSondertabelle3.TabIndex = 5
        Me.BtnSondertabelle3.Text = "..."
        '
        'TextBoxSpecial3Path
        '
        Me.TextBoxSpecial3Path.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial3Path.Location = New System.Drawing.Point(88, 64)
        Me.TextBoxSpecial3Path.Name = "TextBoxSpecial3Path"
        Me.TextBoxSpecial3Path.Size = New System.Drawing.Size(383, 20)
        Me.TextBoxSpecial3Path.TabIndex = 4
        Me.TextBoxSpecial3Path.Text = "TextBox2"
        '
        'TextBoxSpecial3Name
        '
        Me.TextBoxSpecial3Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial3Name.Location = New System.Drawing.Point(88, 40)
        Me.TextBoxSpecial3Name.Name = "TextBoxSpecial3Name"
        Me.TextBoxSpecial3Name.Size = New System.Drawing.Size(413, 20)
        Me.TextBoxSpecial3Name.TabIndex = 3
        Me.TextBoxSpecial3Name.Text = "TextBox1"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 64)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 20)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Teilpfadname:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(8, 40)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(80, 20)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "Bezeichnung:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxSpecial3
        '
        Me.CheckBoxSpecial3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBoxSpecial3.Location = New System.Drawing.Point(8, 16)
        Me.CheckBoxSpecial3.Name = "CheckBoxSpecial3"
        Me.CheckBoxSpecial3.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxSpecial3.TabIndex = 0
        Me.CheckBoxSpecial3.Text = "Verwenden"
        '
        'GroupBoxSondertabelle2
        '
        Me.GroupBoxSondertabelle2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.BtnSondertabelle2)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.TextBoxSpecial2Path)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.TextBoxSpecial2Name)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.Label23)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.Label24)
        Me.GroupBoxSondertabelle2.Controls.Add(Me.CheckBoxSpecial2)
        Me.GroupBoxSondertabelle2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxSondertabelle2.Location = New System.Drawing.Point(8, 112)
        Me.GroupBoxSondertabelle2.Name = "GroupBoxSondertabelle2"
        Me.GroupBoxSondertabelle2.Size = New System.Drawing.Size(517, 96)
        Me.GroupBoxSondertabelle2.TabIndex = 1
        Me.GroupBoxSondertabelle2.TabStop = False
        Me.GroupBoxSondertabelle2.Text = "Sondertabelle 2"
        '
        'BtnSondertabelle2
        '
        Me.BtnSondertabelle2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSondertabelle2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSondertabelle2.Location = New System.Drawing.Point(477, 63)
        Me.BtnSondertabelle2.Name = "BtnSondertabelle2"
        Me.BtnSondertabelle2.Size = New System.Drawing.Size(24, 20)
        Me.BtnSondertabelle2.TabIndex = 5
        Me.BtnSondertabelle2.Text = "..."
        '
        'TextBoxSpecial2Path
        '
        Me.TextBoxSpecial2Path.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial2Path.Location = New System.Drawing.Point(88, 64)
        Me.TextBoxSpecial2Path.Name = "TextBoxSpecial2Path"
        Me.TextBoxSpecial2Path.Size = New System.Drawing.Size(383, 20)
        Me.TextBoxSpecial2Path.TabIndex = 4
        Me.TextBoxSpecial2Path.Text = "TextBox2"
        '
        'TextBoxSpecial2Name
        '
        Me.TextBoxSpecial2Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial2Name.Location = New System.Drawing.Point(88, 40)
        Me.TextBoxSpecial2Name.Name = "TextBoxSpecial2Name"
        Me.TextBoxSpecial2Name.Size = New System.Drawing.Size(413, 20)
        Me.TextBoxSpecial2Name.TabIndex = 3
        Me.TextBoxSpecial2Name.Text = "TextBox1"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 64)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 20)
        Me.Label23.TabIndex = 2
        Me.Label23.Text = "Teilpfadname:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(8, 40)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(80, 20)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Bezeichnung:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxSpecial2
        '
        Me.CheckBoxSpecial2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBoxSpecial2.Location = New System.Drawing.Point(8, 16)
        Me.CheckBoxSpecial2.Name = "CheckBoxSpecial2"
        Me.CheckBoxSpecial2.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxSpecial2.TabIndex = 0
        Me.CheckBoxSpecial2.Text = "Verwenden"
        '
        'GroupBoxSondertabelle1
        '
        Me.GroupBoxSondertabelle1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.BtnSondertabelle1)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.TextBoxSpecial1Path)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.TextBoxSpecial1Name)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.Label22)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.Label21)
        Me.GroupBoxSondertabelle1.Controls.Add(Me.CheckBoxSpecial1)
        Me.GroupBoxSondertabelle1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxSondertabelle1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBoxSondertabelle1.Name = "GroupBoxSondertabelle1"
        Me.GroupBoxSondertabelle1.Size = New System.Drawing.Size(517, 96)
        Me.GroupBoxSondertabelle1.TabIndex = 0
        Me.GroupBoxSondertabelle1.TabStop = False
        Me.GroupBoxSondertabelle1.Text = "Sondertabelle 1"
        '
        'BtnSondertabelle1
        '
        Me.BtnSondertabelle1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSondertabelle1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnSondertabelle1.Location = New System.Drawing.Point(477, 64)
        Me.BtnSondertabelle1.Name = "BtnSondertabelle1"
        Me.BtnSondertabelle1.Size = New System.Drawing.Size(24, 20)
        Me.BtnSondertabelle1.TabIndex = 5
        Me.BtnSondertabelle1.Text = "..."
        '
        'TextBoxSpecial1Path
        '
        Me.TextBoxSpecial1Path.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial1Path.Location = New System.Drawing.Point(88, 64)
        Me.TextBoxSpecial1Path.Name = "TextBoxSpecial1Path"
        Me.TextBoxSpecial1Path.Size = New System.Drawing.Size(383, 20)
        Me.TextBoxSpecial1Path.TabIndex = 4
        Me.TextBoxSpecial1Path.Text = "TextBox2"
        '
        'TextBoxSpecial1Name
        '
        Me.TextBoxSpecial1Name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSpecial1Name.Location = New System.Drawing.Point(88, 40)
        Me.TextBoxSpecial1Name.Name = "TextBoxSpecial1Name"
        Me.TextBoxSpecial1Name.Size = New System.Drawing.Size(413, 20)
        Me.TextBoxSpecial1Name.TabIndex = 3
        Me.TextBoxSpecial1Name.Text = "TextBox1"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 64)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(80, 20)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Teilpfadname:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 40)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(80, 20)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Bezeichnung:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxSpecial1
        '
        Me.CheckBoxSpecial1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBoxSpecial1.Location = New System.Drawing.Point(8, 16)
        Me.CheckBoxSpecial1.Name = "CheckBoxSpecial1"
        Me.CheckBoxSpecial1.Size = New System.Drawing.Size(104, 20)
        Me.CheckBoxSpecial1.TabIndex = 0
        Me.CheckBoxSpecial1.Text = "Verwenden"
        '
        'Auswahllisten
        '
        Me.Auswahllisten.Controls.Add(Me.GroupBox12)
        Me.Auswahllisten.Controls.Add(Me.GroupBox11)
        Me.Auswahllisten.Location = New System.Drawing.Point(4, 22)
        Me.Auswahllisten.Name = "Auswahllisten"
        Me.Auswahllisten.Size = New System.Drawing.Size(544, 928)
        Me.Auswahllisten.TabIndex = 4
        Me.Auswahllisten.Text = "Auswahllisten"
        Me.Auswahllisten.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.MaterialList)
        Me.GroupBox12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox12.Location = New System.Drawing.Point(8, 152)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(517, 136)
        Me.GroupBox12.TabIndex = 2
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Auswahlliste der Materialien"
        '
        'MaterialList
        '
        Me.MaterialList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaterialList.Location = New System.Drawing.Point(8, 16)
        Me.MaterialList.Name = "MaterialList"
        Me.MaterialList.Size = New System.Drawing.Size(501, 112)
        Me.MaterialList.TabIndex = 0
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.SchluesselwoerterList)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox11.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(517, 136)
        Me.GroupBox11.TabIndex = 1
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Auswahlliste der Schlüsselwörter"
        '
        'SchluesselwoerterList
        '
        Me.SchluesselwoerterList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SchluesselwoerterList.Location = New System.Drawing.Point(8, 16)
        Me.SchluesselwoerterList.Name = "SchluesselwoerterList"
        Me.SchluesselwoerterList.Size = New System.Drawing.Size(501, 112)
        Me.SchluesselwoerterList.TabIndex = 0
        '
        'Bezeichnungen
        '
        Me.Bezeichnungen.Controls.Add(Me.GroupBox14)
        Me.Bezeichnungen.Controls.Add(Me.GroupBoxBezeichnungenEigenschaften)
        Me.Bezeichnungen.Controls.Add(Me.GroupBoxBezeichnungenStatus)
        Me.Bezeichnungen.Location = New System.Drawing.Point(4, 22)
        Me.Bezeichnungen.Name = "Bezeichnungen"
        Me.Bezeichnungen.Size = New System.Drawing.Size(544, 928)
        Me.Bezeichnungen.TabIndex = 1
        Me.Bezeichnungen.Text = "Bezeichnungen"
        Me.Bezeichnungen.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox14.Controls.Add(Me.Label16)
        Me.GroupBox14.Controls.Add(Me.TextBoxBenennung2)
        Me.GroupBox14.Controls.Add(Me.TextBoxBenennung3)
        Me.GroupBox14.Controls.Add(Me.Label17)
        Me.GroupBox14.Controls.Add(Me.Label15)
        Me.GroupBox14.Controls.Add(Me.TextBoxBenennung1)
        Me.GroupBox14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox14.Location = New System.Drawing.Point(8, 296)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(517, 72)
        Me.GroupBox14.TabIndex = 10
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Benutzerfelder"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(264, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 20)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "Name Feld 2:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxBenennung2
        '
        Me.TextBoxBenennung2.Location = New System.Drawing.Point(344, 16)
        Me.TextBoxBenennung2.Name = "TextBoxBenennung2"
        Me.TextBoxBenennung2.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxBenennung2.TabIndex = 10
        Me.TextBoxBenennung2.Text = "TextBox4"
        '
        'TextBoxBenennung3
        '
        Me.TextBoxBenennung3.Location = New System.Drawing.Point(96, 40)
        Me.TextBoxBenennung3.Name = "TextBoxBenennung3"
        Me.TextBoxBenennung3.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxBenennung3.TabIndex = 12
        Me.TextBoxBenennung3.Text = "TextBox5"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 40)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(88, 20)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "Name Feld 3:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 20)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Name Feld 1:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxBenennung1
        '
        Me.TextBoxBenennung1.Location = New System.Drawing.Point(96, 16)
        Me.TextBoxBenennung1.Name = "TextBoxBenennung1"
        Me.TextBoxBenennung1.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxBenennung1.TabIndex = 8
        Me.TextBoxBenennung1.Text = "TextBox3"
        '
        'GroupBoxBezeichnungenEigenschaften
        '
        Me.GroupBoxBezeichnungenEigenschaften.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label34)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxMaterial)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label33)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxKategorie)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label32)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxKommentar)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label31)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxFirma)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label30)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxManager)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label29)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxThema)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label28)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxTitel)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label20)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxProjekt)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxArtikelNr)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label14)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.Label13)
        Me.GroupBoxBezeichnungenEigenschaften.Controls.Add(Me.TextBoxDokuBez)
        Me.GroupBoxBezeichnungenEigenschaften.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxBezeichnungenEigenschaften.Location = New System.Drawing.Point(8, 112)
        Me.GroupBoxBezeichnungenEigenschaften.Name = "GroupBoxBezeichnungenEigenschaften"
        Me.GroupBoxBezeichnungenEigenschaften.Size = New System.Drawing.Size(517, 176)
        Me.GroupBoxBezeichnungenEigenschaften.TabIndex = 9
        Me.GroupBoxBezeichnungenEigenschaften.TabStop = False
        Me.GroupBoxBezeichnungenEigenschaften.Text = "Eigenschaften"
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(256, 144)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(88, 20)
        Me.Label34.TabIndex = 21
        Me.Label34.Text = "Material:"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxMaterial
        '
        Me.TextBoxMaterial.Location = New System.Drawing.Point(344, 144)
        Me.TextBoxMaterial.Name = "TextBoxMaterial"
        Me.TextBoxMaterial.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxMaterial.TabIndex = 22
        Me.TextBoxMaterial.Text = "TextBox1"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(8, 144)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(88, 20)
        Me.Label33.TabIndex = 19
        Me.Label33.Text = "Kategorie:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxKategorie
        '
        Me.TextBoxKategorie.Location = New System.Drawing.Point(96, 144)
        Me.TextBoxKategorie.Name = "TextBoxKategorie"
        Me.TextBoxKategorie.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxKategorie.TabIndex = 20
        Me.TextBoxKategorie.Text = "TextBox1"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(256, 112)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(88, 20)
        Me.Label32.TabIndex = 17
        Me.Label32.Text = "Kommentar:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxKommentar
        '
        Me.TextBoxKommentar.Location = New System.Drawing.Point(344, 112)
        Me.TextBoxKommentar.Name = "TextBoxKommentar"
        Me.TextBoxKommentar.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxKommentar.TabIndex = 18
        Me.TextBoxKommentar.Text = "TextBox1"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(8, 112)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(88, 20)
        Me.Label31.TabIndex = 15
        Me.Label31.Text = "Firma:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxFirma
        '
        Me.TextBoxFirma.Location = New System.Drawing.Point(96, 112)
        Me.TextBoxFirma.Name = "TextBoxFirma"
        Me.TextBoxFirma.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxFirma.TabIndex = 16
        Me.TextBoxFirma.Text = "TextBox1"
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(256, 80)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(88, 20)
        Me.Label30.TabIndex = 13
        Me.Label30.Text = "Manager:"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxManager
        '
        Me.TextBoxManager.Location = New System.Drawing.Point(344, 80)
        Me.TextBoxManager.Name = "TextBoxManager"
        Me.TextBoxManager.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxManager.TabIndex = 14
        Me.TextBoxManager.Text = "TextBox1"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(8, 80)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(88, 20)
        Me.Label29.TabIndex = 11
        Me.Label29.Text = "Thema:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxThema
        '
        Me.TextBoxThema.Location = New System.Drawing.Point(96, 80)
        Me.TextBoxThema.Name = "TextBoxThema"
        Me.TextBoxThema.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxThema.TabIndex = 12
        Me.TextBoxThema.Text = "TextBox1"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(256, 48)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 20)
        Me.Label28.TabIndex = 9
        Me.Label28.Text = "Titel:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxTitel
        '
        Me.TextBoxTitel.Location = New System.Drawing.Point(344, 48)
        Me.TextBoxTitel.Name = "TextBoxTitel"
        Me.TextBoxTitel.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxTitel.TabIndex = 10
        Me.TextBoxTitel.Text = "TextBox1"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 48)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 20)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Projekt:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxProjekt
        '
        Me.TextBoxProjekt.Location = New System.Drawing.Point(96, 48)
        Me.TextBoxProjekt.Name = "TextBoxProjekt"
        Me.TextBoxProjekt.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxProjekt.TabIndex = 8
        Me.TextBoxProjekt.Text = "TextBox1"
        '
        'TextBoxArtikelNr
        '
        Me.TextBoxArtikelNr.Location = New System.Drawing.Point(344, 16)
        Me.TextBoxArtikelNr.Name = "TextBoxArtikelNr"
        Me.TextBoxArtikelNr.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxArtikelNr.TabIndex = 6
        Me.TextBoxArtikelNr.Text = "TextBox2"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(264, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 20)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Artikelnummer:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 20)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Dokumentname:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxDokuBez
        '
        Me.TextBoxDokuBez.Location = New System.Drawing.Point(96, 16)
        Me.TextBoxDokuBez.Name = "TextBoxDokuBez"
        Me.TextBoxDokuBez.Size = New System.Drawing.Size(160, 20)
        Me.TextBoxDokuBez.TabIndex = 4
        Me.TextBoxDokuBez.Text = "TextBox1"
        '
        'GroupBoxBezeichnungenStatus
        '
        Me.GroupBoxBezeichnungenStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus5)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus4)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus3)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus2)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus1)
        Me.GroupBoxBezeichnungenStatus.Controls.Add(Me.TextBoxStatus0)
        Me.GroupBoxBezeichnungenStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxBezeichnungenStatus.Location = New System.Drawing.Point(8, 8)
        Me.GroupBoxBezeichnungenStatus.Name = "GroupBoxBezeichnungenStatus"
        Me.GroupBoxBezeichnungenStatus.Size = New System.Drawing.Size(517, 96)
        Me.GroupBoxBezeichnungenStatus.TabIndex = 2
        Me.GroupBoxBezeichnungenStatus.TabStop = False
        Me.GroupBoxBezeichnungenStatus.Text = "Status"
        '
        'TextBoxStatus5
        '
        Me.TextBoxStatus5.Location = New System.Drawing.Point(336, 64)
        Me.TextBoxStatus5.Name = "TextBoxStatus5"
        Me.TextBoxStatus5.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus5.TabIndex = 12
        Me.TextBoxStatus5.Text = "TextBox6"
        '
        'TextBoxStatus4
        '
        Me.TextBoxStatus4.Location = New System.Drawing.Point(336, 40)
        Me.TextBoxStatus4.Name = "TextBoxStatus4"
        Me.TextBoxStatus4.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus4.TabIndex = 10
        Me.TextBoxStatus4.Text = "TextBox5"
        '
        'TextBoxStatus3
        '
        Me.TextBoxStatus3.Location = New System.Drawing.Point(336, 16)
        Me.TextBoxStatus3.Name = "TextBoxStatus3"
        Me.TextBoxStatus3.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus3.TabIndex = 8
        Me.TextBoxStatus3.Text = "TextBox4"
        '
        'TextBoxStatus2
        '
        Me.TextBoxStatus2.Location = New System.Drawing.Point(80, 64)
        Me.TextBoxStatus2.Name = "TextBoxStatus2"
        Me.TextBoxStatus2.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus2.TabIndex = 6
        Me.TextBoxStatus2.Text = "TextBox3"
        '
        'TextBoxStatus1
        '
        Me.TextBoxStatus1.Location = New System.Drawing.Point(80, 40)
        Me.TextBoxStatus1.Name = "TextBoxStatus1"
        Me.TextBoxStatus1.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus1.TabIndex = 4
        Me.TextBoxStatus1.Text = "TextBox2"
        '
        'TextBoxStatus0
        '
        Me.TextBoxStatus0.Location = New System.Drawing.Point(80, 16)
        Me.TextBoxStatus0.Name = "TextBoxStatus0"
        Me.TextBoxStatus0.Size = New System.Drawing.Size(168, 20)
        Me.TextBoxStatus0.TabIndex = 2
        Me.TextBoxStatus0.Text = "TextBox1"
        '
        'Sonstiges
        '
        Me.Sonstiges.BackColor = System.Drawing.Color.Transparent
        Me.Sonstiges.Controls.Add(Me.GroupBox13)
        Me.Sonstiges.Controls.Add(Me.GroupBox10)
        Me.Sonstiges.Controls.Add(Me.GroupBox15)
        Me.Sonstiges.Controls.Add(Me.GroupBox16)
        Me.Sonstiges.Controls.Add(Me.GroupBoxDateinamensAssistet)
        Me.Sonstiges.Location = New System.Drawing.Point(4, 22)
        Me.Sonstiges.Name = "Sonstiges"
        Me.Sonstiges.Size = New System.Drawing.Size(544, 928)
        Me.Sonstiges.TabIndex = 5
        Me.Sonstiges.Text = "Sonstiges"
        Me.Sonstiges.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox13.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox13.Controls.Add(Me.BtnWatchFolderSelect)
        Me.GroupBox13.Controls.Add(Me.Label27)
        Me.GroupBox13.Controls.Add(Me.TextBoxWatchFolder)
        Me.GroupBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox13.Location = New System.Drawing.Point(16, 7)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(517, 95)
        Me.GroupBox13.TabIndex = 2
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Überwachtes Verzeichnis"
        '
        'BtnWatchFolderSelect
        '
        Me.BtnWatchFolderSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnWatchFolderSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnWatchFolderSelect.Location = New System.Drawing.Point(477, 24)
        Me.BtnWatchFolderSelect.Name = "BtnWatchFolderSelect"
        Me.BtnWatchFolderSelect.Size = New System.Drawing.Size(24, 20)
        Me.BtnWatchFolderSelect.TabIndex = 2
        Me.BtnWatchFolderSelect.Text = "..."
        '
        'Label27
        '
        Me.Label27.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label27.Location = New System.Drawing.Point(8, 56)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(501, 32)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Achtung: Ändern Sie das überwachte Verzeichnis nur, wenn die Datenbank leer ist, "& _ 
    "bzw. bauen Sie anschließend die Datenbank neu auf, da FastFinder sonst nicht meh"& _ 
    "r korrekt funktionieren kann."
        '
        'TextBoxWatchFolder
        '
        Me.TextBoxWatchFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxWatchFolder.Location = New System.Drawing.Point(8, 24)
        Me.TextBoxWatchFolder.Name = "TextBoxWatchFolder"
        Me.TextBoxWatchFolder.Size = New System.Drawing.Size(461, 20)
        Me.TextBoxWatchFolder.TabIndex = 0
        Me.TextBoxWatchFolder.Text = "TextBoxWatchFolder"
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox10.Controls.Add(Me.BtnLizenzpfad)
        Me.GroupBox10.Controls.Add(Me.TBLizenzpfad)
        Me.GroupBox10.Location = New System.Drawing.Point(16, 107)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(517, 64)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Lizenzdatei Verzeichnis"
        '
        'BtnLizenzpfad
        '
        Me.BtnLizenzpfad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLizenzpfad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnLizenzpfad.Location = New System.Drawing.Point(477, 24)
        Me.BtnLizenzpfad.Name = "BtnLizenzpfad"
        Me.BtnLizenzpfad.Size = New System.Drawing.Size(24, 20)
        Me.BtnLizenzpfad.TabIndex = 3
        Me.BtnLizenzpfad.Text = "..."
        '
        'TBLizenzpfad
        '
        Me.TBLizenzpfad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBLizenzpfad.Location = New System.Drawing.Point(8, 24)
        Me.TBLizenzpfad.Name = "TBLizenzpfad"
        Me.TBLizenzpfad.Size = New System.Drawing.Size(461, 20)
        Me.TBLizenzpfad.TabIndex = 1
        Me.TBLizenzpfad.Text = "TextBox1"
        '
        'GroupBox15
        '
        Me.GroupBox15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox15.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox15.Controls.Add(Me.cbDraftAutomatischAktualisieren)
        Me.GroupBox15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox15.Location = New System.Drawing.Point(16, 179)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(517, 48)
        Me.GroupBox15.TabIndex = 3
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Zeichnungen / Draft"
        '
        'cbDraftAutomatischAktualisieren
        '
        Me.cbDraftAutomatischAktualisieren.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDraftAutomatischAktualisieren.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDraftAutomatischAktualisieren.Location = New System.Drawing.Point(8, 16)
        Me.cbDraftAutomatischAktualisieren.Name = "cbDraftAutomatischAktualisieren"
        Me.cbDraftAutomatischAktualisieren.Size = New System.Drawing.Size(493, 20)
        Me.cbDraftAutomatischAktualisieren.TabIndex = 9
        Me.cbDraftAutomatischAktualisieren.Text = "Sollen nicht aktuelle Zeichnungen beim Öffnen automatisch aktualisiert werden ?"
        '
        'GroupBox16
        '
        Me.GroupBox16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox16.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox16.Controls.Add(Me.cbPflichtfeld)
        Me.GroupBox16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox16.Location = New System.Drawing.Point(16, 235)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(517, 48)
        Me.GroupBox16.TabIndex = 11
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Pflichtfelder"
        '
        'cbPflichtfeld
        '
        Me.cbPflichtfeld.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbPflichtfeld.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbPflichtfeld.Location = New System.Drawing.Point(8, 16)
        Me.cbPflichtfeld.Name = "cbPflichtfeld"
        Me.cbPflichtfeld.Size = New System.Drawing.Size(493, 20)
        Me.cbPflichtfeld.TabIndex = 9
        Me.cbPflichtfeld.Text = "Soll mit Pflichtfeldern gearbeitet werden ?"
        '
        'GroupBoxDateinamensAssistet
        '
        Me.GroupBoxDateinamensAssistet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxDateinamensAssistet.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxDateinamensAssistet.Controls.Add(Me.cbUseDateinamenAssi)
        Me.GroupBoxDateinamensAssistet.Controls.Add(Me.cbDateinamenAssiUeberAlleTypen)
        Me.GroupBoxDateinamensAssistet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBoxDateinamensAssistet.Location = New System.Drawing.Point(16, 291)
        Me.GroupBoxDateinamensAssistet.Name = "GroupBoxDateinamensAssistet"
        Me.GroupBoxDateinamensAssistet.Size = New System.Drawing.Size(517, 62)
        Me.GroupBoxDateinamensAssistet.TabIndex = 4
        Me.GroupBoxDateinamensAssistet.TabStop = False
        Me.GroupBoxDateinamensAssistet.Text = "Dateinamen Assistent"
        '
        'cbUseDateinamenAssi
        '
        Me.cbUseDateinamenAssi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbUseDateinamenAssi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbUseDateinamenAssi.Location = New System.Drawing.Point(8, 16)
        Me.cbUseDateinamenAssi.Name = "cbUseDateinamenAssi"
        Me.cbUseDateinamenAssi.Size = New System.Drawing.Size(493, 20)
        Me.cbUseDateinamenAssi.TabIndex = 10
        Me.cbUseDateinamenAssi.Text = "Sollen Dateinamen vom Assistenten autmatisch erzeugt werden ?"
        '
        'cbDateinamenAssiUeberAlleTypen
        '
        Me.cbDateinamenAssiUeberAlleTypen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDateinamenAssiUeberAlleTypen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDateinamenAssiUeberAlleTypen.Location = New System.Drawing.Point(8, 33)
        Me.cbDateinamenAssiUeberAlleTypen.Name = "cbDateinamenAssiUeberAlleTypen"
        Me.cbDateinamenAssiUeberAlleTypen.Size = New System.Drawing.Size(493, 20)
        Me.cbDateinamenAssiUeberAlleTypen.TabIndex = 9
        Me.cbDateinamenAssiUeberAlleTypen.Text = "Sollen alle SolidEdge Dokumenttypen zur Bestimmung des Dateinnamens verwendet wer"& _ 
    "den?"
        '
        'Sonstiges2
        '
        Me.Sonstiges2.Controls.Add(Me.GroupBox18)
        Me.Sonstiges2.Controls.Add(Me.GroupBox17)
        Me.Sonstiges2.Location = New System.Drawing.Point(4, 22)
        Me.Sonstiges2.Name = "Sonstiges2"
        Me.Sonstiges2.Size = New System.Drawing.Size(544, 928)
        Me.Sonstiges2.TabIndex = 6
        Me.Sonstiges2.Text = "..."
        Me.Sonstiges2.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox18.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox18.Controls.Add(Me.NUPDTextLength)
        Me.GroupBox18.Controls.Add(Me.Label44)
        Me.GroupBox18.Controls.Add(Me.GroupBox19)
        Me.GroupBox18.Controls.Add(Me.Label43)
        Me.GroupBox18.Controls.Add(Me.Label42)
        Me.GroupBox18.Controls.Add(Me.tbRevNamePostfix)
        Me.GroupBox18.Controls.Add(Me.tbRevNamePrefix)
        Me.GroupBox18.Controls.Add(Me.Label41)
        Me.GroupBox18.Controls.Add(Me.tbRevDatumPostfix)
        Me.GroupBox18.Controls.Add(Me.tbRevDatumPrefix)
        Me.GroupBox18.Controls.Add(Me.Label19)
        Me.GroupBox18.Controls.Add(Me.tbRevTextPostfix)
        Me.GroupBox18.Controls.Add(Me.tbRevTextPrefix)
        Me.GroupBox18.Controls.Add(Me.Label18)
        Me.GroupBox18.Controls.Add(Me.Label11)
        Me.GroupBox18.Controls.Add(Me.Label10)
        Me.GroupBox18.Controls.Add(Me.tbRevBezPostfix)
        Me.GroupBox18.Controls.Add(Me.tbRevBezPrefix)
        Me.GroupBox18.Controls.Add(Me.cbUseBenRev)
        Me.GroupBox18.Controls.Add(Me.cbNeueRevision)
        Me.GroupBox18.Location = New System.Drawing.Point(16, 207)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(517, 202)
        Me.GroupBox18.TabIndex = 13
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Revisionierung"
        '
        'NUPDTextLength
        '
        Me.NUPDTextLength.Location = New System.Drawing.Point(440, 86)
        Me.NUPDTextLength.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.NUPDTextLength.Name = "NUPDTextLength"
        Me.NUPDTextLength.Size = New System.Drawing.Size(70, 20)
        Me.NUPDTextLength.TabIndex = 17
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(453, 48)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(43, 13)
        Me.Label44.TabIndex = 28
        Me.Label44.Text = "Länge :"
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.rbOlderRevisionsShowNormal)
        Me.GroupBox19.Controls.Add(Me.rbOlderRevisionsShowDimmed)
        Me.GroupBox19.Controls.Add(Me.rbOlderRevisionsHide)
        Me.GroupBox19.Location = New System.Drawing.Point(8, 155)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(486, 41)
        Me.GroupBox19.TabIndex = 27
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Ältere Revisionen im FFViewer"
        '
        'rbOlderRevisionsShowNormal
        '
        Me.rbOlderRevisionsShowNormal.AutoSize = True
        Me.rbOlderRevisionsShowNormal.Location = New System.Drawing.Point(256, 19)
        Me.rbOlderRevisionsShowNormal.Name = "rbOlderRevisionsShowNormal"
        Me.rbOlderRevisionsShowNormal.Size = New System.Drawing.Size(104, 17)
        Me.rbOlderRevisionsShowNormal.TabIndex = 32
        Me.rbOlderRevisionsShowNormal.TabStop = True
        Me.rbOlderRevisionsShowNormal.Text = "Normal anzeigen"
        Me.rbOlderRevisionsShowNormal.UseVisualStyleBackColor = True
        '
        'rbOlderRevisionsShowDimmed
        '
        Me.rbOlderRevisionsShowDimmed.AutoSize = True
        Me.rbOlderRevisionsShowDimmed.Location = New System.Drawing.Point(108, 19)
        Me.rbOlderRevisionsShowDimmed.Name = "rbOlderRevisionsShowDimmed"
        Me.rbOlderRevisionsShowDimmed.Size = New System.Drawing.Size(142, 17)
        Me.rbOlderRevisionsShowDimmed.TabIndex = 31
        Me.rbOlderRevisionsShowDimmed.TabStop = True
        Me.rbOlderRevisionsShowDimmed.Text = "Abgeschwächt anzeigen"
        Me.rbOlderRevisionsShowDimmed.UseVisualStyleBackColor = True
        '
        'rbOlderRevisionsHide
        '
        Me.rbOlderRevisionsHide.AutoSize = True
        Me.rbOlderRevisionsHide.Location = New System.Drawing.Point(6, 19)
        Me.rbOlderRevisionsHide.Name = "rbOlderRevisionsHide"
        Me.rbOlderRevisionsHide.Size = New System.Drawing.Size(96, 17)
        Me.rbOlderRevisionsHide.TabIndex = 30
        Me.rbOlderRevisionsHide.TabStop = True
        Me.rbOlderRevisionsHide.Text = "Nicht anzeigen"
        Me.rbOlderRevisionsHide.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(24, 48)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(100, 13)
        Me.Label43.TabIndex = 24
        Me.Label43.Text = "Eigenschaftsname :"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(60, 133)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(64, 13)
        Me.Label42.TabIndex = 23
        Me.Label42.Text = "Rev Name :"
        '
        'tbRevNamePostfix
        '
        Me.tbRevNamePostfix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevNamePostfix.Location = New System.Drawing.Point(284, 130)
        Me.tbRevNamePostfix.Name = "tbRevNamePostfix"
        Me.tbRevNamePostfix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevNamePostfix.TabIndex = 22
        '
        'tbRevNamePrefix
        '
        Me.tbRevNamePrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevNamePrefix.Location = New System.Drawing.Point(130, 130)
        Me.tbRevNamePrefix.Name = "tbRevNamePrefix"
        Me.tbRevNamePrefix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevNamePrefix.TabIndex = 21
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(57, 111)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(67, 13)
        Me.Label41.TabIndex = 20
        Me.Label41.Text = "Rev Datum :"
        '
        'tbRevDatumPostfix
        '
        Me.tbRevDatumPostfix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevDatumPostfix.Location = New System.Drawing.Point(284, 108)
        Me.tbRevDatumPostfix.Name = "tbRevDatumPostfix"
        Me.tbRevDatumPostfix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevDatumPostfix.TabIndex = 19
        '
        'tbRevDatumPrefix
        '
        Me.tbRevDatumPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevDatumPrefix.Location = New System.Drawing.Point(130, 108)
        Me.tbRevDatumPrefix.Name = "tbRevDatumPrefix"
        Me.tbRevDatumPrefix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevDatumPrefix.TabIndex = 18
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(70, 89)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "RevText :"
        '
        'tbRevTextPostfix
        '
        Me.tbRevTextPostfix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevTextPostfix.Location = New System.Drawing.Point(284, 86)
        Me.tbRevTextPostfix.Name = "tbRevTextPostfix"
        Me.tbRevTextPostfix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevTextPostfix.TabIndex = 16
        '
        'tbRevTextPrefix
        '
        Me.tbRevTextPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevTextPrefix.Location = New System.Drawing.Point(130, 86)
        Me.tbRevTextPrefix.Name = "tbRevTextPrefix"
        Me.tbRevTextPrefix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevTextPrefix.TabIndex = 15
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(73, 67)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(51, 13)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "RevBez :"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(355, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "PostFix :"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(191, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(39, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Prefix :"
        '
        'tbRevBezPostfix
        '
        Me.tbRevBezPostfix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevBezPostfix.Location = New System.Drawing.Point(284, 64)
        Me.tbRevBezPostfix.Name = "tbRevBezPostfix"
        Me.tbRevBezPostfix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevBezPostfix.TabIndex = 11
        '
        'tbRevBezPrefix
        '
        Me.tbRevBezPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRevBezPrefix.Location = New System.Drawing.Point(130, 64)
        Me.tbRevBezPrefix.Name = "tbRevBezPrefix"
        Me.tbRevBezPrefix.Size = New System.Drawing.Size(150, 20)
        Me.tbRevBezPrefix.TabIndex = 10
        '
        'cbUseBenRev
        '
        Me.cbUseBenRev.AutoSize = True
        Me.cbUseBenRev.Location = New System.Drawing.Point(8, 32)
        Me.cbUseBenRev.Name = "cbUseBenRev"
        Me.cbUseBenRev.Size = New System.Drawing.Size(246, 17)
        Me.cbUseBenRev.TabIndex = 9
        Me.cbUseBenRev.Text = "Ausfüllen benutzerdefinierter  Revisionsfelder ?"
        Me.cbUseBenRev.UseVisualStyleBackColor = True
        '
        'cbNeueRevision
        '
        Me.cbNeueRevision.AutoSize = True
        Me.cbNeueRevision.Location = New System.Drawing.Point(8, 16)
        Me.cbNeueRevision.Name = "cbNeueRevision"
        Me.cbNeueRevision.Size = New System.Drawing.Size(335, 17)
        Me.cbNeueRevision.TabIndex = 8
        Me.cbNeueRevision.Text = "Erstellen neuer Revisionen nur von freigegebenen Dokumenten ?"
        Me.cbNeueRevision.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox17.Controls.Add(Me.ShowPassword)
        Me.GroupBox17.Controls.Add(Me.smtpPasswort)
        Me.GroupBox17.Controls.Add(Me.smtpUser)
        Me.GroupBox17.Controls.Add(Me.smtpServer)
        Me.GroupBox17.Controls.Add(Me.EmailAbsender)
        Me.GroupBox17.Controls.Add(Me.Label39)
        Me.GroupBox17.Controls.Add(Me.Label38)
        Me.GroupBox17.Controls.Add(Me.Label37)
        Me.GroupBox17.Controls.Add(Me.Label36)
        Me.GroupBox17.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(517, 185)
        Me.GroupBox17.TabIndex = 0
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "E-Mail Absender Konto "
        '
        'ShowPassword
        '
        Me.ShowPassword.AutoSize = True
        Me.ShowPassword.Location = New System.Drawing.Point(130, 159)
        Me.ShowPassword.Name = "ShowPassword"
        Me.ShowPassword.Size = New System.Drawing.Size(115, 17)
        Me.ShowPassword.TabIndex = 8
        Me.ShowPassword.Text = "Passwort anzeigen"
        Me.ShowPassword.UseVisualStyleBackColor = True
        '
        'smtpPasswort
        '
        Me.smtpPasswort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.smtpPasswort.Location = New System.Drawing.Point(130, 133)
        Me.smtpPasswort.Name = "smtpPasswort"
        Me.smtpPasswort.Size = New System.Drawing.Size(366, 20)
        Me.smtpPasswort.TabIndex = 7
        Me.smtpPasswort.UseSystemPasswordChar = True
        '
        'smtpUser
        '
        Me.smtpUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.smtpUser.Location = New System.Drawing.Point(130, 93)
        Me.smtpUser.Name = "smtpUser"
        Me.smtpUser.Size = New System.Drawing.Size(366, 20)
        Me.smtpUser.TabIndex = 6
        '
        'smtpServer
        '
        Me.smtpServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.smtpServer.Location = New System.Drawing.Point(130, 52)
        Me.smtpServer.Name = "smtpServer"
        Me.smtpServer.Size = New System.Drawing.Size(366, 20)
        Me.smtpServer.TabIndex = 5
        '
        'EmailAbsender
        '
        Me.EmailAbsender.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailAbsender.Location = New System.Drawing.Point(130, 14)
        Me.EmailAbsender.Name = "EmailAbsender"
        Me.EmailAbsender.Size = New System.Drawing.Size(366, 20)
        Me.EmailAbsender.TabIndex = 4
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(49, 136)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(75, 13)
        Me.Label39.TabIndex = 3
        Me.Label39.Text = "smtp Passwort"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(39, 96)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(85, 13)
        Me.Label38.TabIndex = 2
        Me.Label38.Text = "smtp Anmeldung"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(61, 55)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(63, 13)
        Me.Label37.TabIndex = 1
        Me.Label37.Text = "smtp Server"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(40, 17)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(84, 13)
        Me.Label36.TabIndex = 0
        Me.Label36.Text = "Absender E-Mail"
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Wählen Sie das überwachte Verzeichnis:"
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'ConfigForm
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnAbbrechen
        Me.ClientSize = New System.Drawing.Size(568, 1002)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ConfigForm"
        Me.Padding = New System.Windows.Forms.Padding(8)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration"
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PanelSelection.ResumeLayout(False)
        Me.PanelPages.ResumeLayout(False)
        Me.GroupBoxAnwender.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBoxPruefer.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBoxSysAdmin.ResumeLayout(False)
        Me.GroupBoxViewer.ResumeLayout(False)
        Me.GroupBoxBenutzerBetrachterOptionen.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Benutzer.ResumeLayout(False)
        Me.Sondertabellen.ResumeLayout(False)
        Me.GroupBoxSondertabelle3.ResumeLayout(False)
        Me.GroupBoxSondertabelle3.PerformLayout()
        Me.GroupBoxSondertabelle2.ResumeLayout(False)
        Me.GroupBoxSondertabelle2.PerformLayout()
        Me.GroupBoxSondertabelle1.ResumeLayout(False)
        Me.GroupBoxSondertabelle1.PerformLayout()
        Me.Auswahllisten.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.Bezeichnungen.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBoxBezeichnungenEigenschaften.ResumeLayout(False)
        Me.GroupBoxBezeichnungenEigenschaften.PerformLayout()
        Me.GroupBoxBezeichnungenStatus.ResumeLayout(False)
        Me.GroupBoxBezeichnungenStatus.PerformLayout()
        Me.Sonstiges.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBoxDateinamensAssistet.ResumeLayout(False)
        Me.Sonstiges2.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.NUPDTextLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
