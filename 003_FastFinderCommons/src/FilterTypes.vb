Namespace FilterTypes

    ''' <summary>A text field of a document that a value can be taken over into.</summary>
    Public Class FilterStringField
        Public Enum FieldType
            DocumentBezeichnung
            ANr
            MetOk_RevisionBeschreibung
            RevisionText
            RevisionBeschreibung
            Projekt
            Benennung1
            Benennung2
            Benennung3
            Titel
            Thema
            Verantwortlich
            Firma
            Kategorie
            Schlüsselwörter
            Anmerkungen
            Alias_A
            Alias_B
            Alias_C
            Alias_D
            Alias_E
            Alias_F
            Alias_G
        End Enum
    End Class

    ''' <summary>A number field of a document: the main values A to G.</summary>
    Public Class FilterNumberField
        Public Enum FieldType
            HW_A
            HW_B
            HW_C
            HW_D
            HW_E
            HW_F
            HW_G
        End Enum
    End Class

End Namespace
