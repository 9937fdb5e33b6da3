<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewRevisionForm
    Inherits FFedge.CopyFilenameForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents Label4 As System.Windows.Forms.Label
    Protected WithEvents CheckBoxGenRevision As System.Windows.Forms.CheckBox
    Protected WithEvents TextBoxRevText As System.Windows.Forms.TextBox
    Protected WithEvents CheckBoxGenFilename As System.Windows.Forms.CheckBox
    Protected WithEvents tbRevision As System.Windows.Forms.TextBox

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBoxRevText = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbRevision = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CheckBoxGenFilename = New System.Windows.Forms.CheckBox
        Me.CheckBoxGenRevision = New System.Windows.Forms.CheckBox
        Me.PanelSpecials.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonAssi
        '
        Me.ButtonAssi.Name = "ButtonAssi"
        Me.ButtonAssi.Size = New System.Drawing.Size(88, 23)
        Me.ButtonAssi.Text = "Vom Original"
        Me.ButtonAssi.Visible = False
        '
        'ButtonWatchFolder
        '
        Me.ButtonWatchFolder.Name = "ButtonWatchFolder"
        Me.ButtonWatchFolder.Size = New System.Drawing.Size(88, 84)
        Me.ButtonWatchFolder.Tag = "C:\Daten\SolidEdge"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(402, 360)
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ButtonOriginalFolder
        '
        Me.ButtonOriginalFolder.Name = "ButtonOriginalFolder"
        Me.ButtonOriginalFolder.Size = New System.Drawing.Size(88, 59)
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(304, 360)
        Me.ButtonOK.Name = "ButtonOK"
        '
        'LabelSearch
        '
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(88, 16)
        '
        'ButtonWorkingDir
        '
        Me.ButtonWorkingDir.Location = New System.Drawing.Point(88, 0)
        Me.ButtonWorkingDir.Name = "ButtonWorkingDir"
        Me.ButtonWorkingDir.Size = New System.Drawing.Size(88, 84)
        Me.ButtonWorkingDir.Tag = Nothing
        '
        'ButtonOrdnerwahl
        '
        Me.ButtonOrdnerwahl.Location = New System.Drawing.Point(88, 0)
        Me.ButtonOrdnerwahl.Name = "ButtonOrdnerwahl"
        Me.ButtonOrdnerwahl.Size = New System.Drawing.Size(88, 84)
        '
        'LBLOrdner
        '
        Me.LBLOrdner.Location = New System.Drawing.Point(104, 136)
        Me.LBLOrdner.Name = "LBLOrdner"
        Me.LBLOrdner.Size = New System.Drawing.Size(384, 20)
        '
        'ButtonCheckDB
        '
        Me.ButtonCheckDB.Location = New System.Drawing.Point(368, 184)
        Me.ButtonCheckDB.Name = "ButtonCheckDB"
        '
        'CheckBoxInArbeit
        '
        Me.CheckBoxInArbeit.Location = New System.Drawing.Point(8, 368)
        Me.CheckBoxInArbeit.Name = "CheckBoxInArbeit"
        '
        'TextBoxFilename
        '
        Me.TextBoxFilename.Location = New System.Drawing.Point(104, 160)
        Me.TextBoxFilename.Name = "TextBoxFilename"
        Me.TextBoxFilename.Size = New System.Drawing.Size(384, 20)
        '
        'Label2
        '
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 20)
        '
        'PanelSpecials
        '
        Me.PanelSpecials.Location = New System.Drawing.Point(8, 24)
        Me.PanelSpecials.Name = "PanelSpecials"
        Me.PanelSpecials.Size = New System.Drawing.Size(480, 88)
        '
        'LabelFilename
        '
        Me.LabelFilename.Name = "LabelFilename"
        Me.LabelFilename.Size = New System.Drawing.Size(96, 20)
        '
        'CheckBoxDefault
        '
        Me.CheckBoxDefault.Location = New System.Drawing.Point(8, 344)
        Me.CheckBoxDefault.Name = "CheckBoxDefault"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(104, 312)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(384, 32)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Sie können diesen Text auch noch später über den Menüpunkt ""FastFinder"", ""Metadat" & _
            "en"" bearbeiten."
        '
        'TextBoxRevText
        '
        Me.TextBoxRevText.AcceptsReturn = True
        Me.TextBoxRevText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRevText.Location = New System.Drawing.Point(104, 240)
        Me.TextBoxRevText.MaxLength = 255
        Me.TextBoxRevText.Multiline = True
        Me.TextBoxRevText.Name = "TextBoxRevText"
        Me.TextBoxRevText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxRevText.Size = New System.Drawing.Size(384, 64)
        Me.TextBoxRevText.TabIndex = 33
        Me.TextBoxRevText.Text = "TextBox1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 56)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Beschreibung der Änderungen:"
        '
        'tbRevision
        '
        Me.tbRevision.Location = New System.Drawing.Point(104, 216)
        Me.tbRevision.Name = "tbRevision"
        Me.tbRevision.Size = New System.Drawing.Size(80, 20)
        Me.tbRevision.TabIndex = 31
        Me.tbRevision.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 216)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 20)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Revision:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBoxGenFilename
        '
        Me.CheckBoxGenFilename.Location = New System.Drawing.Point(104, 184)
        Me.CheckBoxGenFilename.Name = "CheckBoxGenFilename"
        Me.CheckBoxGenFilename.Size = New System.Drawing.Size(200, 20)
        Me.CheckBoxGenFilename.TabIndex = 15
        Me.CheckBoxGenFilename.Text = "von Original und Revision ableiten"
        '
        'CheckBoxGenRevision
        '
        Me.CheckBoxGenRevision.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxGenRevision.Location = New System.Drawing.Point(192, 216)
        Me.CheckBoxGenRevision.Name = "CheckBoxGenRevision"
        Me.CheckBoxGenRevision.Size = New System.Drawing.Size(296, 20)
        Me.CheckBoxGenRevision.TabIndex = 32
        '
        'NewRevisionForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(498, 392)
        Me.Controls.Add(Me.CheckBoxGenFilename)
        Me.Controls.Add(Me.CheckBoxGenRevision)
        Me.Controls.Add(Me.tbRevision)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBoxRevText)
        Me.Name = "NewRevisionForm"
        Me.Controls.SetChildIndex(Me.LBLOrdner, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.PanelSpecials, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxDefault, 0)
        Me.Controls.SetChildIndex(Me.ButtonAssi, 0)
        Me.Controls.SetChildIndex(Me.LabelSearch, 0)
        Me.Controls.SetChildIndex(Me.LabelFilename, 0)
        Me.Controls.SetChildIndex(Me.TextBoxFilename, 0)
        Me.Controls.SetChildIndex(Me.ButtonOK, 0)
        Me.Controls.SetChildIndex(Me.ButtonCancel, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxInArbeit, 0)
        Me.Controls.SetChildIndex(Me.ButtonCheckDB, 0)
        Me.Controls.SetChildIndex(Me.TextBoxRevText, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.tbRevision, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxGenRevision, 0)
        Me.Controls.SetChildIndex(Me.CheckBoxGenFilename, 0)
        Me.PanelSpecials.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Label5 As System.Windows.Forms.Label
End Class
