' Builds a title block on the active sheet of a Solid Edge draft from layout rows stored in a SQL
' Server database, and can export an existing block back to Excel files. On load the form lists
' the stored title block tables, looks up the one assigned to the drawing's template and
' background sheet, and shows its offset. The OK button gathers document and revision
' designations, fetches the revision history, loads the chosen table's rows and passes them to
' ZeichenKopf, which resolves each row's text and calls MakeTextbox once per box or revision line.
' Double-clicking the form does the reverse and writes the sheet's text boxes through the XLS
' helpers, which keep one OleDb connection per file between XLSCreateOpen and XLSClose.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing
Imports System.ComponentModel


''' <summary>
''' The draft wrapper and the database connection are set once in the constructor and used by every
''' handler below.
''' </summary>
Friend Class SchriftkopfForm
    Private document As FFDocument
    Private connection As SqlClient.SqlConnection

    ''' <summary>
    ''' theDocument is wrapped in FFDocument and must be a draft, because Blattformat, MakeTextbox
    ''' and the double-click export all cast it to DraftDocument.
    ''' </summary>
    Public Sub New(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        document = New FFDocument(theDocument)
        ' The form reuses the shared connection instead of opening its own. Load opens it only if
        ' it is closed, and nothing here closes it.
        connection = Data.Connection

        ' Restores the last state of the 'from draft' option. The CheckedChanged handler writes
        ' every later change back to the same configuration item.
        Me.ChBFromDraft.Checked = Data.Config.AsBoolean(FastFinderCommons.Configuration.ConfigItem.Fe_Schriftkopf_FromDraft, Nothing)
    End Sub

    ''' <summary>
    ''' Combo box entry for one title block table. Entries built from a name alone have zero offsets
    ''' and stay editable. The three-argument constructor marks the entry assigned in
    ''' DLM_Blattformat, whose offsets are then locked in the dialog.
    ''' </summary>
    Private Class cbTabellenZeile
        Public Name As String
        Public VersatzX, VersatzY As Double
        Public IsDefault As Boolean

        Sub New(ByVal Name As String)
            Me.Name = Name
            VersatzX = 0.0
            VersatzY = 0.0
            IsDefault = False
        End Sub

        Sub New(ByVal Name As String, ByVal VersatzX As Double, ByVal VersatzY As Double)
            Me.Name = Name
            Me.VersatzX = VersatzX
            Me.VersatzY = VersatzY
            IsDefault = True
        End Sub

        ''' <summary>
        ''' The assigned entry gets a suffix so it can be told apart from the plain entry of the
        ''' same table, which also stays in the list.
        ''' </summary>
        Overrides Function ToString() As String
            If IsDefault Then
                Return Name & " (Vorlage+Hintergrundblatt entsprechend)"
            Else
                Return Name
            End If
        End Function
    End Class

    ''' <summary>
    ''' Geometry and formatting of one text box to draw. ZeichenKopf reuses a single instance for
    ''' every table row and overwrites all fields except AlwaysTextbox, which it sets once. Lengths
    ''' are already divided by 1000 from the table values.
    ''' </summary>
    Private Structure sTBInfo
        Friend Text As String
        Friend X1 As Double
        Friend Y1 As Double
        Friend X2 As Double
        Friend Y2 As Double
        ''' <summary>
        ''' Vertical shift added to both Y corners to stack revision lines. It is zero for ordinary
        ''' fields.
        ''' </summary>
        Friend Offset As Double
        Friend Hoehe As Double
        Friend MaxZeichen As Integer
        ''' <summary>
        ''' Holds 0, 1 or 2, derived from the row's alignment letter. MakeTextbox casts it straight
        ''' to the Solid Edge horizontal alignment enum.
        ''' </summary>
        Friend L_Z_R As Integer
        Friend Schriftart As String
        Friend Schriftgrad As Double
        Friend Fett As Boolean
        Friend Kursiv As Boolean
        Friend Unterstrichen As Boolean
        Friend Color As Double
        ''' <summary>
        ''' A value of 1 draws a box even for empty text. A value of 2 draws one only when the text
        ''' is not empty.
        ''' </summary>
        Friend AlwaysTextbox As Integer
        ''' <summary>
        ''' Holds +1 or -1, the sign of the stored height. It decides whether revision lines stack
        ''' upward or downward from the first line.
        ''' </summary>
        Friend nachunten As Double
    End Structure

#Region "Lade alle Informationen aus der datenbak für das entsprechende Template und das Blattformat "

    ''' <summary>
    ''' Returns the distinct names in DLM_Schriftkopf, minus those whose prefix marks them as edge
    ''' tables. The query runs on the form's connection field rather than on conn. The empty Finally
    ''' lets any database error reach Load, which shows it and closes the form.
    ''' </summary>
    Private Function FindAllExistingTables(ByVal conn As SqlClient.SqlConnection) As String()
        Dim tables As New ArrayList
        Dim n As String

        Try
            Dim Cmd As New SqlClient.SqlCommand("SELECT DISTINCT Name FROM DLM_Schriftkopf", connection)
            Dim dr As SqlClient.SqlDataReader = Cmd.ExecuteReader

            'Edge-Tabellen in der Datenbank werden als Pflichtfeld, Export ... bzw. Import ... behandelt
            'Die beginnen deshalb auch nicht mit Pflichtfeld sondern mit Export. ... Import ...

            ' Die Schriftkopfvorlagetabellen sollen in der Combobox erscheinen.
            ' Die Vorlagen der Edge-Tabellen sollen nicht erscheinen

            Do While dr.Read
                n = dr.GetString(0)
                ' The prefix checks are case-sensitive, so a name starting with 'export' in lower
                ' case stays in the list.
                If n.StartsWith("Pflichtfeld") Then Continue Do 'ignore
                If n.StartsWith("Export") Then Continue Do 'ignore
                If n.StartsWith("Import") Then Continue Do 'ignore
                tables.Add(n)
            Loop
            dr.Close()
        Finally
        End Try

        ' An empty result gives an empty array, which Load turns into an error.
        Return CType(tables.ToArray(GetType(String)), String())
    End Function
#End Region

#Region "Fenster initialisieren"

    ''' <summary>
    ''' Revision history from Data.GetAllRevisionsFromDB, filled when OK is clicked. ZeichenKopf
    ''' reads the first index as 0 revision id, 1 date, 2 name and 3 text, and the second index as
    ''' one entry per revision.
    ''' </summary>
    Private GesamtRevision(,) As String

    ''' <summary>
    ''' Name of the background sheet that defines the sheet format. This is the active sheet itself
    ''' if it is a background section, otherwise the background assigned to it. Any failure, such as
    ''' a document that is not a draft, yields an empty string.
    ''' </summary>
    Private ReadOnly Property Blattformat() As String
        Get
            Try
                Dim Drf As SolidEdgeDraft.DraftDocument = CType(document.SEDocument, SolidEdgeDraft.DraftDocument)
                If Drf.ActiveSheet.SectionType = SolidEdgeDraft.SheetSectionTypeConstants.igBackgroundSection Then
                    Return Drf.ActiveSheet.Name
                End If
                Return Drf.ActiveSheet.Background.Name
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Fills the dialog before it is shown. An exception from the table list ends in the outer
    ''' Catch, which shows the message and closes the form. A missing default assignment is reported
    ''' only through the OK button's tooltip.
    ''' </summary>
    Private Sub SchriftkopfForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VersatzX, VersatzY As Double

        Try
            ' FullName equals Name only while the document has no file path yet, that is, while it
            ' has never been saved.
            If document.SEDocument.FullName = document.SEDocument.Name Then
                MsgBox("Dieses Dokument wurde noch nicht gespeichert. Einige Textboxen erhalten keine sinnvollen Daten!", MsgBoxStyle.Information, "Information")
            End If

            If document.Vorlage = "" Then
                lblVorlage.Text = ""
            Else
                lblVorlage.Text = document.Vorlage
            End If

            If Blattformat = "" Then
                lblHintergrundblatt.Text = ""
            Else
                lblHintergrundblatt.Text = Blattformat
            End If

            ' Alle vorhandenen Schriftkopftabellen in die Auswahl übernehmen
            With cbTabelle.Items
                .Clear()
                ' Every table is first added as a plain, editable entry with zero offset.
                For Each TabellenName As String In FindAllExistingTables(connection)
                    .Add(New cbTabellenZeile(TabellenName))
                Next
                ' With no table nothing could be drawn, so the form is closed through the outer
                ' Catch.
                If .Count = 0 Then
                    Throw New Exception("Es konnten keine Schriftkopftabellen in der FastFinder-Datenbank gefunden werden. Fügen Sie diese mit FFPrep hinzu und starten Sie den Vorgang erneut.")
                End If
            End With

            ' Die für Template und Blattformat hinterlegte Schriftkopftabelle suchen
            Dim Index As Integer = 0
            Try
                ' FindAllExistingTables has already used the connection above. It is opened here
                ' only if it is found closed.
                If connection.State = ConnectionState.Closed Then connection.Open()
                ' Looks up the table and offset assigned to this template and sheet format. If
                ' several rows match, the loop keeps the values of the last one.
                Dim Cmd As New SqlClient.SqlCommand("SELECT VersatzX, VersatzY, Schriftkopftabelle FROM DLM_Blattformat WHERE Template = @Template AND Blattformat = @Blattformat", connection)
                Cmd.Parameters.Add("@Template", SqlDbType.NVarChar).Value = document.Vorlage
                Cmd.Parameters.Add("@Blattformat", SqlDbType.NVarChar).Value = Blattformat
                Dim dr As SqlClient.SqlDataReader = Cmd.ExecuteReader
                Try
                    Dim DefaultTabelle As String = Nothing
                    Do While dr.Read
                        ' A DBNull offset makes CDbl throw, which ends in the same tooltip warning
                        ' as a missing row.
                        VersatzX = CDbl(dr("VersatzX"))
                        VersatzY = CDbl(dr("VersatzY"))
                        DefaultTabelle = dr("Schriftkopftabelle").ToString
                    Loop
                    If DefaultTabelle IsNot Nothing Then
                        ' The assigned table is appended as a second, locked entry, and its list
                        ' index becomes the default selection. The code does not check that this
                        ' name is among the tables listed from DLM_Schriftkopf.
                        Index = cbTabelle.Items.Add(New cbTabellenZeile(DefaultTabelle, VersatzX, VersatzY))
                    Else
                        ' The empty exception only jumps to the Catch below, which puts the
                        ' warning text into the tooltip. Index stays 0, so the first listed table
                        ' is selected.
                        Throw New Exception()
                    End If
                Finally
                    dr.Close()
                End Try
                dr = Nothing
                ToolTip1.SetToolTip(ButtonOK, "Schriftkopf erstellen")
            Catch ex As Exception
                Dim Hinweis As String = String.Format("Für das Template ('{0}') und das Blattformat ('{1}')" & vbCrLf & _
                    " dieser Zeichnung ist kein Schriftkopf in der FastFinder-Datenbank definiert." & vbCrLf & _
                    " Es wird der erste vorhandene Schriftkopf ausgewählt. Beachten Sie aber, daß" & vbCrLf & _
                    " dieser Schriftkopf bzw. dieser Versatz vermutlich nicht zu dieser Zeichnung passt." & vbCrLf & _
                    " Sie können den Schriftkopf und den Versatz auch manuell verändern." & vbCrLf, document.Vorlage, Blattformat)
                ToolTip1.SetToolTip(ButtonOK, Hinweis)
            End Try

            ' Setting the index fires cbTabelle_SelectedIndexChanged, which fills the offset boxes
            ' and locks or unlocks them.
            cbTabelle.SelectedIndex = Index
            ' Restores the revision count from the last OK. ButtonOK_Click stores it back before
            ' drawing.
            nupAnzahlRevisionen.Value = Data.Config.AsInteger(FastFinderCommons.Configuration.ConfigItem.Fe_Anzahl_Revisionen, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler")
            Close()
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shows the offsets of the chosen entry. For the assigned entry they come from DLM_Blattformat
    ''' and cannot be edited. Plain entries start at 0 and accept a typed offset, which
    ''' ButtonOK_Click reads and divides by 1000.
    ''' </summary>
    Private Sub cbTabelle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTabelle.SelectedIndexChanged
        ' SelectedIndex is -1 after Items.Clear and before anything is selected, so nothing is
        ' read then.
        If Not cbTabelle.SelectedIndex < 0 Then
            Dim Zeile As cbTabellenZeile = CType(cbTabelle.Items(cbTabelle.SelectedIndex), cbTabellenZeile)
            TBVersatzX.Text = Zeile.VersatzX.ToString
            TBVersatzY.Text = Zeile.VersatzY.ToString
            TBVersatzX.Enabled = Not Zeile.IsDefault
            TBVersatzY.Enabled = Not Zeile.IsDefault
        End If
    End Sub

#End Region

#Region "Button und Textboxen"

    ''' <summary>
    ''' Collects designations, fetches the revision history and draws the title block. Any
    ''' exception, including offset text that is not a number, is shown through ExceptionBox and
    ''' sets the dialog result to Cancel.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            ' These defaults describe the draft itself. They are kept when the option takes data
            ' from the draft, and also when reading the model fails.
            Dim Format As String = ".dft"
            Dim DokuBez As String = document.DokuBez
            Dim RevBez As String = document.RevBez


            ' With the option off, the document designation, the revision designation and the file
            ' type come from the draft's first model. Revisions are then fetched for the model,
            ' not for the drawing.
            If ChBFromDraft.Checked = False Then
                'Informationen aus dem ersten Model nehmen

                Dim FF_Model As SolidEdgeFramework.SolidEdgeDocument = document.FirstModel
                If FF_Model IsNot Nothing Then
                    Try
                        ' The extension is taken from the local name of the model path and
                        ' lower-cased, for example '.asm' or '.par'.
                        Format = Path.GetExtension(FFDocument.LocalName(FF_Model.FullName)).ToLower
                        ' A model path that contains '!' and has the extension .asm is opened
                        ' through Data.seApp, and its designations are read from the opened
                        ' document. Any other model is read through a new FFDocument around the
                        ' reference, so its current values are used.
                        If FF_Model.FullName.IndexOf("!") > -1 And Format = ".asm" Then
                            Dim aDoc As SolidEdgeAssembly.AssemblyDocument
                            If Format = ".asm" Then
                                aDoc = Data.seApp.Documents.Open(FF_Model.FullName)
                                Dim FF_ASM As New FFDocument(aDoc)
                                DokuBez = FF_ASM.DokuBez
                                RevBez = FF_ASM.RevBez
                            ElseIf Format = "par" Then
                                Dim sDoc As SolidEdgeFramework.SolidEdgeDocument
                                sDoc = Data.seApp.Documents.Open(FF_Model.FullName)
                                Dim FF_Part As New FFDocument(sDoc)
                                DokuBez = FF_Part.DokuBez
                                RevBez = FF_Part.RevBez
                            Else
                                Dim FF_ASM As New FFDocument(FF_Model)
                                DokuBez = FF_ASM.DokuBez
                                RevBez = FF_ASM.RevBez
                            End If
                        Else
                            'Informationen aus dem Model holen

                            Dim FF_ASM As New FFDocument(FF_Model) 'um auch die aktuelle Werte bekommen  zu können
                            DokuBez = FF_ASM.DokuBez
                            RevBez = FF_ASM.RevBez

                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' Revisions are looked up by the chosen document designation and file extension.
            ' RevBez later limits which of them are drawn.
            GesamtRevision = Data.GetAllRevisionsFromDB(DokuBez, Format)

            'Prüfe ob in der Tabelle DLM_Blattformat, eine Schriftkopftabelle hinterlegt ist ?

            If cbTabelle.SelectedIndex >= 0 Then
                Dim Auswahl As cbTabellenZeile = CType(cbTabelle.Items(cbTabelle.SelectedIndex), cbTabellenZeile)

                'Fülle Table aus der Datenbank 
                Dim Table As DataTable = Nothing

                Try
                    ' Loads the layout rows of the selected table. On failure the dialog lists
                    ' possible causes, cancels and closes the form before anything is drawn.
                    Table = Data.DLM.EigenschaftsTabelleFuellen(Auswahl.Name, connection)
                Catch ex As Exception
                    ' Zeige eine Meldung an
                    MsgBox("Kein Zugriff auf Schriftkopf-Tabelle!" & Environment.NewLine & Environment.NewLine & _
                    "Mögliche Ursache:" & Environment.NewLine & _
                    "- Die Schriftkopftabelle '" & Auswahl.Name & "' ist nicht vorhanden." & Environment.NewLine & _
                    "- Die Schriftkopftabelle '" & Auswahl.Name & "' ist leer." & Environment.NewLine & _
                    "- Der in 'DLM_Blattformat' eingetragene Defaultname ist falsch.", _
                    MsgBoxStyle.Exclamation, "Schriftkopf-Tabelle")

                    DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Close()
                    Exit Sub
                End Try

                'Berechnet die Werte aus der Tabelle und setzt die TextBoxen
                Data.Config.AsInteger(FastFinderCommons.Configuration.ConfigItem.Fe_Anzahl_Revisionen, Nothing) = nupAnzahlRevisionen.Value
                ' The revision count is stored in the configuration on the line above, before
                ' drawing, so it is kept even if drawing fails. The offset texts are divided by
                ' 1000 like the table values. CType throws on text that is not a number, and that
                ' error goes to the Catch below.
                ZeichenKopf(document, Table, rdbAendZeile.Checked, nupAnzahlRevisionen.Value, (CType(TBVersatzX.Text, Double) / 1000), (CType(TBVersatzY.Text, Double) / 1000), chbAlwaysBox.Checked, GesamtRevision, RevBez)
            End If


        Catch ex As Exception
            FastFinderCommons.Utils.ExceptionBox("Fehler beim Schreiben des Schriftkopfs.", ex)
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Close()
        Finally
            Me.Cursor = Cursors.Default
        End Try

        ' Closes the dialog on every path that did not exit early.
        Close()
    End Sub

    ''' <summary>
    ''' Draws one text box per enabled row of Table, and one box per revision line for revision
    ''' rows. With NurAend it draws only the newest line of each revision column and skips all other
    ''' fields. Otherwise it draws every field and the last letzteXRevisionen revisions. VersatzX
    ''' and VersatzY arrive already divided by 1000 and are added to every row's origin.
    ''' </summary>
    Private Sub ZeichenKopf(ByVal Doc As FFDocument, ByVal Table As DataTable, ByVal NurAend As Boolean, ByVal letzteXRevisionen As Integer, ByVal VersatzX As Double, ByVal VersatzY As Double, ByVal AlwaysTextbox As Boolean, ByVal GesamtRevision(,) As String, ByVal MaxRevBez As String)

        ' Schriftkopf zusammensetzen
        Dim TB As sTBInfo
        If AlwaysTextbox Then TB.AlwaysTextbox = 1 Else TB.AlwaysTextbox = 2


        'Durchlaufe Werte bis zur maximalen (aktuellen) Revision 

        Dim MaxRevisionsIndex As Integer = -1
        Try
            ' The second dimension runs over revisions, and the walk-back assumes ids rise along
            ' it. Revisions whose id compares greater than MaxRevBez as a string are skipped. With
            ' ids A, B, C, D and MaxRevBez B, the index goes 3, 2, 1 and stops at 1. A Nothing
            ' history throws here, the error is swallowed and the index stays -1, so no revision
            ' lines are drawn.
            MaxRevisionsIndex = GesamtRevision.GetUpperBound(1)

            Do While MaxRevisionsIndex > -1
                If GesamtRevision(0, MaxRevisionsIndex) > MaxRevBez Then
                    MaxRevisionsIndex -= 1
                Else
                    Exit Do
                End If
            Loop


        Catch ex As Exception

        End Try

        Dim StartRevision As Integer
        ' StartRevision keeps at most letzteXRevisionen lines ending at MaxRevisionsIndex. Index 5
        ' with a count of 3 gives start 3, so revisions 3, 4 and 5 are drawn. A count larger than
        ' the history clamps the start to 0, and a negative count draws all revisions. A count of
        ' 0 gives start 6, so the loop draws nothing.
        If letzteXRevisionen > -1 Then
            StartRevision = MaxRevisionsIndex - letzteXRevisionen + 1
            If StartRevision < 0 Then StartRevision = 0
        Else
            StartRevision = 0
        End If

        Dim r As DataRow
        For Each r In Table.Rows

            ' Rows with Ja_Nein false are skipped entirely, so any box they drew earlier stays on
            ' the sheet.
            If CType(r.Item("Ja_Nein"), Boolean) Then

                ' Koordinaten bestimmen

                TB.X1 = (CType(r.Item("UrsprungX"), Double) / 1000) + VersatzX
                TB.Y2 = (CType(r.Item("UrsprungY"), Double) / 1000) + VersatzY

                TB.Hoehe = (CType(r.Item("Hoehe"), Double) / 1000)
                ' A negative stored height is made positive and reverses the stacking direction.
                ' Hoehe -5 gives 0.005 with nachunten -1, so the second revision line gets offset
                ' -0.005 and sits below the first. A positive height stacks upward.
                If TB.Hoehe < 0.0 Then
                    TB.nachunten = -1.0
                    TB.Hoehe = -1.0 * TB.Hoehe
                Else
                    TB.nachunten = 1.0
                End If
                TB.Y1 = TB.Y2 - TB.Hoehe
                TB.X2 = (CType(r.Item("Breite"), Double) / 1000) + TB.X1
                TB.Offset = 0.0

                TB.MaxZeichen = CType(r.Item("MaxZeichen"), Integer)
                Dim s_L_Z_R = CType(r.Item("L_Z_R"), String)
                TB.L_Z_R = 0
                ' Only the last character counts: 'Z' gives 1, 'R' gives 2 and anything else gives
                ' 0. These are the same codes that HA2t maps back to letters. A DBNull cell makes
                ' the CType above throw.
                If s_L_Z_R.EndsWith("Z") Then
                    TB.L_Z_R = 1
                End If
                If s_L_Z_R.EndsWith("R") Then
                    TB.L_Z_R = 2
                End If


                TB.Schriftart = CType(r.Item("Schriftart"), String)
                ' The font size is stored in thousandths, like the coordinates.
                TB.Schriftgrad = CType(r.Item("Schriftgrad"), Double) / 1000
                TB.Fett = CType(r.Item("Fett"), Boolean)
                TB.Kursiv = CType(r.Item("Kursiv"), Boolean)
                TB.Unterstrichen = CType(r.Item("Unterstrichen"), Boolean)
                ' The colour is read as Double and converted to Integer only in MakeTextbox.
                TB.Color = CType(r.Item("Farbe"), Double)

                ' The text is reset for every row because the same TB is reused across rows.
                TB.Text = ""

                'Revision hat einen Sonderstatus

                Dim isRevision As Integer = -1 'Revision_Available

                Dim Art As String
                ' ID_Nr selects how Bezeichnung is read. A missing column or a DBNull cell makes
                ' the assignment throw, and the row is then treated as having no special kind.
                Try
                    Art = r.Item("ID_Nr")
                Catch ex As Exception
                    Art = ""
                End Try


                If Art = "Datum" Then
                    'Datum erzeugen
                    Dim d As DateTime = DateAndTime.Now
                    ' Uses the current date in the short format of the current culture, not a date
                    ' taken from the document.
                    TB.Text = d.ToShortDateString
                ElseIf Art = "Custom" Then
                    'Custom verwenden
                    TB.Text = Doc.GetCustomProperty(CType(r.Item("Bezeichnung"), String))
                ElseIf Art = "Text" Then
                    'Text verwenden
                    TB.Text = CType(r.Item("Bezeichnung"), String)
                Else
                    'Kein Datum oder Custom

                    Dim aKey As String = CType(r.Item("Bezeichnung"), String)

                    ' Known field names map to FFDocument properties. Person fields go through
                    ' GetUserAlias so the configured full name is shown.
                    Select Case aKey
                        Case "DokuBez"
                            TB.Text = Doc.DokuBez
                        Case "RevBez"
                            TB.Text = Doc.RevBez
                        Case "Artikelnummer"
                            TB.Text = Doc.ArtikelNr
                        Case "Dateiname"
                            TB.Text = Path.GetFileName(Doc.Filename)
                        Case "Pfad- und Dateiname"
                            TB.Text = Doc.Filename
                        Case "Status"
                            TB.Text = Doc.Status
                        Case "Erstellt"
                            TB.Text = Doc.ErstelltDatum
                        Case "Autor"
                            TB.Text = GetUserAlias(Doc.Autor)
                        Case "Gespeichert"
                            TB.Text = Doc.Gespeichert
                        Case "Bearbeiter"
                            TB.Text = GetUserAlias(Doc.Bearbeiter)
                        Case "Projekt"
                            TB.Text = Doc.Projekt
                        Case "Material"
                            TB.Text = Doc.Material
                        Case "Gewicht"
                            ' Builds a format string with Gewichtsgenauigkeit decimals. A
                            ' precision of 2 gives '0.00', so a weight of 12.3456 prints as 12.35
                            ' followed by the unit.
                            Dim Format As String = "0."
                            For I As Integer = 1 To Doc.Gewichtsgenauigkeit
                                Format = Format & "0"
                            Next
                            TB.Text = Strings.Format(Doc.Gewicht, Format) & " " & Doc.Gewichtseinheit
                        Case "Titel"
                            TB.Text = Doc.Titel
                        Case "Thema"
                            TB.Text = Doc.Thema
                        Case "Manager"
                            TB.Text = GetUserAlias(Doc.Manager)
                        Case "Firma"
                            TB.Text = Doc.Firma
                        Case "Kategorie"
                            TB.Text = Doc.Kategorie
                        Case "Stichwörter"
                            TB.Text = Doc.Stichwörter
                        Case "Kommentar"
                            TB.Text = Doc.Kommentar
                        Case "Vorlage"
                            TB.Text = Doc.Vorlage
                        Case "Benennung1"
                            TB.Text = Doc.Benennung1
                        Case "Benennung2"
                            TB.Text = Doc.Benennung2
                        Case "Benennung3"
                            TB.Text = Doc.Benennung3
                        Case "Kategorie A"
                            TB.Text = Doc.KategorieA
                        Case "Kategorie B"
                            TB.Text = Doc.KategorieB
                        Case "Kategorie C"
                            TB.Text = Doc.KategorieC
                        Case "Kategorie D"
                            TB.Text = Doc.KategorieD
                        Case "Kategorie E"
                            TB.Text = Doc.KategorieE
                        Case "Massstab"
                            TB.Text = Doc.Massstab
                        ' Revision columns only set isRevision here. Their text is taken from
                        ' GesamtRevision after the Select.
                        Case "Revision_Nr"
                            'Revision_Nr
                            isRevision = 0 'Revision_Nr
                        Case "Revision_Datum"
                            'Revision_Datum
                            isRevision = 1 'RevNr_Datum
                        Case "Revision_Name"
                            'Revision_Name
                            isRevision = 2 'RevNr_Name
                        Case "Revision_Text"
                            'Revision_Text
                            isRevision = 3 'RevNr_Text

                        ' Unknown names are treated as custom property names, just like the
                        ' 'Custom' kind.
                        Case Else
                            'es ist keine Prop.Name aus dem Dialog sondern ein Custompropertie
                            TB.Text = Doc.GetCustomProperty(CType(r.Item("Bezeichnung"), String))
                    End Select


                End If

                ' Ordinary fields are redrawn only in full mode. With NurAend their existing boxes
                ' are left untouched.
                If isRevision = -1 Then

                    'es ist keine Revision
                    If NurAend = False Then
                        'nur ein Textbox zeichnen
                        MakeTextbox(Doc, TB)
                    End If

                Else
                    ' Revision
                    If NurAend Then

                        ' The single row is placed MaxRevisionsIndex rows from the first, counted
                        ' from StartRevision like the loop below. For example, index 4, start 2
                        ' and height 0.005 give offset 0.01. Without a revision up to MaxRevBez,
                        ' no row is drawn. Unlike the loop below, the name is not
                        ' passed through GetUserAlias and line feeds are kept.
                        If MaxRevisionsIndex > -1 Then
                            TB.Offset = (MaxRevisionsIndex - StartRevision) * TB.Hoehe * TB.nachunten
                            TB.Text = GesamtRevision(isRevision, MaxRevisionsIndex)
                            'Jede Zeile eine eigene Textbox
                            MakeTextbox(Doc, TB)
                        End If

                    Else
                        'die letzen X Revisionen zeichnen
                        For i As Integer = StartRevision To MaxRevisionsIndex
                            ' Each line moves one box height further from the first. Start 3, i 5
                            ' and height 0.005 give offset 0.01, or -0.01 when the stored height
                            ' is negative.
                            TB.Offset = (i - StartRevision) * TB.Hoehe * TB.nachunten

                            ' Revision names, at index 2, are mapped to full user names. The other
                            ' columns are used as stored.
                            If isRevision = 2 Then
                                TB.Text = GetUserAlias(GesamtRevision(isRevision, i))
                            Else
                                TB.Text = GesamtRevision(isRevision, i)
                            End If
                            ' Line feeds are removed so each revision stays on one line. Carriage
                            ' returns are kept.
                            TB.Text = TB.Text.Replace(Chr(10), "")

                            'Jede Zeile eine eigene Textbox
                            MakeTextbox(Doc, TB)
                        Next

                    End If


                End If
            End If
        Next r

    End Sub

    ''' <summary>
    ''' Replaces or creates one text box on the active sheet from TB. TB is passed ByRef, so
    ''' truncating to MaxZeichen also changes the caller's Text.
    ''' </summary>
    Private Sub MakeTextbox(ByVal Doc As FFDocument, ByRef TB As sTBInfo)
        'Diese Funktion zeichnet die Textbox

        Dim Drf = CType(Doc.SEDocument, SolidEdgeDraft.DraftDocument)

        ' vorhandene Textboxen löschen
        For Each aTB As SolidEdgeFrameworkSupport.TextBox In Drf.ActiveSheet.TextBoxes
            Dim X As Double, Y As Double, Z As Double
            aTB.GetOrigin(X, Y, Z)
            ' Removes at most one existing box: the first whose origin exactly equals X1 and the
            ' top edge Y2 plus Offset, compared as Doubles. A box at any other position is not
            ' matched and stays.
            If X = TB.X1 And Y = TB.Y2 + TB.Offset Then aTB.Delete() : Exit For
        Next

        ' With AlwaysTextbox 2 and empty text, the old box is still deleted above but no new one
        ' is drawn, so that position ends up empty.
        If (TB.AlwaysTextbox = 1) Or (TB.AlwaysTextbox = 2 And TB.Text <> "") Then
            'es wird eine Textbox benötigt

            Dim aTBU As Object = Drf.ActiveSheet.TextBoxes.AddByTwoPoints(TB.X1, TB.Y1 + TB.Offset, 0, TB.X2, TB.Y2 + TB.Offset, 0)
            ' The box spans from corner X1, Y1 to corner X2, Y2, both shifted by Offset.
            ' AddByTwoPoints returns Object, which is cast to the TextBox interface.
            Dim aTB As SolidEdgeFrameworkSupport.TextBox = CType(aTBU, SolidEdgeFrameworkSupport.TextBox)

            With aTB

                .Edit.Font = TB.Schriftart
                .Edit.TextSize = TB.Schriftgrad
                .Edit.Bold = TB.Fett
                .Edit.Italic = TB.Kursiv
                .Edit.UnderLine = TB.Unterstrichen
                ' CInt rounds a fractional stored colour value to the nearest integer.
                .Edit.Color = CInt(TB.Color)
                .Edit.HorizontalAlignment = CType(TB.L_Z_R, SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants)
                .PlacementType = SolidEdgeFrameworkSupport.TextPlacementTypeConstants.msoFixedText

                ' A MaxZeichen of 0 or less means no limit. Otherwise the text is cut, so
                ' 'ABCDEFG' with a limit of 5 becomes 'ABCDE'.
                If TB.MaxZeichen > 0 Then
                    If TB.Text.Length > TB.MaxZeichen Then
                        TB.Text = TB.Text.Substring(0, TB.MaxZeichen)
                    End If
                End If

                .TextScale = 1.0
                .Text = TB.Text
                .VerticalAlignment = SolidEdgeFrameworkSupport.TextVerticalAlignmentConstants.msoVerticalAnchorTop
            End With

        End If

    End Sub

    Private Function GetUserAlias(ByVal user As String) As String
        Dim cfg As New FastFinderCommons.Configuration.ConfigClass

        Dim UserName As String = Split(Data.DLM.LoginName, "\")(0) & "\" & user


        cfg.Load(Data.Connection, UserName)

        ' Falls back to the prefixed name when no full name is configured. It falls back to the
        ' raw user only when the setting is an empty string.
        Dim UsName As String = cfg.AsString(FastFinderCommons.Configuration.ConfigItem.User_UserNameFull, UserName)

        If UsName = "" Then
            UsName = user
        End If

        Return UsName
    End Function

#End Region

#Region " DoubleClick : Fill XLSFiles "

    ''' <summary>
    ''' Exports the active sheet's title block layout to Blattformat.xls and Properties.xls in the
    ''' add-in's folder, the reverse of ZeichenKopf. A text box reading 'Nullpunkt' marks the
    ''' origin. Every other non-empty box becomes a layout row relative to that origin, with lengths
    ''' multiplied by 1000.
    ''' </summary>
    Private Sub SchriftkopfForm_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick

        Dim x1 As Double, y1 As Double, z1 As Double
        Dim x2 As Double, y2 As Double, z2 As Double

        Dim XLSFileName As String

        Dim Index As New Dictionary(Of String, String) 'Criteria
        Dim PropKeys As New Dictionary(Of String, String)  'Alle Eigenschaftsnamen mit Spaltentyp
        Dim DocHashItem As New Dictionary(Of String, String)  'Werte je Tabellenfeldname

        ' Each key maps to itself. Only ContainsKey is used, to tell predefined field names from
        ' custom properties.
        Dim PropTranskript As New Dictionary(Of String, String) 'übersetzt alle vordefinierten Eigenschaftsnamen in Internen Namen
        PropTranskript.Clear()
        PropTranskript.Add("DokuBez", "DokuBez")
        PropTranskript.Add("RevBez", "RevBez")
        PropTranskript.Add("Artikelnummer", "Artikelnummer")
        PropTranskript.Add("Dateiname", "Dateiname")
        PropTranskript.Add("Pfad- und Dateiname", "Pfad- und Dateiname")
        PropTranskript.Add("Status", "Status")
        PropTranskript.Add("Erstellt", "Erstellt")
        PropTranskript.Add("Autor", "Autor")
        PropTranskript.Add("Gespeichert", "Gespeichert")
        PropTranskript.Add("Bearbeiter", "Bearbeiter")
        PropTranskript.Add("Projekt", "Projekt")
        PropTranskript.Add("Material", "Material")
        PropTranskript.Add("Gewicht", "Gewicht")
        PropTranskript.Add("Titel", "Titel")
        PropTranskript.Add("Thema", "Thema")
        PropTranskript.Add("Manager", "Manager")
        PropTranskript.Add("Firma", "Firma")
        PropTranskript.Add("Kategorie", "Kategorie")
        PropTranskript.Add("Stichwörter", "Stichwörter")
        PropTranskript.Add("Kommentar", "Kommentar")
        PropTranskript.Add("Vorlage", "Vorlage")
        PropTranskript.Add("Benennung1", "Benennung1")
        PropTranskript.Add("Benennung2", "Benennung2")
        PropTranskript.Add("Benennung3", "Benennung3")
        PropTranskript.Add("Kategorie A", "Kategorie A")
        PropTranskript.Add("Kategorie B", "Kategorie B")
        PropTranskript.Add("Kategorie C", "Kategorie C")
        PropTranskript.Add("Kategorie D", "Kategorie D")
        PropTranskript.Add("Kategorie E", "Kategorie E")
        PropTranskript.Add("Massstab", "Massstab")
        PropTranskript.Add("Revision_Text", "Revision_Text")
        PropTranskript.Add("Revision_Nr", "Revision_Nr")
        PropTranskript.Add("Revision_Datum", "Revision_Datum")
        PropTranskript.Add("Revision_Name", "Revision_Name")


        ' 2 Dateien erstellen Blattformat und Properties 
        ' Blattformat enthält den Inhalt und die Revisionsplatzierung eine Tabellenart
        ' Properties enthält die Positionierung und den Inhalt und die Formatierung aller Properties des Schriftkopfes

        ' als erste
        ' Blattformat.XLS


        Dim Drf = CType(document.SEDocument, SolidEdgeDraft.DraftDocument)

        ' Index holds the key columns for the upsert in XLSWrite, PropKeys holds the column names
        ' and types for CREATE TABLE, and DocHashItem holds the values to write.
        Index.Clear()
        Index.Add("Template", document.Vorlage)
        Index.Add("Blattformat", Blattformat)

        PropKeys.Clear()
        PropKeys.Add("Template", "char(255)")
        PropKeys.Add("Blattformat", "char(255)")
        PropKeys.Add("VersatzX", "Double")
        PropKeys.Add("VersatzY", "Double")

        PropKeys.Add("Schrifkopftabelle", "char(255)")

        DocHashItem.Clear()
        DocHashItem.Add("Template", document.Vorlage)
        DocHashItem.Add("Blattformat", Blattformat)

        '0.0 / 0.0/ 0.0    Der Treffpunkt des Koordinaten Tetraeders
        x1 = 0.0
        y1 = 0.0
        z1 = 0.0

        Dim TextBox As Object

        ' If several boxes read 'Nullpunkt', the last one found wins. Without one, the origin
        ' stays at 0, 0 and positions are written as absolute sheet coordinates.
        For Each TextBox In Drf.ActiveSheet.TextBoxes

            If TextBox.Text.ToString = "Nullpunkt" Then
                'Koordinaten bestimmen
                TextBox.GetOrigin(x1, y1, z1)
            End If
        Next


        ' Coordinates are multiplied by 1000, the inverse of the division in ZeichenKopf, so an
        ' origin at 0.015 is stored as 15.
        DocHashItem.Add("VersatzX", (x1 * 1000).ToString)
        DocHashItem.Add("VersatzY", (y1 * 1000).ToString)

        ' The table name written is the template's file name without its extension.
        DocHashItem.Add("Schrifkopftabelle", Path.GetFileNameWithoutExtension(document.Vorlage))

        ' Files are written next to the executing assembly. If the user keeps an existing file,
        ' rows are updated in it or added to it.
        XLSFileName = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Blattformat.xls"
        If File.Exists(XLSFileName) Then
            If MsgBox("Soll " & XLSFileName & " gelöscht werden?", MsgBoxStyle.YesNo, "XLS Löschen!") = MsgBoxResult.Yes Then
                Try
                    File.Delete(XLSFileName)
                Catch xe As Exception
                    MsgBox("Löschen nicht erfolgreich", MsgBoxStyle.Information)
                End Try
            End If
        End If


        ' If XLSCreateOpen fails, it returns a structure with no command. XLSWrite then throws,
        ' the message is shown and the handler ends after the Finally, without writing
        ' Properties.xls.
        Dim XLS As SXLS = XLSCreateOpen(XLSFileName, PropKeys)
        'XLS Datei mit 1 oder mehreren Spalten zum Druck öffnen oder erstellen

        ''gibt es beim Beispiel immer nur ein Blattformat , also nur einen Datensatz

        Try
            XLSWrite(XLS, Index, PropKeys, DocHashItem)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            XLSClose(XLS)
        End Try




        ' The second file gets one row per text box, keyed by template name and box text.
        PropKeys.Clear()
        PropKeys.Add("Name", "char(255)")
        PropKeys.Add("Art", "char(255)")
        PropKeys.Add("Meta", "char(255)")
        PropKeys.Add("Anzeigen", "char(255)")
        PropKeys.Add("UrsprungX", "Double")
        PropKeys.Add("UrsprungY", "Double")
        PropKeys.Add("Breite", "Double")
        PropKeys.Add("Höhe", "Double")
        PropKeys.Add("AnzahlZeichen", "Double")
        PropKeys.Add("Bündigkeit", "char(255)")
        PropKeys.Add("Schriftart", "char(255)")
        PropKeys.Add("Schriftgrad", "Double")
        PropKeys.Add("Fett", "char(255)")
        PropKeys.Add("Kursiv", "char(255)")
        PropKeys.Add("Unterstrichen", "char(255)")
        PropKeys.Add("Farbe", "Double")

        XLSFileName = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Properties.xls"
        If File.Exists(XLSFileName) Then
            If MsgBox("Soll " & XLSFileName & " gelöscht werden?", MsgBoxStyle.YesNo, "XLS Löschen!") = MsgBoxResult.Yes Then
                Try
                    File.Delete(XLSFileName)
                Catch xe As Exception
                    MsgBox("Löschen nicht erfolgreich", MsgBoxStyle.Information)
                End Try
            End If
        End If

        ' Reuses the same variable for the second workbook. A failure here surfaces in the Try
        ' below at the first XLSWrite.
        XLS = XLSCreateOpen(XLSFileName, PropKeys)

        '-------------------------------------------------------------------------------------------------

        ' Alle Textboxen aus dem Model holen
        Dim aTB As Object

        ' Schriftkopf zusammensetzen
        Try
        ' The boxes are accessed late bound through the untyped loop variable.
        For Each aTB In Drf.ActiveSheet.TextBoxes

            Dim FF_Text As String
            FF_Text = aTB.text.ToString

            ' Die Kopftextboxen sind nicht von Edge
            If FF_Text <> "" And FF_Text <> "Nullpunkt" Then

                ' Criterien
                DocHashItem.Clear()

                ' als erstes Template setzen , um die Übereinstimmung zu zeigen 
                DocHashItem.Add("Name", Path.GetFileNameWithoutExtension(document.Vorlage))

                ' Texts that are not a predefined field name are marked 'Custom', so ZeichenKopf
                ' reads them as custom property names.
                If PropTranskript.ContainsKey(FF_Text) = False Then
                    DocHashItem.Add("Art", "Custom")
                Else
                    DocHashItem.Add("Art", "")
                End If
                DocHashItem.Add("Meta", FF_Text)

                ' Position relativ zum Nullpunkt
                aTB.GetOrigin(x2, y2, z2)
                ' Every exported row is enabled, with alignment letter 'Z', no length limit and
                ' colour 0. Only position, size and font come from the box itself.
                DocHashItem.Add("Anzeigen", "WAHR")
                ' The position is the box origin relative to Nullpunkt, so a box at 0.120 with the
                ' origin at 0.020 is stored as 100.
                DocHashItem.Add("UrsprungX", ((x2 - x1) * 1000).ToString)
                DocHashItem.Add("UrsprungY", ((y2 - y1) * 1000).ToString)
                DocHashItem.Add("Breite", (CType(aTB.Width, Double) * 1000).ToString)
                DocHashItem.Add("Höhe", (CType(aTB.Height, Double) * 1000).ToString)
                DocHashItem.Add("AnzahlZeichen", "0")

                DocHashItem.Add("Bündigkeit", "Z")

                DocHashItem.Add("Schriftart", aTB.Edit.Font.ToString)
                DocHashItem.Add("Schriftgrad", (CType(aTB.Edit.TextSize, Double) * 1000).ToString)
                DocHashItem.Add("Fett", b2t(aTB.Edit.Bold))
                DocHashItem.Add("Kursiv", b2t(aTB.Edit.Italic))
                DocHashItem.Add("Unterstrichen", b2t(aTB.Edit.Underline))

                DocHashItem.Add("Farbe", "0")

                'XLS Datei mit 1 oder mehreren Spalten zum Druck öffnen oder erstellen
                Index.Clear()
                ' Rows are matched by template name and box text. Two boxes with the same text
                ' therefore share one row, and the later box overwrites it.
                Index.Add("Name", Path.GetFileNameWithoutExtension(document.Vorlage))
                Index.Add("Meta", FF_Text)

                XLSWrite(XLS, Index, PropKeys, DocHashItem)
            End If
        Next
        Catch ex As Exception
            ' An error stops the export at the current box. Rows already written stay in the file.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        Finally
            XLSClose(XLS)
        End Try

        ' Closes the form even after an error in this second export.
        Close()

    End Sub
    ''' <summary>
    ''' Writes booleans as the text 'WAHR' or 'FALSCH', the same text used for the Anzeigen column.
    ''' </summary>
    Private Function b2t(ByVal b As Boolean) As String
        If b Then Return "WAHR" Else Return "FALSCH"
    End Function

    ''' <summary>
    ''' Maps alignment codes 1 and 2 to 'Z' and 'R'. Any other value gives 'L'.
    ''' </summary>
    Private Function HA2t(ByVal ha As Integer) As String
        If ha = 1 Then
            Return "Z"
        ElseIf ha = 2 Then
            Return "R"
        Else
            Return "L"
        End If
    End Function

    ''' <summary>
    ''' State of one open workbook: the bracketed sheet name ready to be concatenated into SQL, the
    ''' connection, and one command reused for every statement.
    ''' </summary>
    Private Structure SXLS
        Dim TableName As String
        Dim Verbdg As OleDbConnection
        Dim cmd As OleDbCommand
    End Structure

    ''' <summary>
    ''' Opens the workbook through OleDb and picks its first table, or creates one with the given
    ''' columns if the workbook has none. The caller must pass the result to XLSClose. On a schema
    ''' or create failure the connection is closed and an empty structure is returned.
    ''' </summary>
    Private Function XLSCreateOpen(ByVal FileName As String, ByVal Items As Dictionary(Of String, String)) As SXLS

        'erstellt oder öffnet eine XLS Datei und gibt die Verbindung zurück
        'FileName : Datei-Name
        'Items : Feldname , Info
        'Return : Verbindung zu xls Datei

        Dim Result As SXLS
        Result.TableName = ""
        Result.cmd = Nothing
        Result.Verbdg = Nothing

        Dim ConStr As String = XLSConnectionString(FileName)
        Dim Verbdg As New OleDbConnection(ConStr)
        ' Open throws if the file cannot be opened, so the State check below is only a fallback.
        Verbdg.Open()

        If Verbdg.State <> ConnectionState.Open Then
            Return Result
        Else

            Result.Verbdg = Verbdg
            Result.cmd = Verbdg.CreateCommand()

            '#### Mit ExcelApp an Stelle Verbdg
            ' Wollte hier den EXEL Sheetnamen herauslesen.
            'Meine natürlich , wenn es eine Tabelle gibt , immer auf Teil 1 das  Arbeitsblatt trifft
            'Aber bei Leerstand stimmt der Sheetname nicht mit dem Tabellennamen überein.
            'und bei "CREATE TABLE " + Tbl + "...." passiert nichts wenn Tbl nicht mit dem Sheetname übereinstimmmt.
            If Result.TableName = "" Then
                Try
                    ' Only the first table in the schema list is used, whatever its name.
                    Dim aTable As DataTable = Result.Verbdg.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New [Object]() {Nothing, Nothing, Nothing, "TABLE"})

                    If aTable.Rows.Count > 0 Then
                        Result.TableName = aTable.Rows(0)("TABLE_NAME").ToString
                        ' A name without '$' is completed, so 'Blattformat' becomes
                        ' 'Blattformat$'.
                        If Result.TableName.EndsWith("$") = False Then
                            Result.TableName = Result.TableName & "$"
                        End If
                    Else
                        ' A workbook with no table gets one named after the file, with columns in
                        ' the dictionary's insertion order, for example '[Template] char(255),
                        ' [VersatzX] Double'.
                        Result.TableName = Path.GetFileNameWithoutExtension(FileName)
                        'Create new table
                        Dim cmd As String = "CREATE TABLE [" & Result.TableName & "]("
                        Dim First As Boolean = True
                        For Each Item As KeyValuePair(Of String, String) In Items
                            If First Then
                                cmd = cmd & "[" & Item.Key & "] " & Item.Value
                                First = False
                            Else
                                cmd = cmd & ", [" & Item.Key & "] " & Item.Value
                            End If
                        Next
                        cmd = cmd & ")"

                        Result.cmd.CommandText = cmd
                        Result.cmd.ExecuteNonQuery()

                    End If

                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Result.Verbdg.Close()
                    Return Nothing
                End Try

            Else
                'Nichts Tun
            End If

            If Result.TableName.EndsWith("$") = False Then
                Result.TableName = Result.TableName & "$"
            End If
            ' The surrounding spaces let callers append the name directly after keywords, as in
            ' 'SELECT * FROM' & ' [Blattformat$] ' & 'WHERE ...'.
            Result.TableName = " [" & Result.TableName & "] "
            Return Result
        End If

    End Function

    ''' <summary>
    ''' Upserts one row: a SELECT on the key columns decides between INSERT and UPDATE. Every value
    ''' goes in as a positional '?' parameter, so parameters must be added in the same order as
    ''' their placeholders. Failures throw, and the return value is always True.
    ''' </summary>
    Private Function XLSWrite(ByVal XLS As SXLS, ByVal Index As Dictionary(Of String, String), ByVal Items As Dictionary(Of String, String), ByVal Values As Dictionary(Of String, String)) As Boolean

        'Eine Zeile in eine XLS Datei schreiben mit 1 oder mehreren Spalten
        'FileName : XLS Datei
        'Index : Feldname, Info für die Zeilensuche
        'Items : Feldname, Info 
        'Return : immer True

        Dim Where As String = "WHERE ["
        Dim First As Boolean = True
        For Each Item As KeyValuePair(Of String, String) In Index
            If First Then
                ' Index must hold at least one entry. Otherwise the clause ends as 'WHERE [' and
                ' the query fails.
                Where = Where & Item.Key & "] = ?"
                First = False
            Else
                Where = Where & " AND [" & Item.Key & "] = ?"
            End If
        Next

        Dim cmd As String = "SELECT * FROM" & XLS.TableName & Where
        XLS.cmd.CommandText = cmd
        XLS.cmd.Parameters.Clear()
        XLSAddParameters(XLS.cmd, Index)
        ' ExecuteScalar returns Nothing only when no row matches. A matching row whose first
        ' column is empty gives DBNull and still leads to an UPDATE.
        Dim obj As Object = XLS.cmd.ExecuteScalar
        XLS.cmd.Parameters.Clear()

        If obj Is Nothing Then

            Dim Field As String = "("
            Dim Value As String = " VALUES("

            First = True
            For Each Item As KeyValuePair(Of String, String) In Values
                If First Then
                    Field = Field & "[" & Item.Key & "]"
                    Value = Value & "?"
                    First = False
                Else
                    Field = Field & ", [" & Item.Key & "]"
                    Value = Value & ", ?"
                End If
            Next
            Field = Field & ")"
            Value = Value & ")"
            ' With values Template, Blattformat and VersatzX this becomes 'INSERT INTO
            ' [Blattformat$] ([Template], [Blattformat], [VersatzX]) VALUES(?, ?, ?)'.
            cmd = "INSERT INTO" & XLS.TableName & Field & Value
            XLS.cmd.CommandText = cmd
            XLSAddParameters(XLS.cmd, Values)

        Else

            Dim Value As String = "SET "
            First = True
            For Each Item As KeyValuePair(Of String, String) In Values
                If First Then
                    Value = Value & "[" & Item.Key & "] = ? "
                    First = False
                Else
                    Value = Value & ", [" & Item.Key & "] = ? "
                End If
            Next

            ' The SET placeholders come before the WHERE placeholders, so values are added before
            ' keys. With five values and two keys the command carries seven parameters, and the
            ' last two are the keys.
            cmd = "UPDATE" & XLS.TableName & Value & Where
            XLS.cmd.CommandText = cmd
            XLSAddParameters(XLS.cmd, Values)
            XLSAddParameters(XLS.cmd, Index)
        End If
        XLS.cmd.ExecuteNonQuery()

        Return True
    End Function

    Private Sub XLSAddParameters(ByVal cmd As OleDbCommand, ByVal Params As Dictionary(Of String, String))
        'Werte in der Reihenfolge der Platzhalter übergeben
        For Each Item As KeyValuePair(Of String, String) In Params
            ' OleDb binds by position and ignores the parameter name. A Nothing value is written
            ' as an empty string.
            cmd.Parameters.AddWithValue("?", If(Item.Value, ""))
        Next
    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when there is no connection, as after a failed
    ''' XLSCreateOpen.
    ''' </summary>
    Private Function XLSClose(ByVal XLS As SXLS) As Boolean

        'Dateiverbindung schließen

        Try
            XLS.Verbdg.Close()
            XLSClose = True
        Catch ex As Exception
            XLSClose = False
        End Try
    End Function

    ''' <summary>
    ''' Builds an OleDb connection string for an Excel file, using whichever of the two accepted
    ''' providers is installed. If both are present, the one enumerated last wins. Throws when
    ''' neither is found.
    ''' </summary>
    Public Function XLSConnectionString(ByVal XLSFileName As String, Optional ByVal withHeader As Boolean = False) As String
        ' to write a excel file or to read from

        Dim FoundedProvider As String

        Dim dataReader As OleDbDataReader = OleDbEnumerator.GetRootEnumerator()
        FoundedProvider = ""
        Dim FoundProvider As Boolean = False

        Trace.WriteLine("OLE DB - installed Providers")
        Trace.Indent()
        While dataReader.Read()
            Dim Prov As String = dataReader(0)
            Trace.WriteLine(Prov)
            If Prov.Equals("Microsoft.ACE.OLEDB.12.0") OrElse Prov.Equals("Microsoft.Jet.OLEDB.4.0") Then
                FoundedProvider = Prov
                FoundProvider = True
            End If
        End While
        dataReader.Close()
        Trace.Unindent()
        Trace.WriteLine("Using : " & FoundedProvider)
        If FoundProvider = False Then
            Throw New Exception("Es steht kein Excel OLE DB zur Verfügung!")
        End If
        '-------------------------------------------------
        Dim excelMarker As String

        ' 'Excel 8.0' selects the .xls workbook format.
        excelMarker = "Excel 8.0"

        ' Only with withHeader are the extended properties quoted and HDR set. The callers here
        ' use the default.
        If withHeader Then
            Return "Provider=" & FoundedProvider & ";Data Source=" & XLSFileName & ";Extended Properties=""" & excelMarker & ";HDR=YES"""
        Else
            Return "Provider=" & FoundedProvider & ";Data Source=" & XLSFileName & ";Extended Properties=" & excelMarker & ";"
        End If

    End Function

#End Region

    ''' <summary>
    ''' Persists the option on every change. It may also run when the constructor applies the stored
    ''' value, and then writes that same value back.
    ''' </summary>
    Private Sub ChBFromDraft_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChBFromDraft.CheckedChanged
        Data.Config.AsBoolean(FastFinderCommons.Configuration.ConfigItem.Fe_Schriftkopf_FromDraft, Nothing) = ChBFromDraft.Checked
    End Sub
End Class
