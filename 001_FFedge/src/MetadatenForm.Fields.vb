' Declares the controls of a metadata entry form as private WithEvents fields of a partial Form
' class, so that methods of the class can bind to their events with Handles clauses. Each field
' stays Nothing until a control is assigned to it. Assigning a new control to a field moves every
' Handles-bound handler from the old control to the new one, so a control must be assigned before
' its events can reach those handlers.
Partial Friend Class MetadatenForm
    Inherits System.Windows.Forms.Form

    Private WithEvents tbHWA As TextBox
    ''' <summary>
    ''' Seven labels and seven FastFinderCommons.AutoCompleteCombobox fields share the letters A to
    ''' G, one label and one box per letter.
    ''' </summary>
    Private WithEvents lblAliasG As Label
    Private WithEvents lblAliasF As Label
    Private WithEvents lblAliasE As Label
    Private WithEvents lblAliasD As Label
    Private WithEvents lblAliasC As Label
    Private WithEvents lblAliasB As Label
    Private WithEvents lblAliasA As Label
    Private WithEvents cbAliasG As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasF As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasE As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasD As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasC As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasB As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents cbAliasA As FastFinderCommons.AutoCompleteCombobox

    Private WithEvents TabPage3 As TabPage
    Private WithEvents Anmerkungen As TextBox
    Private WithEvents lblKommentar As Label
    Private WithEvents lblSchluesselwoerter As Label

    Private WithEvents lblKategorie As Label
    Private WithEvents lblManager As Label
    Private WithEvents lblFirma As Label

    Private WithEvents lblAutor As Label
    Private WithEvents lblTitel As Label
    Private WithEvents lblThema As Label
    ''' <summary>
    ''' Schlüsselwörter is the only MultiComboBox here, unlike the AutoCompleteCombobox fields
    ''' around it. Its name contains non-ASCII letters, which Visual Basic allows, so any code that
    ''' refers to it must use exactly that spelling.
    ''' </summary>
    Private WithEvents Schlüsselwörter As MultiComboBox
    Private WithEvents Kategorie As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Firma As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Manager As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Autor As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Thema As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Titel As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents TabPage2 As TabPage
    Private WithEvents Label4 As Label
    ''' <summary>
    ''' ErstelltDatumOriginal, ErstelltNameOriginal and Gewicht are plain TextBox fields rather than
    ''' combo boxes.
    ''' </summary>
    Private WithEvents ErstelltDatumOriginal As TextBox
    Private WithEvents ErstelltNameOriginal As TextBox
    Private WithEvents Gewicht As TextBox
    Private WithEvents lblErstelltAm As Label
    Private WithEvents lblErstelltVon As Label
    Private WithEvents Benennung3 As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Benennung2 As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Benennung1 As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents lblBenennung3 As Label
    Private WithEvents lblBenennung2 As Label
    Private WithEvents lblBenennung1 As Label
    Private WithEvents lblGewicht As Label
    Private WithEvents lblMaterial As Label
    Private WithEvents lblProjekt As Label
    Private WithEvents Material As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents Projekt As FastFinderCommons.AutoCompleteCombobox
    Private WithEvents TabPage1 As TabPage
    Private WithEvents Panel2 As Panel
    Private WithEvents picPreview As PictureBox
    ''' <summary>
    ''' RevBez, RevText, ANr and DokuBez are also plain TextBox fields.
    ''' </summary>
    Private WithEvents RevBez As TextBox
    Private WithEvents RevText As TextBox
    Private WithEvents ANr As TextBox
    Private WithEvents DokuBez As TextBox
    Private WithEvents lblRevision As Label
    Private WithEvents LabelRevInfo As Label
    Private WithEvents lblRevisionsbeschreibung As Label
    ''' <summary>
    ''' Because these buttons are declared WithEvents, their Click events can be bound with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents ButtonANrFromFile As Button
    Private WithEvents lblArtikelnummer As Label
    Private WithEvents ButtonDokuBezFromFile As Button
    Private WithEvents lblDokuBez As Label
    ''' <summary>
    ''' TabControl1 and the three TabPage fields declared above are all private to this form.
    ''' </summary>
    Private WithEvents TabControl1 As TabControl
    Private WithEvents BtnKategorisieren As System.Windows.Forms.Button
End Class
