' Proposes the file name and template for a part created in place from the active Solid Edge
' document, using the same frmAssiDateiname helper as the copy dialog. Original derives a .par
' path from the document's full name via FFDocument.DeleteMaster. The Load handler then aligns the
' label, ButtonAssi.Tag and the helper's extension with Template, and first asks for a template
' while it is still a wildcard. Picking a template through VorlagendateiAuswaehlen swaps the
' extension of Filename and remembers the choice in the configuration.
Imports FastFinderCommons.Configuration

Friend Class CreateInPlacePartForm
    ''' <summary>
    ''' Created once in the constructor and reused for automatic generation in Load and for every
    ''' helper dialog.
    ''' </summary>
    Dim frmAssiDateiname As frmAssiDateiname

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.frmAssiDateiname = New frmAssiDateiname
    End Sub

    Public Overridable WriteOnly Property Original() As FFDocument
        Set(ByVal value As FFDocument)

            ' Only a saved document, whose FullName differs from its Name, sets the fields. For an
            ' unsaved one they are left as they were.
            If (value.SEDocument.FullName = value.SEDocument.Name) Then
                'Wenn die Datei noch nicht gespeichert wurde

            Else
                Me.TextBoxFilename.Text = ""
                Me.OriginalFolder = Nothing
                Me.Text = "Fastfinder : Vor Ort erstellen"
                ' Example: if DeleteMaster returns C:\w\b.asm, Filename becomes C:\w\b.par.
                Me.Filename = System.IO.Path.ChangeExtension(FFDocument.DeleteMaster(value.SEDocument.FullName), ".par")
            End If
            'Erweiterung:
            Me.ButtonAssi.Tag = System.IO.Path.GetExtension(Me.Filename)

        End Set
    End Property

    Private Sub ButtonAssi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAssi.Click

        Dim ext As String
        With Me.frmAssiDateiname
            ' The extension is taken from the typed name first, then from ButtonAssi.Tag, and is
            ' empty if neither exists.
            If Me.TextBoxFilename.Text <> "" Then
                ext = System.IO.Path.GetExtension(Me.TextBoxFilename.Text)
            Else
                If Not Me.ButtonAssi.Tag Is Nothing Then
                    ext = Me.ButtonAssi.Tag.ToString
                Else
                    ext = ""
                End If
            End If
            .Erweiterung = ext
            .Connection = Me.Connection
            ' Shown modally without an owner. Only OK replaces the text box with the generated
            ' name.
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.TextBoxFilename.Text = .GenFilename
            End If
        End With
    End Sub

    Private Sub BtnVorlage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnVorlage.Click
        VorlagendateiAuswaehlen()
    End Sub

    Private Sub VorlagendateiAuswaehlen()
        ' The dialog starts at the current template's name and folder.
        Me.OpenFileDialog1.FileName = System.IO.Path.GetFileName(Me.Template)
        Me.OpenFileDialog1.InitialDirectory = System.IO.Path.GetDirectoryName(Me.Template)
        Me.OpenFileDialog1.Title = "Vorlagendatei auswählen"
        If Me.OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Template = Me.OpenFileDialog1.FileName
            ' Example: Filename C:\x\teil.par and template C:\t\blech.psm give C:\x\teil.psm.
            Me.Filename = System.IO.Path.ChangeExtension(Me.Filename, System.IO.Path.GetExtension(Me.Template))
            Me.Label2.Text = "Vorlage :          " & System.IO.Path.GetFileName(Me.Template)
            Me.ButtonAssi.Tag = System.IO.Path.GetExtension(Me.Template)
            'Erweiterung der Vorlage abspeichern
            If Data.seApp.ActiveDocumentType = SolidEdgeFramework.DocumentTypeConstants.igSyncAssemblyDocument Then
                ' Only a confirmed choice is remembered. It is stored as LastPar when the active
                ' document is a synchronous assembly, otherwise as LastPsm.
                Data.Config.AsString(ConfigItem.LastPar, Nothing) = Me.Template
            Else
                Data.Config.AsString(ConfigItem.LastPsm, Nothing) = Me.Template
            End If
        End If
    End Sub

    Private Sub CreateInPlacePartForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A template ending in *.* is only a pattern, so the user must pick a real file before the
        ' fields are filled.
        If Me.Template.ToLower.EndsWith("*.*") Then
            VorlagendateiAuswaehlen()
        End If
        Me.Label2.Text = "Vorlage :          " & System.IO.Path.GetFileName(Me.Template)
        ' When Original is assigned before the form loads, this replaces the Tag it set with the
        ' template's extension.
        Me.ButtonAssi.Tag = System.IO.Path.GetExtension(Me.Template)
        Me.frmAssiDateiname.Erweiterung = System.IO.Path.GetExtension(Me.Template)
        Me.frmAssiDateiname.Connection = Me.Connection

        If Data.Config.AsBoolean(ConfigItem.AutoGenerateFilename, Nothing) Then
            Me.frmAssiDateiname.AutoGenerateFileName()
            Me.TextBoxFilename.Text = Me.frmAssiDateiname.GenFilename
        Else
            ' Without automatic naming the text box shows the full Filename path with the
            ' template's extension, not only a file name.
            Me.TextBoxFilename.Text = System.IO.Path.ChangeExtension(Me.Filename, System.IO.Path.GetExtension(Me.Template))
        End If
    End Sub
End Class
