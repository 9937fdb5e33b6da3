' Shows a document's metadata in this form and writes edits back to it. OnLoad sets label captions
' from configuration, shows the weight with a precision-based format and colour, and highlights
' labels of mandatory fields listed in a property table. OnClosing turns the weight box back into
' a plain number and cancels closing if it does not parse. Only when the dialog ends with OK does
' OnClosed copy changed control values into Document. OnClosed then always clears sDocument, so
' the file-name buttons, which read sDocument.Filename, work only while the form is open.
#Region "Imports"

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Diagnostics
Imports System.Environment
Imports System.IO

Imports FFedge.classConstants
Imports FastFinderCommons
Imports FastFinderCommons.DLM
Imports FastFinderCommons.Utils

#End Region ' Imports

Partial Friend Class MetadatenForm
    Inherits System.Windows.Forms.Form

#Region "Form Functions / Control Code"

    ''' <summary>
    ''' The base call comes first so the Load event is raised before the controls are filled.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Each caption is the configured text plus a colon, so renaming a field only needs a
        ' configuration change.
        lblDokuBez.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormDocuBez) & ":"
        lblArtikelnummer.Text = Data.Config.AsString(Configuration.ConfigItem.MdFormArtikelnummer) & ":"
        lblBenennung1.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormBenennung1) & ":"
        lblBenennung2.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormBenennung2) & ":"
        lblBenennung3.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormBenennung3) & ":"
        lblProjekt.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormProjekt) & ":"
        lblTitel.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormTitelName) & ":"
        lblThema.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormThemaName) & ":"
        lblManager.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormManagerName) & ":"
        lblFirma.Text = Data.Config.AsString(Configuration.ConfigItem.MdFormFirmaName) & ":"
        lblKommentar.Text = Data.Config.AsString(Configuration.ConfigItem.MdFormKommentarName) & ":"
        lblKategorie.Text = Data.Config.AsString(Configuration.ConfigItem.MdFormKategorieName) & ":"
        lblMaterial.Text = Data.Config.AsString(Configuration.ConfigItem.MDFormMaterial) & ":"

        ''' <remarks>Begründung warum getrennt: "0.00 kg" ist wesentlich ansprechender analog zum Original</remarks>
        Dim strFormat = "0."
        ' Adds one zero per decimal place. For example, Gewichtsgenauigkeit 2 gives "0.00", so a
        ' weight of 1.5 shows as "1.50" followed by the unit.
        For i = 1 To Document.Gewichtsgenauigkeit
            strFormat += "0"
        Next
        Gewicht.Text = Format(Document.Gewicht, strFormat) & " " & Document.Gewichtseinheit
        ' The weight is display-only here because the box is disabled.
        Gewicht.Enabled = False
        ' Beige marks a weight that is up to date and LightCoral one that is not, so the user can
        ' see a stale value before closing.
        If Document.GewichtIsUpToDate Then
            Gewicht.BackColor = Color.Beige
            Gewicht.ForeColor = Color.Black
        Else
            Gewicht.BackColor = Color.LightCoral
            Gewicht.ForeColor = Color.Black
        End If

        ' Mandatory-field highlighting runs only when data is available and the configuration
        ' switch is on.
        If Data.IsDataAvailable(True) Then
            If Data.Config.AsBoolean(Configuration.ConfigItem.MandatoryFieldsEnabled) Then
                Dim typeName = ""
                Dim result As DialogResult = DialogResult.OK
                ' Any failure while reading the table or a row ends highlighting silently. Labels
                ' already coloured keep their colour.
                Try
                    ' Looks first for a type-specific table named "Pflichtfeld" plus the
                    ' document's extension. If that table has no rows, it falls back to the
                    ' generic "Pflichtfeld" table.
                    Dim table As DataTable = Data.DLM.EigenschaftsTabelleFuellen("Pflichtfeld" & Data.GetExtensionFromDocumentTypeConstants(Document.SEDocument.Type), Data.Connection)
                    If table.Rows.Count = 0 Then
                        table = Data.DLM.EigenschaftsTabelleFuellen("Pflichtfeld", Data.Connection)
                        If table.Rows.Count = 0 Then
                        End If
                    End If
                    ' Gold is the single highlight colour for every mandatory label.
                    Dim colour As Color = Color.Gold
                    For Each row As DataRow In table.Rows
                        typeName = "egal"
                        ' Only rows whose Ja_Nein column is true mark a field as mandatory.
                        If CBool(row("Ja_Nein")) Then
                            Dim ID_Nr As String
                            ' A missing or null ID_Nr makes CStr throw, so it becomes an empty
                            ' string and the row is matched by Bezeichnung in the Case Else
                            ' branch.
                            Try
                                ID_Nr = CStr(row("ID_Nr"))
                            Catch ex As Exception
                                ID_Nr = ""
                            End Try
                            Dim bez As String = CStr(row("Bezeichnung"))
                            Select Case ID_Nr
                                ' Rows with ID_Nr "Custom" map to the two creation labels. All
                                ' other rows are matched by their Bezeichnung.
                                Case "Custom"
                                    Select Case bez
                                        Case "Erstellt_Datum"
                                            lblErstelltAm.BackColor = colour
                                        Case "Erstellt_Name"
                                            lblErstelltVon.BackColor = colour
                                    End Select
                                Case Else
                                    Select Case bez
                                        Case "DokuBez"
                                            lblDokuBez.BackColor = colour
                                        Case "Artikelnummer"
                                            lblArtikelnummer.BackColor = colour
                                        Case "RevBez"
                                            lblRevision.BackColor = colour
                                        Case "Revision_Text"
                                            lblRevisionsbeschreibung.BackColor = colour
                                        Case "Projekt"
                                            lblProjekt.BackColor = colour
                                        Case "Material"
                                            lblMaterial.BackColor = colour
                                        ' Names in this Select with no statement, such as Gewicht,
                                        ' the aliases and the lettered categories, match a case
                                        ' but leave every label unchanged.
                                        Case "Gewicht"
                                        Case "Benennung1"
                                            lblBenennung1.BackColor = colour
                                        Case "Benennung2"
                                            lblBenennung2.BackColor = colour
                                        Case "Benennung3"
                                            lblBenennung3.BackColor = colour
                                        Case "Titel"
                                            lblTitel.BackColor = colour
                                        Case "Thema"
                                            lblThema.BackColor = colour
                                        Case "Autor"
                                            lblAutor.BackColor = colour
                                        Case "Manager"
                                            lblManager.BackColor = colour
                                        Case "Firma"
                                            lblFirma.BackColor = colour
                                        Case "Kategorie"
                                            lblKategorie.BackColor = colour
                                        Case "Stichwörter"
                                            lblSchluesselwoerter.BackColor = colour
                                        Case "Kommentar"
                                            lblKommentar.BackColor = colour
                                        Case "AliasA"
                                        Case "AliasB"
                                        Case "AliasC"
                                        Case "AliasD"
                                        Case "AliasE"
                                        Case "AliasF"
                                        Case "AliasG"
                                        Case "Kategorie A"
                                        Case "Kategorie B"
                                        Case "Kategorie C"
                                        Case "Kategorie D"
                                        Case "Kategorie E"
                                        Case "Erstellt"
                                        Case "Gespeichert"
                                        Case "Bearbeiter"
                                    End Select
                            End Select
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the form closes and can veto it through e.Cancel.
    ''' </summary>
    Protected Overloads Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            ' An empty weight box skips the check, so an empty weight is allowed.
            If Gewicht.Text <> "" Then
                ''' <remarks>Begründung warum getrennt: "0.00 kg" ist wesentlich ansprechender analog zum Original</remarks>
                Dim strFormat = "0."
                For i = 1 To Document.Gewichtsgenauigkeit
                    strFormat += "0"
                Next
                ' Replaces the shown text with Document.Gewicht formatted without the unit. For
                ' example, "1.50 kg" becomes "1.50", so the parse below and OnClosed read a bare
                ' number.
                Gewicht.Text = Format(Document.Gewicht, strFormat)

                ' Parsing is only a check here. A failure jumps to the Catch block.
                Dim dDecimal As Decimal = Decimal.Parse(Gewicht.Text)
            End If
        Catch
            ' Shows the failing text and keeps the form open by cancelling the close.
            MsgBox(String.Format("Gewicht {0} ist keine gültige Zahlenangabe. Geben Sie eine eine Zahl ein, oder lassen Sie das Feld leer.", Gewicht.Text), MsgBoxStyle.Critical, "Ungültige Zahlenangabe")
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Edits are written back only when DialogResult is OK. Any other result discards them.
    ''' </summary>
    Protected Overloads Overrides Sub OnClosed(ByVal e As System.EventArgs)
        If DialogResult = DialogResult.OK Then
            Try
                With Document
                    ' Each property is assigned only when it differs, so unchanged values are not
                    ' rewritten.
                    If Not DokuBez.Text = .DokuBez Then .DokuBez = DokuBez.Text
                    If Not ANr.Text = .ArtikelNr Then .ArtikelNr = ANr.Text
                    ' A change to either the revision label or the revision text sets both. It
                    ' also stamps RevisionAm with the current time and RevisionVon with the
                    ' Windows user name.
                    If Not RevText.Text = .RevText Or Not RevBez.Text = .RevBez Then
                        .RevBez = RevBez.Text
                        .RevText = RevText.Text
                        .RevisionAm = Now.ToString
                        .RevisionVon = UserName
                    End If
                    If Not Projekt.Text = .Projekt Then .Projekt = Projekt.Text
                    If Not Material.Text = .Material Then .Material = Material.Text
                    ' By now the text holds the unit-less number left by OnClosing. An empty box
                    ' calls GewichtUnset instead of storing zero.
                    If Gewicht.Text <> "" Then
                        If Not .Gewicht = Decimal.Parse(Gewicht.Text) Then .Gewicht = Decimal.Parse(Gewicht.Text)
                    Else
                        .GewichtUnset()
                    End If
                    If Not Benennung1.Text = .Benennung1 Then .Benennung1 = Benennung1.Text
                    If Not Benennung2.Text = .Benennung2 Then .Benennung2 = Benennung2.Text
                    If Not Benennung3.Text = .Benennung3 Then .Benennung3 = Benennung3.Text
                    If Not Titel.Text = .Titel Then .Titel = Titel.Text
                    If Not Thema.Text = .Thema Then .Thema = Thema.Text
                    If Not Autor.Text = .Autor Then .Autor = Autor.Text
                    If Not Manager.Text = .Manager Then .Manager = Manager.Text
                    If Not Firma.Text = .Firma Then .Firma = Firma.Text
                    If Not Kategorie.Text = .Kategorie Then .Kategorie = Kategorie.Text
                    If Not Schlüsselwörter.Text = .Stichwörter Then .Stichwörter = Schlüsselwörter.Text
                    If Not Anmerkungen.Text = .Kommentar Then .Kommentar = Anmerkungen.Text
                    If Not ErstelltNameOriginal.Text = .ErstelltNameOriginal Then .ErstelltNameOriginal = ErstelltNameOriginal.Text
                    If Not ErstelltDatumOriginal.Text = .ErstelltDatumOriginal Then .ErstelltDatumOriginal = ErstelltDatumOriginal.Text
                    ' The seven alias boxes and the seven value boxes below map one-to-one to
                    ' Hauptwert A through G.
                    If Not cbAliasA.Text = .GetHauptwertAlias(Hauptwert.A) Then .SetHauptwertAlias(Hauptwert.A, cbAliasA.Text)
                    If Not cbAliasB.Text = .GetHauptwertAlias(Hauptwert.B) Then .SetHauptwertAlias(Hauptwert.B, cbAliasB.Text)
                    If Not cbAliasC.Text = .GetHauptwertAlias(Hauptwert.C) Then .SetHauptwertAlias(Hauptwert.C, cbAliasC.Text)
                    If Not cbAliasD.Text = .GetHauptwertAlias(Hauptwert.D) Then .SetHauptwertAlias(Hauptwert.D, cbAliasD.Text)
                    If Not cbAliasE.Text = .GetHauptwertAlias(Hauptwert.E) Then .SetHauptwertAlias(Hauptwert.E, cbAliasE.Text)
                    If Not cbAliasF.Text = .GetHauptwertAlias(Hauptwert.F) Then .SetHauptwertAlias(Hauptwert.F, cbAliasF.Text)
                    If Not cbAliasG.Text = .GetHauptwertAlias(Hauptwert.G) Then .SetHauptwertAlias(Hauptwert.G, cbAliasG.Text)
                    If Not tbHWA.Text = .GetHauptwert(Hauptwert.A, False) Then .SetHauptwert(Hauptwert.A, tbHWA.Text)
                    If Not tbHWB.Text = .GetHauptwert(Hauptwert.B, False) Then .SetHauptwert(Hauptwert.B, tbHWB.Text)
                    If Not tbHWC.Text = .GetHauptwert(Hauptwert.C, False) Then .SetHauptwert(Hauptwert.C, tbHWC.Text)
                    If Not tbHWD.Text = .GetHauptwert(Hauptwert.D, False) Then .SetHauptwert(Hauptwert.D, tbHWD.Text)
                    If Not tbHWE.Text = .GetHauptwert(Hauptwert.E, False) Then .SetHauptwert(Hauptwert.E, tbHWE.Text)
                    If Not tbHWF.Text = .GetHauptwert(Hauptwert.F, False) Then .SetHauptwert(Hauptwert.F, tbHWF.Text)
                    If Not tbHWG.Text = .GetHauptwert(Hauptwert.G, False) Then .SetHauptwert(Hauptwert.G, tbHWG.Text)
                    ' Every slot is cleared first and then refilled from the list, where each
                    ' item's Tag is its index. For example, with three slots and items tagged 0
                    ' and 2, slot 1 ends up Nothing. A Tag outside the array bounds throws and is
                    ' reported below.
                    Dim tmpZusDoku As String() = .ZusDoku
                    For i As Integer = 0 To tmpZusDoku.Length - 1
                        tmpZusDoku(i) = Nothing
                    Next
                    For Each itm As ListViewItem In lvZusDoku.Items
                        tmpZusDoku(CInt(itm.Tag)) = itm.SubItems(1).Text
                    Next
                    ' The rebuilt array is assigned back through the ZusDoku property.
                    .ZusDoku = tmpZusDoku
                    ' BenDef is replaced only when BenDefChanged is set. The new array holds the
                    ' CustomProperty objects stored in the item Tags, in list order.
                    If BenDefChanged Then
                        Dim tmplist As New ArrayList
                        For Each itm As ListViewItem In LVBenDef.Items
                            tmplist.Add(CType(itm.Tag, FFDocument.CustomProperty))
                        Next
                        .BenDef = CType(tmplist.ToArray(GetType(FFDocument.CustomProperty)), FFDocument.CustomProperty())
                    End If
                End With
            Catch ex As Exception
                ' An exception stops the remaining assignments, but earlier ones stay applied to
                ' Document.
                ExceptionBox("Fehler beim Setzen der Eigenschaften.", ex)
            End Try
        End If

        ' Cleared on every close, whatever the dialog result.
        sDocument = Nothing
    End Sub

    Private Sub ButtonANrFromFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonANrFromFile.Click
        ' For example, "C:\Teile\Welle-100.par" gives "Welle-100".
        ANr.Text = GetANrFromFilename(sDocument.Filename)
    End Sub

    Private Sub ButtonDokuBezFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDokuBezFromFile.Click
        DokuBez.Text = GetDokuBezFromFilename(sDocument.Filename)
    End Sub

    ''' <summary>
    ''' Shared because it needs only the path, not the form's document.
    ''' </summary>
    Friend Shared Function GetANrFromFilename(ByVal strfilename As String) As String
        Return System.IO.Path.GetFileNameWithoutExtension(strfilename)
    End Function

    ''' <summary>
    ''' Returns the file name without extension and strips a trailing revision label together with
    ''' the one character before it. Any error returns an empty string.
    ''' </summary>
    Friend Function GetDokuBezFromFilename(ByVal strfilename As String) As String
        Dim result As String
        Try
            Dim VBS As String = Path.GetFileNameWithoutExtension(strfilename)

            Dim obj As Object = Nothing
            Dim strFNParam As String = "" ' FileNamingParameters
            ' The global parameter is read as a string and used as an extra accepted separator. It
            ' stays empty when the call returns Nothing.
            Data.seApp.GetGlobalParameter(CType(33, SolidEdgeFramework.ApplicationGlobalConstants), obj)
            If Not obj Is Nothing Then strFNParam = CStr(obj)

            ' Revisionsbezeichnung aus dem Namen entfernen
            If VBS.EndsWith(sDocument.RevBez) Then
                ' Without this guard an empty RevBez would always match, because every string ends
                ' with "".
                If sDocument.RevBez.Length > 0 Then
                    ' Takes the character just before the revision label. If the name consists
                    ' only of the label, the index is -1 and the Catch returns "".
                    Dim lastChar As Char = CChar(VBS.Substring(VBS.Length - sDocument.RevBez.Length - 1, 1))
                    ' A character code below '0' or above 'z', or one equal to the parameter
                    ' value, counts as a separator. For example, "Welle-B" with RevBez "B" has
                    ' '-', which is below '0', so the result is "Welle".
                    If lastChar < "0" Or lastChar > "z" Or lastChar = strFNParam Then
                        ' Drops the label and its separator. Math.Max keeps the length from going
                        ' negative.
                        result = VBS.Substring(0, Math.Max(0, VBS.Length - 1 - sDocument.RevBez.Length))
                    Else
                        ' A letter or digit before the label, as in "WelleB", means the label is
                        ' part of the name, so the name is kept whole.
                        result = VBS
                    End If
                Else
                    result = VBS
                End If
            Else
                result = VBS
            End If
        Catch ex As Exception
            ' The message goes only to debug output; callers just see an empty result.
            Debug.WriteLine(ex.Message)
            result = ""
        End Try
        Return result
    End Function

#End Region ' Form Functions / Control Code

End Class
