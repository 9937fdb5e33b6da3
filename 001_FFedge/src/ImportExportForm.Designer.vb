<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportExportForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Import = New System.Windows.Forms.Button()
        Me.Export = New System.Windows.Forms.Button()
        Me.Abbruch = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SelectImportDatei = New System.Windows.Forms.Button()
        Me.SelectExportDatei = New System.Windows.Forms.Button()
        Me.ImportDatei = New System.Windows.Forms.TextBox()
        Me.Exportdatei = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Import
        '
        Me.Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Import.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Import.Location = New System.Drawing.Point(20, 121)
        Me.Import.Name = "Import"
        Me.Import.Size = New System.Drawing.Size(75, 23)
        Me.Import.TabIndex = 0
        Me.Import.Text = "Import"
        Me.Import.UseVisualStyleBackColor = True
        '
        'Export
        '
        Me.Export.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Export.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Export.Location = New System.Drawing.Point(120, 121)
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(75, 23)
        Me.Export.TabIndex = 3
        Me.Export.Text = "Export"
        Me.Export.UseVisualStyleBackColor = True
        '
        'Abbruch
        '
        Me.Abbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Abbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Abbruch.Location = New System.Drawing.Point(220, 121)
        Me.Abbruch.Name = "Abbruch"
        Me.Abbruch.Size = New System.Drawing.Size(75, 23)
        Me.Abbruch.TabIndex = 5
        Me.Abbruch.Text = "Abbruch"
        Me.Abbruch.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Importdatei :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Exportdatei :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SelectImportDatei
        '
        Me.SelectImportDatei.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectImportDatei.FlatAppearance.BorderSize = 0
        Me.SelectImportDatei.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SelectImportDatei.Location = New System.Drawing.Point(269, 10)
        Me.SelectImportDatei.Name = "SelectImportDatei"
        Me.SelectImportDatei.Size = New System.Drawing.Size(26, 23)
        Me.SelectImportDatei.TabIndex = 2
        Me.SelectImportDatei.Text = "..."
        Me.SelectImportDatei.UseVisualStyleBackColor = True
        '
        'SelectExportDatei
        '
        Me.SelectExportDatei.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectExportDatei.FlatAppearance.BorderSize = 0
        Me.SelectExportDatei.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SelectExportDatei.Location = New System.Drawing.Point(269, 41)
        Me.SelectExportDatei.Name = "SelectExportDatei"
        Me.SelectExportDatei.Size = New System.Drawing.Size(26, 23)
        Me.SelectExportDatei.TabIndex = 4
        Me.SelectExportDatei.Text = "..."
        Me.SelectExportDatei.UseVisualStyleBackColor = True
        '
        'ImportDatei
        '
        Me.ImportDatei.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImportDatei.Location = New System.Drawing.Point(82, 13)
        Me.ImportDatei.Name = "ImportDatei"
        Me.ImportDatei.ReadOnly = True
        Me.ImportDatei.Size = New System.Drawing.Size(183, 20)
        Me.ImportDatei.TabIndex = 7
        '
        'Exportdatei
        '
        Me.Exportdatei.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Exportdatei.Location = New System.Drawing.Point(82, 39)
        Me.Exportdatei.Name = "Exportdatei"
        Me.Exportdatei.ReadOnly = True
        Me.Exportdatei.Size = New System.Drawing.Size(184, 20)
        Me.Exportdatei.TabIndex = 8
        '
        'ImportExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 157)
        Me.Controls.Add(Me.Exportdatei)
        Me.Controls.Add(Me.ImportDatei)
        Me.Controls.Add(Me.SelectExportDatei)
        Me.Controls.Add(Me.SelectImportDatei)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Abbruch)
        Me.Controls.Add(Me.Export)
        Me.Controls.Add(Me.Import)
        Me.Name = "ImportExportForm"
        Me.ShowIcon = False
        Me.Text = "Excel - Import und Export der Metadaten "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Import As System.Windows.Forms.Button
    Private WithEvents Export As System.Windows.Forms.Button
    Private WithEvents Abbruch As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents SelectImportDatei As System.Windows.Forms.Button
    Private WithEvents SelectExportDatei As System.Windows.Forms.Button
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents ImportDatei As System.Windows.Forms.TextBox
    Private WithEvents Exportdatei As System.Windows.Forms.TextBox
End Class
