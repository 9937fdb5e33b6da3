''' <summary>
''' The layout of the FastFinder database: every table the parts use, with the column types their
''' statements need. CreateDatabaseForm builds "CREATE TABLE Name (field TypeSpec, ... MoreArgs)"
''' from it and adds missing columns with "ALTER TABLE Name ADD field TypeSpec".
''' </summary>
Partial Public Class DLM

    Public Class FieldSpec
        Public ReadOnly Name As String
        Public ReadOnly TypeSpec As String

        Public Sub New(ByVal Name As String, ByVal TypeSpec As String)
            Me.Name = Name
            Me.TypeSpec = TypeSpec
        End Sub
    End Class

    Public Class TableSpec
        Public ReadOnly Name As String
        Public ReadOnly Fields As FieldSpec()
        ''' <summary>Follows the last field inside the parentheses, e.g. ", PRIMARY KEY (a, b)".</summary>
        Public ReadOnly MoreArgs As String
        ''' <summary>When set, run as "ALTER TABLE Name ADD AlterAdd" after the table is created.</summary>
        Public ReadOnly AlterAdd As String

        Public Sub New(ByVal Name As String, ByVal Fields As FieldSpec(), Optional ByVal MoreArgs As String = Nothing, Optional ByVal AlterAdd As String = Nothing)
            Me.Name = Name
            Me.Fields = Fields
            Me.MoreArgs = MoreArgs
            Me.AlterAdd = AlterAdd
        End Sub
    End Class

    ''' <summary>Fields from pairs of name and type.</summary>
    Private Shared Function FieldList(ByVal ParamArray NamesAndTypes As String()) As FieldSpec()
        Dim result As New List(Of FieldSpec)
        For i As Integer = 0 To NamesAndTypes.Length - 1 Step 2
            result.Add(New FieldSpec(NamesAndTypes(i), NamesAndTypes(i + 1)))
        Next
        Return result.ToArray()
    End Function

    ''' <summary>The documents. Data.SaveDocToDB gives one "@" parameter per field.</summary>
    Public Shared ReadOnly SldEdgeDoksSpec As TableSpec = New TableSpec("DLM_SldEdgeDoks", FieldList(
        "DokID", "UNIQUEIDENTIFIER NOT NULL", "DokuBez", "NVARCHAR(255)", "RevBez", "NVARCHAR(10)",
        "ArtikelNr", "NVARCHAR(123)", "Dateiname", "NVARCHAR(255)", "Typ", "NVARCHAR(15)",
        "filename", "NVARCHAR(2047)", "Status", "INT", "DLM_SE", "NVARCHAR(15)",
        "Erstellt", "DATETIME", "Autor", "NVARCHAR(123)", "Gespeichert", "DATETIME", "Bearbeiter", "NVARCHAR(255)",
        "InArbeit", "NVARCHAR(63)", "InArbeit_von", "NVARCHAR(123)", "Revision", "NVARCHAR(63)",
        "Revision_von", "NVARCHAR(123)", "Revision_Text", "NVARCHAR(255)", "Freigegeben", "NVARCHAR(63)",
        "Freigegeben_von", "NVARCHAR(123)", "EintragDB", "DATETIME", "EintragDB_Von", "NVARCHAR(123)",
        "Projekt", "NVARCHAR(123)", "Material", "NVARCHAR(123)", "Gewicht", "DECIMAL(18,6)",
        "Titel", "NVARCHAR(123)", "Thema", "NVARCHAR(123)", "Manager", "NVARCHAR(123)", "Firma", "NVARCHAR(123)",
        "Kategorie", "NVARCHAR(123)", "Stichwoerter", "NVARCHAR(511)", "Kommentar", "NVARCHAR(1200)",
        "Vorlage", "NVARCHAR(123)",
        "EbeneA", "NVARCHAR(123)", "EbeneB", "NVARCHAR(123)", "EbeneC", "NVARCHAR(123)", "EbeneD", "NVARCHAR(123)", "EbeneE", "NVARCHAR(123)",
        "Benennung1", "NVARCHAR(123)", "Benennung2", "NVARCHAR(123)", "Benennung3", "NVARCHAR(123)",
        "KategorieA", "NVARCHAR(123)", "KategorieB", "NVARCHAR(123)", "KategorieC", "NVARCHAR(123)", "KategorieD", "NVARCHAR(123)", "KategorieE", "NVARCHAR(123)",
        "Kategorisiert", "DATETIME", "Kategorisiert_von", "NVARCHAR(123)",
        "hwa", "DECIMAL(18,3)", "hwb", "DECIMAL(18,3)", "hwc", "DECIMAL(18,3)", "hwd", "DECIMAL(18,3)",
        "hwe", "DECIMAL(18,3)", "hwf", "DECIMAL(18,3)", "hwg", "DECIMAL(18,3)",
        "Alias_a", "NVARCHAR(123)", "Alias_b", "NVARCHAR(123)", "Alias_c", "NVARCHAR(123)", "Alias_d", "NVARCHAR(123)",
        "Alias_e", "NVARCHAR(123)", "Alias_f", "NVARCHAR(123)", "Alias_g", "NVARCHAR(123)",
        "F_02_leer", "NVARCHAR(15) NULL", "F_03_leer", "NVARCHAR(15) NULL", "F_04_leer", "NVARCHAR(15) NULL",
        "F_05_leer", "NVARCHAR(15) NULL", "F_06_leer", "NVARCHAR(15) NULL",
        "InArbeit_ReadOnly", "NVARCHAR(63) NULL", "InArbeit_von_ReadOnly", "NVARCHAR(123) NULL",
        "Freigegeben_ReadOnly", "NVARCHAR(63) NULL", "Freigegeben_von_ReadOnly", "NVARCHAR(123) NULL"),
        ", PRIMARY KEY (DokID)")

    ''' <summary>
    ''' Every table. The rows that belong to a document go with its DLM_SldEdgeDoks row (ON DELETE CASCADE), since
    ''' its writers delete only that row. The link and open-document tables have keys so that a repeated row fails with
    ''' error 2627, which their writers skip; their file name key columns take 440 characters,
    ''' which holds any Windows path and keeps the key within SQL Server's 900 bytes.
    ''' </summary>
    Public Shared ReadOnly Tables As TableSpec() = {
        New TableSpec("DLM_DBStatus", FieldList("Version", "NVARCHAR(15)", "Zustand", "NVARCHAR(15)", "EintragDB", "DATETIME")),
        SldEdgeDoksSpec,
        New TableSpec("DLM_SldEdgeDoksBenutzDef", FieldList("DokID", "UNIQUEIDENTIFIER NOT NULL", "DokTyp", "NVARCHAR(15)",
            "Name", "NVARCHAR(123)", "Wert", "NVARCHAR(2047)", "Typ", "NVARCHAR(63)"),
            ", FOREIGN KEY (DokID) REFERENCES DLM_SldEdgeDoks (DokID) ON DELETE CASCADE"),
        New TableSpec("DLM_SldEdgeDoksPreview", FieldList("DokID", "UNIQUEIDENTIFIER NOT NULL", "Filename", "NVARCHAR(2047)",
            "Preview", "IMAGE", "StandPreview", "NVARCHAR(15)", "EintragDB", "DATETIME"), ", PRIMARY KEY (DokID), FOREIGN KEY (DokID) REFERENCES DLM_SldEdgeDoks (DokID) ON DELETE CASCADE"),
        New TableSpec("DLM_VerbAssembPart", FieldList("AssembDokId", "UNIQUEIDENTIFIER NOT NULL", "AssembDateiname", "NVARCHAR(255)",
            "Assembfilename", "NVARCHAR(2047)", "PartDateiname", "NVARCHAR(255)", "Partfilename", "NVARCHAR(440) NOT NULL"),
            ", PRIMARY KEY (AssembDokId, Partfilename), FOREIGN KEY (AssembDokId) REFERENCES DLM_SldEdgeDoks (DokID) ON DELETE CASCADE"),
        New TableSpec("DLM_VerbDraftModell", FieldList("DraftDokId", "UNIQUEIDENTIFIER NOT NULL", "DraftDateiname", "NVARCHAR(255)",
            "Draftfilename", "NVARCHAR(2047)", "ModellDateiname", "NVARCHAR(255)", "Modellfilename", "NVARCHAR(440) NOT NULL"),
            ", PRIMARY KEY (DraftDokId, Modellfilename), FOREIGN KEY (DraftDokId) REFERENCES DLM_SldEdgeDoks (DokID) ON DELETE CASCADE"),
        New TableSpec("DLM_OpenDoks", FieldList("Dateiname", "NVARCHAR(255)", "Filename", "NVARCHAR(440) NOT NULL",
            "Rechner", "NVARCHAR(63) NOT NULL", "Anwender", "NVARCHAR(123)", "EintragDB", "DATETIME"),
            ", PRIMARY KEY (Filename, Rechner)"),
        New TableSpec("DLM_Ini2", FieldList("Benutzer", "NVARCHAR(255) NOT NULL", "Name", "NVARCHAR(63) NOT NULL",
            "AsBoolean", "BIT NULL", "AsInteger", "INT NULL", "AsString", "NVARCHAR(4000) NULL", "AsObject", "NTEXT NULL"),
            ", PRIMARY KEY (Benutzer, Name)"),
        KategorienSpec("DLM_Kategorien_Bauteile"),
        KategorienSpec("DLM_Kategorien_Baugruppen"),
        KategorienSpec("DLM_Kategorien_Draft"),
        New TableSpec("DLM_Schriftkopf", FieldList("Name", "NVARCHAR(63)", "ID_Nr", "NVARCHAR(16) DEFAULT ''",
            "Bezeichnung", "NVARCHAR(63)", "Ja_Nein", "BIT DEFAULT 0", "UrsprungX", "FLOAT", "UrsprungY", "FLOAT",
            "Breite", "FLOAT", "Hoehe", "FLOAT", "MaxZeichen", "FLOAT", "L_Z_R", "NVARCHAR(1)", "Schriftart", "NVARCHAR(63)",
            "Schriftgrad", "FLOAT", "Fett", "BIT DEFAULT 0", "Kursiv", "BIT DEFAULT 0", "Unterstrichen", "BIT DEFAULT 0", "Farbe", "FLOAT")),
        New TableSpec("DLM_Blattformat", FieldList("Template", "NVARCHAR(63)", "Blattformat", "NVARCHAR(63)",
            "VersatzX", "FLOAT", "VersatzY", "FLOAT", "Schriftkopftabelle", "NVARCHAR(63)", "F_01_leer", "NVARCHAR(15) NULL"))
    }

    ''' <summary>A category tree: keys A to E (-1 below the entry's level), its name, and one description per Hauptwert.</summary>
    Private Shared Function KategorienSpec(ByVal Name As String) As TableSpec
        Dim fields As New List(Of FieldSpec)(FieldList("Kategorie_A", "INT NOT NULL", "Kategorie_B", "INT NOT NULL",
            "Kategorie_C", "INT NOT NULL", "Kategorie_D", "INT NOT NULL", "Kategorie_E", "INT NOT NULL", "Bezeichnung", "NVARCHAR(63)"))
        For Each hw As Hauptwert In [Enum].GetValues(GetType(Hauptwert))
            fields.Add(New FieldSpec(HauptwertDescrColumn(hw), "NVARCHAR(123)"))
        Next
        Return New TableSpec(Name, fields.ToArray(), ", PRIMARY KEY (Kategorie_A, Kategorie_B, Kategorie_C, Kategorie_D, Kategorie_E)")
    End Function

End Class
