' Shows a document's identifying fields in a user control. Assigning Document fills the text boxes
' and status from that document, and takes the label captions and tooltips from configuration.
Imports FastFinderCommons.Configuration

Friend Class KennungView
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each assignment refills all fields. The document is not kept, so later changes to it show
    ''' only after it is assigned again, and Value must not be Nothing.
    ''' </summary>
    Public WriteOnly Property Document() As FFDocument
        Set(ByVal Value As FFDocument)
            Me.LabelDokuBez.Text = Data.Config.AsString(ConfigItem.DokuBez, Nothing)
            Me.ToolTip.SetToolTip(Me.LabelDokuBez, Data.Config.AsString(ConfigItem.DokuBez, Nothing))
            Me.ToolTip.SetToolTip(Me.TextBoxDokuBez, Data.Config.AsString(ConfigItem.DokuBez, Nothing))
            Me.LabelArtikelNr.Text = Data.Config.AsString(ConfigItem.ArtikelNr, Nothing)
            Me.ToolTip.SetToolTip(Me.LabelArtikelNr, Data.Config.AsString(ConfigItem.ArtikelNr, Nothing))

            Me.TextBoxDokuBez.Text = Value.DokuBez
            Me.TextBoxRevBez.Text = Value.RevBez
            Me.TextBoxArtikelNr.Text = Value.ArtikelNr
            Me.LabelStatus.Status = Value.Status
            ' Only the file name is shown, so "C:\docs\a.pdf" appears as "a.pdf", while the
            ' tooltip keeps the full path.
            Me.TextBoxDateiname.Text = System.IO.Path.GetFileName(Value.Filename)
            Me.ToolTip.SetToolTip(Me.TextBoxDateiname, Value.Filename)
        End Set
    End Property
End Class
