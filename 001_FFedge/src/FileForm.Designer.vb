Option Strict On
Option Explicit On 
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileForm))
        Me.LabelSearch = New System.Windows.Forms.Label
        Me.ImageListSpecials = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonWatchFolder = New System.Windows.Forms.Button
        Me.PanelSpecials = New System.Windows.Forms.Panel
        Me.ButtonOrdnerwahl = New System.Windows.Forms.Button
        Me.ButtonWorkingDir = New System.Windows.Forms.Button
        Me.ButtonOriginalFolder = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.CheckBoxDefault = New System.Windows.Forms.CheckBox
        Me.ButtonCheckDB = New System.Windows.Forms.Button
        Me.CheckBoxInArbeit = New System.Windows.Forms.CheckBox
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.TextBoxFilename = New System.Windows.Forms.TextBox
        Me.LabelFilename = New System.Windows.Forms.Label
        Me.LBLOrdner = New System.Windows.Forms.TextBox
        Me.PanelSpecials.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelSearch
        '
        Me.LabelSearch.Location = New System.Drawing.Point(8, 8)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(88, 23)
        Me.LabelSearch.TabIndex = 2
        Me.LabelSearch.Text = "in:"
        Me.LabelSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageListSpecials
        '
        Me.ImageListSpecials.ImageStream = CType(resources.GetObject("ImageListSpecials.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListSpecials.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListSpecials.Images.SetKeyName(0, "")
        '
        'ButtonWatchFolder
        '
        Me.ButtonWatchFolder.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonWatchFolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonWatchFolder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWatchFolder.Image = CType(resources.GetObject("ButtonWatchFolder.Image"), System.Drawing.Image)
        Me.ButtonWatchFolder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonWatchFolder.Location = New System.Drawing.Point(0, 0)
        Me.ButtonWatchFolder.Name = "ButtonWatchFolder"
        Me.ButtonWatchFolder.Size = New System.Drawing.Size(88, 76)
        Me.ButtonWatchFolder.TabIndex = 91
        Me.ButtonWatchFolder.Text = "FastFinder- Ordner"
        Me.ButtonWatchFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonWatchFolder.UseVisualStyleBackColor = False
        '
        'PanelSpecials
        '
        Me.PanelSpecials.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelSpecials.AutoScroll = True
        Me.PanelSpecials.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanelSpecials.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelSpecials.Controls.Add(Me.ButtonOrdnerwahl)
        Me.PanelSpecials.Controls.Add(Me.ButtonWorkingDir)
        Me.PanelSpecials.Controls.Add(Me.ButtonOriginalFolder)
        Me.PanelSpecials.Controls.Add(Me.ButtonWatchFolder)
        Me.PanelSpecials.Location = New System.Drawing.Point(8, 32)
        Me.PanelSpecials.Name = "PanelSpecials"
        Me.PanelSpecials.Size = New System.Drawing.Size(368, 80)
        Me.PanelSpecials.TabIndex = 92
        '
        'ButtonOrdnerwahl
        '
        Me.ButtonOrdnerwahl.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOrdnerwahl.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonOrdnerwahl.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonOrdnerwahl.Image = CType(resources.GetObject("ButtonOrdnerwahl.Image"), System.Drawing.Image)
        Me.ButtonOrdnerwahl.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonOrdnerwahl.Location = New System.Drawing.Point(264, 0)
        Me.ButtonOrdnerwahl.Name = "ButtonOrdnerwahl"
        Me.ButtonOrdnerwahl.Size = New System.Drawing.Size(88, 76)
        Me.ButtonOrdnerwahl.TabIndex = 94
        Me.ButtonOrdnerwahl.Text = "Ordner wählen"
        Me.ButtonOrdnerwahl.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonOrdnerwahl.UseVisualStyleBackColor = False
        '
        'ButtonWorkingDir
        '
        Me.ButtonWorkingDir.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonWorkingDir.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonWorkingDir.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonWorkingDir.Image = CType(resources.GetObject("ButtonWorkingDir.Image"), System.Drawing.Image)
        Me.ButtonWorkingDir.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonWorkingDir.Location = New System.Drawing.Point(176, 0)
        Me.ButtonWorkingDir.Name = "ButtonWorkingDir"
        Me.ButtonWorkingDir.Size = New System.Drawing.Size(88, 76)
        Me.ButtonWorkingDir.TabIndex = 93
        Me.ButtonWorkingDir.Text = "Mein Standard-Ordner"
        Me.ButtonWorkingDir.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonWorkingDir.UseVisualStyleBackColor = False
        '
        'ButtonOriginalFolder
        '
        Me.ButtonOriginalFolder.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonOriginalFolder.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonOriginalFolder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonOriginalFolder.Image = CType(resources.GetObject("ButtonOriginalFolder.Image"), System.Drawing.Image)
        Me.ButtonOriginalFolder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonOriginalFolder.Location = New System.Drawing.Point(88, 0)
        Me.ButtonOriginalFolder.Name = "ButtonOriginalFolder"
        Me.ButtonOriginalFolder.Size = New System.Drawing.Size(88, 76)
        Me.ButtonOriginalFolder.TabIndex = 92
        Me.ButtonOriginalFolder.Text = "Ordner des Originals"
        Me.ButtonOriginalFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ButtonOriginalFolder.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 23)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "gewählt"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 94
        Me.Label1.Text = "Ordner:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxDefault
        '
        Me.CheckBoxDefault.Location = New System.Drawing.Point(8, 216)
        Me.CheckBoxDefault.Name = "CheckBoxDefault"
        Me.CheckBoxDefault.Size = New System.Drawing.Size(216, 20)
        Me.CheckBoxDefault.TabIndex = 40
        Me.CheckBoxDefault.Text = "Diesen Ordner als Standard merken"
        '
        'ButtonCheckDB
        '
        Me.ButtonCheckDB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonCheckDB.Location = New System.Drawing.Point(258, 184)
        Me.ButtonCheckDB.Name = "ButtonCheckDB"
        Me.ButtonCheckDB.Size = New System.Drawing.Size(120, 23)
        Me.ButtonCheckDB.TabIndex = 30
        Me.ButtonCheckDB.Text = "Eindeutigkeit prüfen"
        '
        'CheckBoxInArbeit
        '
        Me.CheckBoxInArbeit.Location = New System.Drawing.Point(8, 240)
        Me.CheckBoxInArbeit.Name = "CheckBoxInArbeit"
        Me.CheckBoxInArbeit.Size = New System.Drawing.Size(168, 20)
        Me.CheckBoxInArbeit.TabIndex = 50
        Me.CheckBoxInArbeit.Text = "Als 'In Arbeit' markieren"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonCancel.Location = New System.Drawing.Point(290, 240)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(88, 23)
        Me.ButtonCancel.TabIndex = 70
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonOK.Location = New System.Drawing.Point(194, 240)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(88, 23)
        Me.ButtonOK.TabIndex = 60
        Me.ButtonOK.Text = "Speichern"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxFilename.Location = New System.Drawing.Point(80, 160)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.Size = New System.Drawing.Size(296, 20)
        Me.TextBoxFilename.TabIndex = 10
        Me.TextBoxFilename.Text = "TextBox1"
        '
        'LabelFilename
        '
        Me.LabelFilename.Location = New System.Drawing.Point(8, 160)
        Me.LabelFilename.Name = "LabelFilename"
        Me.LabelFilename.Size = New System.Drawing.Size(72, 20)
        Me.LabelFilename.TabIndex = 6
        Me.LabelFilename.Text = "Dateiname:"
        Me.LabelFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBLOrdner
        '
        Me.LBLOrdner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LBLOrdner.Location = New System.Drawing.Point(80, 136)
        Me.LBLOrdner.Name = "LBLOrdner"
        Me.LBLOrdner.ReadOnly = True
        Me.LBLOrdner.Size = New System.Drawing.Size(296, 20)
        Me.LBLOrdner.TabIndex = 96
        Me.LBLOrdner.Text = "TextBox1"
        '
        'FileForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 272)
        Me.Controls.Add(Me.LBLOrdner)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PanelSpecials)
        Me.Controls.Add(Me.CheckBoxDefault)
        Me.Controls.Add(Me.ButtonCheckDB)
        Me.Controls.Add(Me.CheckBoxInArbeit)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxFilename)
        Me.Controls.Add(Me.LabelFilename)
        Me.Controls.Add(Me.LabelSearch)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FileForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FileForm"
        Me.PanelSpecials.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents LabelSearch As System.Windows.Forms.Label
    Private WithEvents ImageListSpecials As System.Windows.Forms.ImageList
    Protected WithEvents PanelSpecials As System.Windows.Forms.Panel
    Protected WithEvents ButtonWatchFolder As System.Windows.Forms.Button
    Protected WithEvents ButtonOriginalFolder As System.Windows.Forms.Button
    Protected WithEvents ButtonWorkingDir As System.Windows.Forms.Button
    Protected WithEvents ButtonOrdnerwahl As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents CheckBoxDefault As System.Windows.Forms.CheckBox
    Protected WithEvents ButtonCheckDB As System.Windows.Forms.Button
    Protected WithEvents CheckBoxInArbeit As System.Windows.Forms.CheckBox
    Protected WithEvents ButtonCancel As System.Windows.Forms.Button
    Protected WithEvents ButtonOK As System.Windows.Forms.Button
    Protected WithEvents TextBoxFilename As System.Windows.Forms.TextBox
    Protected WithEvents LabelFilename As System.Windows.Forms.Label
    Protected WithEvents LBLOrdner As System.Windows.Forms.TextBox
End Class
