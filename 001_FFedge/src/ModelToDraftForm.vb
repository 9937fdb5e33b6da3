' Setting Document reads the draft's first model and adds one list row for each value that is not
' empty. Each row holds a PropertySpec in its Tag. Results later collects the Tags of the ticked
' rows, in list order. The rows are added in a fixed order: the fixed text fields, then one alias
' row and one main value row per DLM.Hauptwert member, then the model's BenDef custom properties.
' The list is filled only inside the Document setter, so Document must be set before the dialog is
' shown.
Imports FastFinderCommons
Imports FastFinderCommons.FilterTypes

''' <summary>
''' Lists the values of a draft's first model, so that the user can tick those the draft takes
''' over. Document is the draft; after OK, Results holds one PropertySpec per ticked value.
''' </summary>
Friend Class ModelToDraftForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kind says which type field applies. String uses StringType, Number uses NumberType and
    ''' CustomProperty uses Custom, and the other type fields keep their defaults. Value is the
    ''' model's text shown in the second column.
    ''' </summary>
    Friend Class PropertySpec
        Public Enum SpecKind
            [String]
            Number
            CustomProperty
        End Enum

        Public Kind As SpecKind
        Public Value As String
        Public StringType As FilterStringField.FieldType
        Public NumberType As FilterNumberField.FieldType
        Public Custom As FFDocument.CustomProperty
    End Class

    Private sDocument As FFDocument

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills the list from the model; only values that are not empty are offered.
    ''' </summary>
    Public Property Document() As FFDocument
        Get
            Return sDocument
        End Get
        Set(ByVal Value As FFDocument)
            sDocument = Value
            ' Clearing first means that setting Document again replaces the rows instead of adding
            ' to them.
            ListViewValues.Items.Clear()
            Dim modelDoc As SolidEdgeFramework.SolidEdgeDocument = Value.FirstModel
            ' Without a model no rows are added, so Results is empty.
            If modelDoc Is Nothing Then
                LabelModel.Text = "Die Zeichnung verweist auf kein Modell."
                Exit Property
            End If
            Dim model As New FFDocument(modelDoc)
            LabelModel.Text = "Werte aus " & model.Filename

            With model
                AddString("Dokumentbezeichnung", .DokuBez, FilterStringField.FieldType.DocumentBezeichnung)
                AddString("Artikelnummer", .ArtikelNr, FilterStringField.FieldType.ANr)
                AddString("Revision", .RevBez, FilterStringField.FieldType.RevisionText)
                AddString("Revisionsbeschreibung", .RevText, FilterStringField.FieldType.RevisionBeschreibung)
                AddString("Projekt", .Projekt, FilterStringField.FieldType.Projekt)
                AddString("Benennung 1", .Benennung1, FilterStringField.FieldType.Benennung1)
                AddString("Benennung 2", .Benennung2, FilterStringField.FieldType.Benennung2)
                AddString("Benennung 3", .Benennung3, FilterStringField.FieldType.Benennung3)
                AddString("Titel", .Titel, FilterStringField.FieldType.Titel)
                AddString("Thema", .Thema, FilterStringField.FieldType.Thema)
                AddString("Manager", .Manager, FilterStringField.FieldType.Verantwortlich)
                AddString("Firma", .Firma, FilterStringField.FieldType.Firma)
                AddString("Kategorie", .Kategorie, FilterStringField.FieldType.Kategorie)
                AddString("Schlüsselwörter", .Stichwörter, FilterStringField.FieldType.Schlüsselwörter)
                AddString("Kommentar", .Kommentar, FilterStringField.FieldType.Anmerkungen)
                For Each hw As DLM.Hauptwert In [Enum].GetValues(GetType(DLM.Hauptwert))
                    ' The alias field type is looked up by name. A Hauptwert member named A needs
                    ' a FilterStringField.FieldType member named Alias_A, otherwise Enum.Parse
                    ' throws an ArgumentException.
                    AddString("Bezeichnung " & hw.ToString, .GetHauptwertAlias(hw), CType([Enum].Parse(GetType(FilterStringField.FieldType), "Alias_" & hw.ToString), FilterStringField.FieldType))
                Next
                For Each hw As DLM.Hauptwert In [Enum].GetValues(GetType(DLM.Hauptwert))
                    Dim spec As New PropertySpec
                    spec.Kind = PropertySpec.SpecKind.Number
                    spec.Value = .GetHauptwert(hw)
                    ' The same lookup by name is done with the prefix HW_ in
                    ' FilterNumberField.FieldType.
                    spec.NumberType = CType([Enum].Parse(GetType(FilterNumberField.FieldType), "HW_" & hw.ToString), FilterNumberField.FieldType)
                    AddSpec("Hauptwert " & hw.ToString, spec)
                Next
                For Each cp As FFDocument.CustomProperty In .BenDef
                    Dim spec As New PropertySpec
                    spec.Kind = PropertySpec.SpecKind.CustomProperty
                    spec.Custom = cp
                    ' A property without a value leaves spec.Value at Nothing, so AddSpec drops
                    ' it.
                    If Not cp.Value Is Nothing Then spec.Value = cp.ValueAsString
                    AddSpec(cp.Name & " (Benutzerdefiniert)", spec)
                Next
            End With
        End Set
    End Property

    ''' <summary>
    ''' The ticked values, each a PropertySpec.
    ''' </summary>
    Public ReadOnly Property Results() As ArrayList
        Get
            Dim result As New ArrayList
            For Each lvi As ListViewItem In ListViewValues.Items
                ' The Tags are returned as they are, so the caller gets the same PropertySpec
                ' objects that AddSpec created.
                If lvi.Checked Then result.Add(lvi.Tag)
            Next
            Return result
        End Get
    End Property

    Private Sub AddString(ByVal Caption As String, ByVal Value As String, ByVal StringType As FilterStringField.FieldType)
        Dim spec As New PropertySpec
        spec.Kind = PropertySpec.SpecKind.String
        spec.Value = Value
        spec.StringType = StringType
        AddSpec(Caption, spec)
    End Sub

    Private Sub AddSpec(ByVal Caption As String, ByVal Spec As PropertySpec)
        ' This is the only filter for empty values. A spec skipped here gets no row and so can
        ' never appear in Results.
        If Spec.Value Is Nothing OrElse Spec.Value = "" Then Return
        Dim lvi As ListViewItem = ListViewValues.Items.Add(Caption)
        lvi.SubItems.Add(Spec.Value)
        ' The Tag is the only link from a row back to its spec.
        lvi.Tag = Spec
    End Sub

    Private Sub CheckBoxAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAll.CheckedChanged
        For Each lvi As ListViewItem In ListViewValues.Items
            ' Unticking the box also unticks every row, including rows the user ticked by hand.
            lvi.Checked = CheckBoxAll.Checked
        Next
    End Sub

    Private WithEvents LabelModel As System.Windows.Forms.Label
    Private WithEvents ListViewValues As System.Windows.Forms.ListView
    Private WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnValue As System.Windows.Forms.ColumnHeader
    Private WithEvents CheckBoxAll As System.Windows.Forms.CheckBox
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.LabelModel = New System.Windows.Forms.Label
        Me.ListViewValues = New System.Windows.Forms.ListView
        Me.ColumnName = New System.Windows.Forms.ColumnHeader
        Me.ColumnValue = New System.Windows.Forms.ColumnHeader
        Me.CheckBoxAll = New System.Windows.Forms.CheckBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelModel
        '
        Me.LabelModel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelModel.Location = New System.Drawing.Point(12, 9)
        Me.LabelModel.Name = "LabelModel"
        Me.LabelModel.Size = New System.Drawing.Size(420, 20)
        '
        'ListViewValues
        '
        Me.ListViewValues.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewValues.CheckBoxes = True
        Me.ListViewValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName, Me.ColumnValue})
        Me.ListViewValues.FullRowSelect = True
        Me.ListViewValues.Location = New System.Drawing.Point(12, 32)
        Me.ListViewValues.Name = "ListViewValues"
        Me.ListViewValues.Size = New System.Drawing.Size(420, 280)
        Me.ListViewValues.TabIndex = 0
        Me.ListViewValues.View = System.Windows.Forms.View.Details
        '
        'ColumnName
        '
        Me.ColumnName.Text = "Eigenschaft"
        Me.ColumnName.Width = 160
        '
        'ColumnValue
        '
        Me.ColumnValue.Text = "Wert im Modell"
        Me.ColumnValue.Width = 240
        '
        'CheckBoxAll
        '
        Me.CheckBoxAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAll.Location = New System.Drawing.Point(12, 322)
        Me.CheckBoxAll.Name = "CheckBoxAll"
        Me.CheckBoxAll.Size = New System.Drawing.Size(200, 23)
        Me.CheckBoxAll.TabIndex = 1
        Me.CheckBoxAll.Text = "alle auswählen"
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(276, 322)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "Übernehmen"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(357, 322)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Abbrechen"
        '
        'ModelToDraftForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(444, 357)
        Me.Controls.Add(Me.LabelModel)
        Me.Controls.Add(Me.ListViewValues)
        Me.Controls.Add(Me.CheckBoxAll)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.MinimizeBox = False
        Me.Name = "ModelToDraftForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Werte aus dem Modell übernehmen"
        Me.ResumeLayout(False)
    End Sub
End Class
