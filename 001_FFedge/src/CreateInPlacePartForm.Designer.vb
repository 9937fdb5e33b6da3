Partial Friend Class CreateInPlacePartForm
    Inherits FFedge.FileForm

    'Overrides the base class's Dispose method to dispose
    'the object's components
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Visual Basic Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Protected WithEvents ButtonAssi As System.Windows.Forms.Button
    Protected WithEvents BtnVorlage As System.Windows.Forms.Button
    Private WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    'NOTE: The following procedure is required by the
    'Visual Basic Windows Form Designer. It can be modified
    'using the Visual Basic Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonAssi = New System.Windows.Forms.Button
        Me.BtnVorlage = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PanelSpecials.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSpecials
        '
        Me.PanelSpecials.Size = New System.Drawing.Size(353, 80)
        '
        'ButtonWatchFolder
        '
        Me.ButtonWatchFolder.Tag = "S:\"
        '
        'ButtonWorkingDir
        '
        Me.ButtonWorkingDir.Location = New System.Drawing.Point(0, 64)
        Me.ButtonWorkingDir.Tag = "S:\Projekte\2_ZUSAMMENBAU"
        '
        'ButtonOrdnerwahl
        '
        Me.ButtonOrdnerwahl.Location = New System.Drawing.Point(88, 0)
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Size = New System.Drawing.Size(352, 23)
        Me.Label2.Text = "gewählt:"
        '
        'CheckBoxDefault
        '
        Me.CheckBoxDefault.Size = New System.Drawing.Size(168, 20)
        Me.CheckBoxDefault.Text = "Ordner als Standard merken"
        '
        'ButtonCheckDB
        '
        Me.ButtonCheckDB.Location = New System.Drawing.Point(241, 184)
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(273, 240)
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(178, 240)
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Size = New System.Drawing.Size(281, 20)
        '
        'LBLOrdner
        '
        Me.LBLOrdner.Size = New System.Drawing.Size(281, 20)
        Me.LBLOrdner.Text = ""
        '
        'ButtonAssi
        '
        Me.ButtonAssi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonAssi.Location = New System.Drawing.Point(8, 184)
        Me.ButtonAssi.Name = "ButtonAssi"
        Me.ButtonAssi.Size = New System.Drawing.Size(75, 23)
        Me.ButtonAssi.TabIndex = 25
        Me.ButtonAssi.Text = "Assistent..."
        '
        'BtnVorlage
        '
        Me.BtnVorlage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnVorlage.Location = New System.Drawing.Point(240, 208)
        Me.BtnVorlage.Name = "BtnVorlage"
        Me.BtnVorlage.Size = New System.Drawing.Size(120, 23)
        Me.BtnVorlage.TabIndex = 97
        Me.BtnVorlage.Text = "Vorlage auswählen"
        '
        'CreateInPlacePartForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(368, 272)
        Me.Controls.Add(Me.BtnVorlage)
        Me.Controls.Add(Me.ButtonAssi)
        Me.Filename = "TextBox1"
        Me.Name = "CreateInPlacePartForm"
        Me.Controls.SetChildIndex(Me.LBLOrdner, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.PanelSpecials, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxDefault, 0)
        Me.Controls.SetChildIndex(Me.ButtonAssi, 0)
        Me.Controls.SetChildIndex(Me.BtnVorlage, 0)
        Me.Controls.SetChildIndex(Me.LabelSearch, 0)
        Me.Controls.SetChildIndex(Me.LabelFilename, 0)
        Me.Controls.SetChildIndex(Me.TextBoxFilename, 0)
        Me.Controls.SetChildIndex(Me.ButtonOK, 0)
        Me.Controls.SetChildIndex(Me.ButtonCancel, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxInArbeit, 0)
        Me.Controls.SetChildIndex(Me.ButtonCheckDB, 0)
        Me.PanelSpecials.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
