''' <summary>
''' Command identifiers stored as Byte values, numbered from zero in declaration order.
''' </summary>
Friend Enum FFEdgeCommand As Byte
    Metadaten
    ImportExport
    Kategorisierung
    Schriftkopf
    Massstab
    SaveAsOrKopie
    Revision
    Pruefung
    Freigabe
    AutoUpdate
    inDB
    über
End Enum
