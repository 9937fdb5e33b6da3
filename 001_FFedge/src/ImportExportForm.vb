' Copies properties of a Solid Edge document to and from an Excel workbook through OLE DB. Import
' and Export each load a property list (type-specific first, generic as fallback). GetFields turns
' its enabled rows into a column-to-value map, fills an index map used to find the workbook row,
' and fills a column-to-internal-name map. XLSWrite inserts or updates the row whose index column
' matches. XLSRead fetches that row, and SetFields writes it back into the document. The "?"
' placeholders are positional, so parameters must be added in the same dictionary order in which
' the SQL text lists the columns.
Imports System.Data.OleDb
Imports FastFinderCommons.Configuration

Friend Class ImportExportForm
    ''' <summary>
    ''' Wraps the Solid Edge document passed to the constructor; every property read by GetFields
    ''' and every write by SetFields goes through this one instance.
    ''' </summary>
    Private doc As FFDocument

    Public Sub New(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Initialisierungen nach dem InitializeComponent()-Aufruf hinzufügen.
        doc = New FFDocument(theDocument)
    End Sub

    Private Sub ImportExportForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Restores the last chosen import and export paths from the global user configuration,
        ' where the two file-selection handlers store them.
        ImportDatei.Text = Config.AsString(ConfigItem.ImportFile, ConfigClass.GlobalUser)
        Exportdatei.Text = Config.AsString(ConfigItem.ExportFile, ConfigClass.GlobalUser)

    End Sub

    ''' <summary>
    ''' Reads the workbook row that matches the document's current index value and copies its cells
    ''' back into the document.
    ''' </summary>
    Private Sub Import_Click(sender As System.Object, e As System.EventArgs) Handles Import.Click
        Dim EigenschaftsListe As DataTable
        Dim Index As New Dictionary(Of String, String)
        Dim Ext2Int As New Dictionary(Of String, String)
        Dim Werte As Dictionary(Of String, String)

        Try

            ' The list named "Import" plus the document type's extension is tried first; only when
            ' it has no rows is the generic "Import" list used, and if that is also empty the
            ' import ends without any message.
            EigenschaftsListe = DLM.EigenschaftsTabelleFuellen("Import" & GetExtensionFromDocumentTypeConstants(doc.SEDocument.Type), Connection)
            If EigenschaftsListe.Rows.Count = 0 Then
                EigenschaftsListe = DLM.EigenschaftsTabelleFuellen("Import", Connection)
                If EigenschaftsListe.Rows.Count = 0 Then
                    Exit Sub
                End If

            End If

            ' GetFields fills Index and Ext2Int as side effects before XLSRead runs. XLSRead uses
            ' only the keys of the returned map, as column names to read, and uses Index's value
            ' (the document's current value) to pick the row.
            Werte = XLSRead(GetFields(doc, EigenschaftsListe, Index, Ext2Int), Index, ImportDatei.Text)
            ' An empty result means no matching row, no sheet, or a table lookup error that
            ' XLSRead has already reported.
            If Werte.Count > 0 Then
                SetFields(doc, Werte, Ext2Int)

            Else
                MsgBox("Keine Daten für den Import gefunden.", MsgBoxStyle.Exclamation, " Fehler Import.")

            End If

        Catch ex As Exception
            MsgBox(ex.Message & " Fehler Import.")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the document's selected properties into the export workbook, updating the row with
    ''' the same index value or appending a new one.
    ''' </summary>
    Private Sub Export_Click(sender As System.Object, e As System.EventArgs) Handles Export.Click
        Dim EigenschaftsListe As DataTable
        Dim Index As New Dictionary(Of String, String)
        Dim Ext2Int As New Dictionary(Of String, String)

        Try
            EigenschaftsListe = DLM.EigenschaftsTabelleFuellen("Export" & GetExtensionFromDocumentTypeConstants(doc.SEDocument.Type), Connection)
            If EigenschaftsListe.Rows.Count = 0 Then
                EigenschaftsListe = DLM.EigenschaftsTabelleFuellen("Export", Connection)
                If EigenschaftsListe.Rows.Count = 0 Then
                    Exit Sub
                End If

            End If

            ' XLSWrite returns False only when opening or preparing the sheet fails. Errors from
            ' the SQL statements themselves are thrown and reach the Catch below.
            If Not XLSWrite(GetFields(doc, EigenschaftsListe, Index, Ext2Int), Index, Exportdatei.Text) Then

                MsgBox("Fehler Export.")
            End If

        Catch ex As Exception
            MsgBox(ex.Message & " Fehler Export.")
        End Try
    End Sub



    ''' <summary>
    ''' Builds the column-name-to-value map for every property-list row whose Ja_Nein flag is true.
    ''' Index ends up holding at most one entry, from the last "Index" row. Ext2Int maps each column
    ''' name back to the list's Bezeichnung so SetFields can find the internal property.
    ''' </summary>
    Private Function GetFields(ByVal Doc As FFDocument, ByVal Table As DataTable, ByRef Index As Dictionary(Of String, String), ByVal Ext2Int As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim Ergebnisliste As New Dictionary(Of String, String)

        For Each row As DataRow In Table.Rows

            ' Stays "egal" for a Bezeichnung that none of the Select Case branches knows, so such
            ' a column is still exported with that placeholder text.
            Dim Value As String = "egal"

            If CBool(row("Ja_Nein")) = True Then
                Dim RowName As String
                Dim Bezeichnung As String
                Dim ColumnName As String
                Try
                    ' A null or missing ID_Nr makes CStr throw; treating it as "" sends the row to
                    ' the built-in property branch.
                    RowName = CStr(row("ID_Nr"))

                Catch ex As Exception
                    RowName = ""

                End Try
                Bezeichnung = CStr(row("Bezeichnung"))
                ColumnName = Bezeichnung

                If RowName = "Index" Then
                    Value = Doc.GetCustomProperty(Bezeichnung)
                    ColumnName = Bezeichnung
                    ' Dictionary.Add throws on an existing key, so two index rows with the same
                    ' Bezeichnung abort the whole run through the caller's Catch.
                    Index.Add(ColumnName, Value)
                End If

                ' Index rows are not "Custom", so they also pass through the Select Case. A
                ' built-in name there replaces Value and ColumnName, which is why Index is rebuilt
                ' below.
                If RowName = "Custom" Then
                    Value = Doc.GetCustomProperty(Bezeichnung)
                    ColumnName = Bezeichnung
                Else

                    Select Case Bezeichnung
                        Case "DokuBez"
                            Value = Doc.DokuBez
                            ' Several built-in properties take their column heading from
                            ' configuration instead of Bezeichnung. For example, if
                            ' ConfigItem.Material is configured as Werkstoff, the Material row is
                            ' read from and written to a column named Werkstoff.
                            ColumnName = Config.AsString(ConfigItem.DocumentDescription, Nothing)

                        Case "RevBez"
                            Value = Doc.RevBez

                        Case "Artikelnummer"
                            Value = Doc.ArtikelNr
                            ColumnName = Config.AsString(ConfigItem.ArticleNumber, Nothing)

                        Case "Dateiname"
                            Value = IO.Path.GetFileName(Doc.Filename)

                        Case "Pfad- und Dateiname"
                            Value = Doc.Filename

                        Case "Status"
                            Value = Doc.Status

                        Case "Erstellt"
                            Value = Doc.ErstelltDatum

                        Case "Autor"
                            Value = Doc.Autor

                        Case "Gespeichert"
                            Value = Doc.Gespeichert

                        Case "Bearbeiter"
                            Value = Doc.Bearbeiter

                        Case "Projekt"
                            Value = Doc.Projekt
                            ColumnName = Config.AsString(ConfigItem.Project, Nothing)

                        Case "Material"
                            Value = Doc.Material
                            ColumnName = Config.AsString(ConfigItem.Material, Nothing)

                        Case "Titel"
                            Value = Doc.Titel
                            ColumnName = Config.AsString(ConfigItem.Title, Nothing)

                        Case "Thema"
                            Value = Doc.Thema
                            ColumnName = Config.AsString(ConfigItem.Subject, Nothing)

                        Case "Manager"
                            Value = Doc.Manager
                            ColumnName = Config.AsString(ConfigItem.Manager, Nothing)

                        Case "Firma"
                            Value = Doc.Firma
                            ColumnName = Config.AsString(ConfigItem.Company, Nothing)

                        Case "Kategorie"
                            Value = Doc.Kategorie
                            ColumnName = Config.AsString(ConfigItem.Category, Nothing)

                        Case "Stichwörter"
                            Value = Doc.Stichwörter

                        Case "Kommentar"
                            Value = Doc.Kommentar
                            ColumnName = Config.AsString(ConfigItem.Comment, Nothing)

                        Case "Benennung1"
                            Value = Doc.Benennung1
                            ColumnName = Config.AsString(ConfigItem.Wording1, Nothing)

                        Case "Benennung2"
                            Value = Doc.Benennung2
                            ColumnName = Config.AsString(ConfigItem.Wording2, Nothing)

                        Case "Benennung3"
                            Value = Doc.Benennung3
                            ColumnName = Config.AsString(ConfigItem.Wording3, Nothing)

                        Case "Kategorie A"
                            Value = Doc.KategorieA

                        Case "Kategorie B"
                            Value = Doc.KategorieB

                        Case "Kategorie C"
                            Value = Doc.KategorieC

                        Case "Kategorie D"
                            Value = Doc.KategorieD

                        Case "Kategorie E"
                            Value = Doc.KategorieE

                        Case "Revision_Text"
                            Value = Doc.RevText

                        Case "Revision_Nr"
                            ' Revision_Nr and RevBez both read the same document property, so
                            ' enabling both yields two columns with equal values.
                            Value = Doc.RevBez

                        Case "Revision_Datum"
                            Value = Doc.RevisionAm
                        Case "Revision_Name"
                            Value = Doc.RevisionVon

                    End Select

                End If
                If RowName = "Index" Then
                    ' Clearing before re-adding keeps only the final column name and value of the
                    ' latest index row. For example, an index row "Material" with a configured
                    ' heading Werkstoff leaves Index = {Werkstoff: the document's material}.
                    Index.Clear()
                    Index.Add(ColumnName, Value)
                End If

                ' Both Adds throw on a repeated column name. Every enabled row must therefore
                ' resolve to a distinct heading, including configured headings that happen to
                ' equal another row's Bezeichnung.
                Ergebnisliste.Add(ColumnName, Value)
                Ext2Int.Add(ColumnName, Bezeichnung)
            End If
        Next
        Return Ergebnisliste

    End Function

    ''' <summary>
    ''' Sets each imported value through the internal name recorded by GetFields. Names whose case
    ''' is not listed here, such as Custom and Index rows and read-only entries like Dateiname or
    ''' Status, fall to Case Else and are stored as custom properties under the column name.
    ''' </summary>
    Private Function SetFields(ByVal Doc As FFDocument, ByVal Values As Dictionary(Of String, String), ByVal Names As Dictionary(Of String, String)) As Boolean

        For Each pair As KeyValuePair(Of String, String) In Values
            Dim Intern As String

            ' Values comes from XLSRead, whose keys are exactly those GetFields returned, so every
            ' key has an entry in Names.
            Intern = Names.Item(pair.Key)
            Select Case Intern
                Case "DokuBez"
                    Doc.DokuBez = pair.Value
                Case "RevBez"
                    Doc.RevBez = pair.Value
                Case "Artikelnummer"
                    Doc.ArtikelNr = pair.Value
                Case "Erstellt"
                    Doc.ErstelltDatum = pair.Value
                Case "Autor"
                    Doc.Autor = pair.Value
                Case "Gespeichert"
                    Doc.Gespeichert = pair.Value
                Case "Bearbeiter"
                    Doc.Bearbeiter = pair.Value
                Case "Projekt"
                    Doc.Projekt = pair.Value
                Case "Material"
                    Doc.Material = pair.Value
                Case "Titel"
                    Doc.Titel = pair.Value
                Case "Thema"
                    Doc.Thema = pair.Value
                Case "Manager"
                    Doc.Manager = pair.Value
                Case "Firma"
                    Doc.Firma = pair.Value
                Case "Kategorie"
                    Doc.Kategorie = pair.Value
                Case "Stichwörter"
                    Doc.Stichwörter = pair.Value
                Case "Kommentar"
                    Doc.Kommentar = pair.Value
                Case "Benennung1"
                    Doc.Benennung1 = pair.Value
                Case "Benennung2"
                    Doc.Benennung2 = pair.Value
                Case "Benennung3"
                    Doc.Benennung3 = pair.Value
                Case "Kategorie A"
                    Doc.KategorieA = pair.Value
                Case "Kategorie B"
                    Doc.KategorieB = pair.Value
                Case "Kategorie C"
                    Doc.KategorieC = pair.Value
                Case "Kategorie D"
                    Doc.KategorieD = pair.Value
                Case "Kategorie E"
                    Doc.KategorieE = pair.Value

                Case "Revision_Text"
                    Doc.RevText = pair.Value

                Case "Revision_Nr"
                    ' Revision_Nr writes the same property as RevBez. If both are imported,
                    ' whichever the dictionary enumerates last wins.
                    Doc.RevBez = pair.Value

                Case "Revision_Datum"
                    Doc.RevisionAm = pair.Value
                Case "Revision_Name"
                    Doc.RevisionVon = pair.Value

                Case Else
                    Doc.SetCustomProperty(pair.Key, pair.Value)
            End Select
        Next
    End Function

    ''' <summary>
    ''' OLE DB ignores parameter names for "?" placeholders and binds them by position. Values are
    ''' therefore appended in dictionary order, list by list, in argument order. Clear is needed
    ''' because the same command object is reused for the SELECT and then for the INSERT or UPDATE.
    ''' </summary>
    Private Shared Sub SetParameters(ByVal cmd As OleDbCommand, ByVal ParamArray Lists() As Dictionary(Of String, String))
        cmd.Parameters.Clear()
        For Each List As Dictionary(Of String, String) In Lists
            For Each pair As KeyValuePair(Of String, String) In List
                ' Nothing values become empty strings so every placeholder receives a value.
                cmd.Parameters.AddWithValue("?", If(pair.Value, ""))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the statement ran and the connection closed. Without an explicit table
    ''' name, the first table the workbook reports is used, and a sheet named Export is created when
    ''' the workbook has none.
    ''' </summary>
    Private Function XLSWrite(ByVal Values As Dictionary(Of String, String), ByVal Index As Dictionary(Of String, String), ByVal FileName As String, Optional ByVal Tablename As String = "") As Boolean
        ' benötigt Index, da sonst die Datei nur eine Zeile erhält. Bei gleichem Hauptindex (DB-Bezeichnung oder Dateiname) wird nur
        ' die eine Zeile überschrieben

        Dim optionalTable As Boolean = False
        Dim csComm2 As OleDbCommand
        Dim command As String
        Dim Vorhanden As Object
        Dim csComm As String
        ' XLSConnectionString throws when no Excel provider is installed. This happens outside any
        ' Try here, so the exception reaches Export_Click.
        Dim ConnectionString As String = XLSConnectionString(FileName)
        Dim strConn As New OleDbConnection(ConnectionString)
        strConn.Open()
        Dim Erfolg As Boolean
        Dim Where As String
        If strConn.State <> ConnectionState.Open Then Return False
        csComm2 = strConn.CreateCommand
        If Tablename = "" Then

            Try
                Dim Tablename_DT As DataTable = strConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                If Tablename_DT.Rows.Count > 0 Then
                    Tablename = CStr(Tablename_DT.Rows(0)("TABLE_NAME"))
                    ' Excel worksheets are addressed through the provider with a trailing "$", so
                    ' a table name is completed to that form.
                    If Not Tablename.EndsWith("$") Then
                        Tablename &= "$"
                    End If
                Else
                    ''Anlegen eine Tebelle automatisch
                    Tablename = "Export"
                    ' The new sheet gets one char(255) column per exported key, in the order
                    ' GetFields produced them.
                    Dim csComm3 As String = "CREATE TABLE [" & Tablename & "]("

                    ' optionalTable is reused in each loop below only as a first-item flag, so
                    ' separators are written before every item except the first.
                    optionalTable = True
                    For Each pair As KeyValuePair(Of String, String) In Values
                        If optionalTable = True Then
                            csComm3 &= "[" & pair.Key & "] char(255)"
                            optionalTable = False
                        Else
                            csComm3 &= ", [" & pair.Key & "] char(255)"
                        End If

                    Next
                    csComm3 &= ")"
                    csComm2.CommandText = csComm3
                    csComm2.ExecuteNonQuery()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                strConn.Close()
                Return False
            End Try
        Else

        End If
        If Not Tablename.EndsWith("$") Then
            Tablename &= "$"
        End If
        ' Surrounding spaces let the name be concatenated directly after FROM, INTO and UPDATE.
        Tablename = " [" & Tablename & "] "
        Where = "WHERE "
        optionalTable = True
        ' Index columns are joined with AND. For example, Index {Werkstoff: S235} gives WHERE
        ' [Werkstoff] = ?.
        For Each pair As KeyValuePair(Of String, String) In Index
            If optionalTable = True Then
                Where &= "[" & pair.Key & "] = ?"
                optionalTable = False
            Else
                Where &= " AND [" & pair.Key & "] = ?"
            End If
        Next

        csComm = "SELECT * FROM" & Tablename & Where

        csComm2.CommandText = csComm
        SetParameters(csComm2, Index)
        ' ExecuteScalar returns the first column of the first matching row, or Nothing when no row
        ' matches; only the no-match case leads to INSERT.
        Vorhanden = csComm2.ExecuteScalar
        If Vorhanden Is Nothing Then
            Dim Felder As String = "("
            Dim Werte As String = " VALUES("
            optionalTable = True
            For Each pair As KeyValuePair(Of String, String) In Values
                If optionalTable = True Then
                    Felder &= "[" & pair.Key & "]"
                    Werte &= "?"
                    optionalTable = False
                Else
                    Felder &= ", [" & pair.Key & "]"
                    Werte &= ", ?"
                End If
            Next
            Felder &= ")"
            Werte &= ")"
            ' For example, Values {Titel: A, Material: B} gives INSERT INTO [Export$] ([Titel],
            ' [Material]) VALUES(?, ?), with A and B bound in that order.
            command = "INSERT INTO" & Tablename & Felder & Werte
            csComm2.CommandText = command
            SetParameters(csComm2, Values)

        Else
            Dim Felder As String = "SET "
            optionalTable = True
            For Each pair As KeyValuePair(Of String, String) In Values
                If optionalTable = True Then
                    Felder &= "[" & pair.Key & "] = ? "
                    optionalTable = False
                Else
                    Felder &= ", [" & pair.Key & "] = ? "
                End If
            Next
            command = "UPDATE" & Tablename & Felder & Where

            csComm2.CommandText = command
            ' Values are bound before Index because the SET placeholders precede the WHERE
            ' placeholders in the UPDATE text.
            SetParameters(csComm2, Values, Index)
        End If

        csComm2.ExecuteNonQuery()

        ' Erfolg reports only whether closing succeeded; the write itself has already thrown on
        ' failure.
        Try
            strConn.Close()
            Erfolg = True
        Catch ex As Exception
            Erfolg = False
        End Try

        Return Erfolg
    End Function

    ''' <summary>
    ''' Returns the cells of the first row whose index column equals the document's index value,
    ''' keyed like Values. It returns an empty map when the connection does not open, the workbook
    ''' has no table, or no row matches; unlike XLSWrite, it never creates a sheet.
    ''' </summary>
    Private Function XLSRead(ByVal Values As Dictionary(Of String, String), ByVal Index As Dictionary(Of String, String), ByVal FileName As String, Optional ByVal Tablename As String = "") As Dictionary(Of String, String)
        Dim EmptyDic As New Dictionary(Of String, String)
        Dim csComm As String
        Dim command As OleDbCommand
        Dim ConnectionString As String = XLSConnectionString(FileName)
        Dim reader As OleDbDataReader
        Dim weretfromdb As String
        Dim strConn As New OleDbConnection(ConnectionString)
        strConn.Open()
        If strConn.State <> ConnectionState.Open Then Return EmptyDic
        command = strConn.CreateCommand
        If Tablename = "" Then
            Try
                Dim Tablename_DT As DataTable = strConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                If Tablename_DT.Rows.Count > 0 Then
                    Tablename = CStr(Tablename_DT.Rows(0)("TABLE_NAME"))
                    If Not Tablename.EndsWith("$") Then
                        Tablename &= "$"
                    End If
                Else
                    MsgBox("Keine Daten vorhanden", MsgBoxStyle.Exclamation)
                    strConn.Close()
                    Return EmptyDic
                End If

            Catch ex As Exception
                strConn.Close()
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return EmptyDic
            End Try

        Else

        End If
        If Not Tablename.EndsWith("$") Then
            Tablename &= "$"
        End If
        Tablename = " [" & Tablename & "] "
        Dim Where As String = "WHERE "
        ' GetFields leaves at most one entry in Index, which is why no AND separator is built
        ' here.
        For Each pair As KeyValuePair(Of String, String) In Index
            Where &= "[" & pair.Key & "] = ?"
        Next
        csComm = "SELECT * FROM" & Tablename & Where

        command.CommandText = csComm
        SetParameters(command, Index)
        reader = command.ExecuteReader()
        If reader.HasRows Then
            ' Only the first matching row is read, even if several rows share the index value.
            reader.Read()
            For Each pair As KeyValuePair(Of String, String) In Values

                Try
                    Try
                        ' A column missing from the sheet makes the reader's indexer throw, and
                        ' that property is then imported as an empty string. A null cell also
                        ' becomes "" through ToString.
                        weretfromdb = reader(pair.Key).ToString
                    Catch ex As Exception
                        weretfromdb = ""

                    End Try
                    EmptyDic.Add(pair.Key, weretfromdb)

                Catch ex As Exception
                    MsgBox(ex.Message & "", MsgBoxStyle.Exclamation, " Fehler Import.")
                    ' Fehler abfangen, falls die Uebergabe der Benennugen nicht geklappt hatte.
                End Try

            Next

        End If

        Try
            strConn.Close()
        Catch ex As Exception

        End Try
        Return EmptyDic
    End Function

    ''' <summary>
    ''' Searches the installed OLE DB providers for ACE 12.0 or Jet 4.0. If both are present, the
    ''' one enumerated last is used. Throws when neither is installed, and always uses the Excel 8.0
    ''' format.
    ''' </summary>
    Public Function XLSConnectionString(ByVal XLSFileName As String, Optional withHeader As Boolean = False) As String
        Dim provider As String
        Dim extends As String
        Dim reader As OleDbDataReader
        reader = OleDbEnumerator.GetRootEnumerator()

        provider = ""

        Dim hasProvider As Boolean = False

        Trace.WriteLine("OLE DB - installed Providers")
        Trace.Indent()
        While reader.Read()
            ' Column 0 of the root enumerator holds the provider's registered name, which is
            ' compared verbatim below.
            Dim value As String = CStr(reader(0))
            Trace.WriteLine(value)
            If value.Equals("Microsoft.ACE.OLEDB.12.0") OrElse value.Equals("Microsoft.Jet.OLEDB.4.0") Then
                provider = value
                hasProvider = True
            End If
        End While
        reader.Close()
        Trace.Unindent()
        Trace.WriteLine("Using : " + provider)

        If Not hasProvider Then

            Throw New Exception("Es steht kein Excel OLE DB zur Verfügung!")
        End If
        extends = "Excel 8.0"
        If withHeader Then
            ' With a header flag, the extended properties contain a semicolon and must be quoted
            ' inside the connection string.
            Return "Provider=" + provider + ";Data Source=" + XLSFileName + ";Extended Properties=""" + extends + ";HDR=YES"""
        Else
            Return "Provider=" + provider + ";Data Source=" + XLSFileName + ";Extended Properties=" + extends + ";"
        End If

    End Function

    Private Sub SelectImportDatei_Click(sender As Object, e As System.EventArgs) Handles SelectImportDatei.Click
        ' The chosen file is saved to the global user configuration immediately, so
        ' ImportExportForm_Load shows it the next time.
        With OpenFileDialog1
            .FileName = ImportDatei.Text
            .Filter = ImportDatei.Text & "(*.xls)|*.xls"
            .Multiselect = False
            .Title = "Pfadname zu Edge.exe auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ImportDatei.Text = .FileName()
                Config.AsString(ConfigItem.ImportFile, ConfigClass.GlobalUser) = ImportDatei.Text
            End If
        End With
    End Sub

    Private Sub SelectExportDatei_Click(sender As Object, e As System.EventArgs) Handles SelectExportDatei.Click
        ' Same selection flow as the import file, stored under ConfigItem.ExportFile. The file
        ' dialog does not require that the file exist, and XLSWrite can then create the Export
        ' sheet itself.
        With OpenFileDialog1
            .FileName = Exportdatei.Text
            .Filter = Exportdatei.Text & "(*.xls)|*.xls"
            .Multiselect = False
            .Title = "Pfadname zu Edge.exe auswählen"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Exportdatei.Text = .FileName()
                Config.AsString(ConfigItem.ExportFile, ConfigClass.GlobalUser) = Exportdatei.Text
            End If
        End With
    End Sub

End Class
