' Event handlers of the metadata form fill and edit the fields of one document. The handlers copy
' results from the model-to-draft dialog into the form, keep a list of additional documents with
' numeric slots 0 to 99, take alias descriptions from the categorization table, and edit the
' custom property list. Each custom property row carries its property object in its Tag. The
' commit button's Tag decides the editor mode: Nothing means add, a property means edit.
' ShowCustomProperty and OfferNewCustomProperty prepare that state before bBenDefCommit_Click uses
' it, and BenDefChanged is set after every change to the list.
Imports System.Runtime.InteropServices
Imports FastFinderCommons.FilterTypes
Imports FastFinderCommons.GARRIVAN

Partial Friend Class MetadatenForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dialog gets the current document, and its results are applied only when it closes with
    ''' OK. String and number results go into the matching controls by field type. A field type with
    ''' no case here throws NotImplementedException, which stops the rest of the results from being
    ''' applied. Custom property results replace the row with the same name or are appended.
    ''' </summary>
    Private Sub ButtonModelToDraft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModelToDraft.Click
        Dim f As New ModelToDraftForm
        f.Document = Me.Document
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim res As ArrayList = f.Results

            ' Results is an untyped ArrayList, and the For Each casts each element to
            ' PropertySpec.
            For Each item As ModelToDraftForm.PropertySpec In res
                Select Case item.Kind
                    Case ModelToDraftForm.PropertySpec.SpecKind.String
                        Dim v As String = item.Value
                        Select Case item.StringType
                            'Documentation
                            Case FilterStringField.FieldType.DocumentBezeichnung
                                DokuBez.Text = v
                            Case FilterStringField.FieldType.MetOk_RevisionBeschreibung
                                RevBez.Text = v
                                'FFEdge
                            Case FilterStringField.FieldType.Titel
                                Titel.Text = v
                            Case FilterStringField.FieldType.Thema
                                Thema.Text = v
                            Case FilterStringField.FieldType.Verantwortlich
                                Manager.Text = v
                            Case FilterStringField.FieldType.Firma
                                Firma.Text = v
                            Case FilterStringField.FieldType.Kategorie
                                Kategorie.Text = v
                            Case FilterStringField.FieldType.Schlüsselwörter
                                Schlüsselwörter.Text = v
                            Case FilterStringField.FieldType.Anmerkungen
                                Anmerkungen.Text = v
                                ' GARRIVAN
                            Case FilterStringField.FieldType.Projekt
                                Projekt.Text = v
                            Case FilterStringField.FieldType.Benennung1
                                Benennung1.Text = v
                            Case FilterStringField.FieldType.Benennung2
                                Benennung2.Text = v
                            Case FilterStringField.FieldType.Benennung3
                                Benennung3.Text = v
                            Case FilterStringField.FieldType.ANr
                                ANr.Text = v
                            Case FilterStringField.FieldType.RevisionBeschreibung
                                RevText.Text = v
                            Case FilterStringField.FieldType.RevisionText
                                RevBez.Text = v
                            Case FilterStringField.FieldType.Alias_A
                                cbAliasA.Text = v
                            Case FilterStringField.FieldType.Alias_B
                                cbAliasB.Text = v
                            Case FilterStringField.FieldType.Alias_C
                                cbAliasC.Text = v
                            Case FilterStringField.FieldType.Alias_D
                                cbAliasD.Text = v
                            Case FilterStringField.FieldType.Alias_E
                                cbAliasE.Text = v
                            Case FilterStringField.FieldType.Alias_F
                                cbAliasF.Text = v
                            Case FilterStringField.FieldType.Alias_G
                                cbAliasG.Text = v
                            Case Else
                                Throw New NotImplementedException
                        End Select
                    ' Number results arrive as strings and are written into the text boxes
                    ' unchanged.
                    Case ModelToDraftForm.PropertySpec.SpecKind.Number
                        Dim v As String = item.Value
                        Select Case item.NumberType
                            Case FilterNumberField.FieldType.HW_A
                                tbHWA.Text = v
                            Case FilterNumberField.FieldType.HW_B
                                tbHWB.Text = v
                            Case FilterNumberField.FieldType.HW_C
                                tbHWC.Text = v
                            Case FilterNumberField.FieldType.HW_D
                                tbHWD.Text = v
                            Case FilterNumberField.FieldType.HW_E
                                tbHWE.Text = v
                            Case FilterNumberField.FieldType.HW_F
                                tbHWF.Text = v
                            Case FilterNumberField.FieldType.HW_G
                                tbHWG.Text = v
                            Case Else
                                Throw New NotImplementedException
                        End Select
                    Case ModelToDraftForm.PropertySpec.SpecKind.CustomProperty
                        Dim replaced As Boolean = False
                        ' Only the first row whose property name matches is updated. Its Tag then
                        ' points to the dialog's property object, and the row is rebuilt from that
                        ' object.
                        For Each lvi As ListViewItem In Me.LVBenDef.Items
                            If CType(lvi.Tag, FFDocument.CustomProperty).Name = item.Custom.Name Then
                                lvi.Tag = item.Custom
                                Me.UpdateBenDefItem(lvi)
                                replaced = True
                                Exit For
                            End If
                        Next

                        ' A property name that is not in the list yet becomes a new row.
                        If Not replaced Then
                            Me.AddBenDef(item.Custom)
                        End If

                        ' The flag is set for each custom property result, whether it was replaced
                        ' or added.
                        Me.BenDefChanged = True
                End Select

            Next
        End If
    End Sub

    ''' <summary>
    ''' Stamps the original-creator fields with the current Windows user name and the local time, in
    ''' the current culture's default date format.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ErstelltNameOriginal.Text = System.Environment.UserName
        ErstelltDatumOriginal.Text = Now.ToString
    End Sub

    ''' <summary>
    ''' Each selected file gets the smallest slot number from 0 to 99 that no row's Tag holds. The
    ''' search runs again for every file, so files chosen together fill the gaps in order. For
    ''' example, with tags 0, 1 and 3 the first file gets 2 and the next gets 4.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If OpenZusDoku.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each filename As String In OpenZusDoku.FileNames
                ' find the first free index
                Dim NewIndex As Integer = -1
                For i As Integer = 0 To 99
                    Dim used As Boolean = False
                    For Each item As ListViewItem In lvZusDoku.Items
                        ' Tag is an Object and is compared to the Integer by late binding.
                        If item.Tag = i Then
                            used = True
                            Exit For
                        End If
                    Next
                    If Not used Then
                        NewIndex = i
                        Exit For
                    End If
                Next
                ' When all 100 slots are taken, the message is shown and the remaining files are
                ' skipped; files added before stay in the list.
                If NewIndex = -1 Then
                    MsgBox("Die maximale Anzahl an zusätzlichen Dokumenten ist erreicht.", MsgBoxStyle.Exclamation)
                    Exit For
                End If

                AddZusDoku(filename, NewIndex)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The row shows only the file name, its second column holds the full path that
    ''' BtnOeffnen_Click opens, and the Tag holds the slot number.
    ''' </summary>
    Private Function AddZusDoku(ByVal Name As String, ByVal Number As Integer) As ListViewItem
        Dim LVI As ListViewItem = lvZusDoku.Items.Add(System.IO.Path.GetFileName(Name))
        With LVI
            .SubItems.Add(Name)
            .Tag = Number
        End With
        Return LVI
    End Function

    ''' <summary>
    ''' The property object itself is stored in the Tag, and UpdateBenDefItem builds the visible
    ''' columns from it.
    ''' </summary>
    Private Sub AddBenDef(ByVal Prop As FFDocument.CustomProperty)
        Dim LVI As ListViewItem = LVBenDef.Items.Add(Prop.Name)
        LVI.Tag = Prop
        Me.UpdateBenDefItem(LVI)
    End Sub

    ''' <summary>
    ''' Used both for new rows and after a property changes, so the row always shows the current
    ''' state of its Tag object.
    ''' </summary>
    Private Sub UpdateBenDefItem(ByVal LVI As ListViewItem)
        Dim cp As FFDocument.CustomProperty = LVI.Tag
        With LVI
            ' The row is rebuilt with the value in the second column and the type in the third.
            ' The name is written first as the item text.
            .SubItems.Clear()
            .Text = cp.Name
            .SubItems.Add(cp.ValueAsString)
            .SubItems.Add(cp.TypeAsString)
        End With
    End Sub

    Private Sub BtnEntfernen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEntfernen.Click
        ' No is the default button, and rows are removed only when the user answers Yes; the
        ' message shows how many rows are selected.
        If MsgBox(String.Format("Ausgewählte {0} Dokumente wirklich entfernen?", lvZusDoku.SelectedItems.Count), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "Wirklich entfernen?") = MsgBoxResult.Yes Then
            For Each item As ListViewItem In lvZusDoku.SelectedItems
                lvZusDoku.Items.Remove(item)
            Next
        End If
    End Sub

    Private Sub lvZusDoku_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvZusDoku.SelectedIndexChanged
        ' Removing and opening both need at least one selected row.
        BtnEntfernen.Enabled = (lvZusDoku.SelectedItems.Count > 0)
        BtnOeffnen.Enabled = BtnEntfernen.Enabled
    End Sub

    ''' <summary>
    ''' Each selected path is taken from the second column and opened through the shell with its
    ''' associated program, wrapped in quotes. A missing file or an error gives a message for that
    ''' file only, and the loop goes on with the next one.
    ''' </summary>
    Private Sub BtnOeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOeffnen.Click
        For Each Item As ListViewItem In lvZusDoku.SelectedItems
            Try
                If IO.File.Exists(Item.SubItems(1).Text) Then
                    Process.Start("""" & Item.SubItems(1).Text & """")
                Else
                    MsgBox(String.Format("Die Datei ""{0}"" existiert nicht mehr.", Item.SubItems(1).Text), MsgBoxStyle.Information, "Datei existiert nicht")
                End If
            Catch ex As Exception
                MsgBox(String.Format("Fehler beim Öffnen von ""{0}"" . " & ex.Message & ".", Item.SubItems(1).Text), MsgBoxStyle.Information, "Fehler beim Öffnen")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Looks up the categorization table row that matches the document's current categories and
    ''' fills the seven alias boxes from it. Without data, or for a document type that has no
    ''' categorization table, the handler returns silently.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If Not Data.IsDataAvailable(True) Then Exit Sub

        ' Dokumentkategorie feststellen
        Dim kDT As DataTable
        Select Case Data.GetKatTypeFromDocumentTypeConstants(Document.SEDocument.Type)
            Case FastFinderCommons.Configuration.KatType.Assembly
                kDT = Data.KatAssemb
            Case FastFinderCommons.Configuration.KatType.Part
                kDT = Data.KatPart
            Case FastFinderCommons.Configuration.KatType.Draft
                kDT = Data.KatDraft
            Case Else
                Exit Sub
        End Select

        ' momentane Kategorisierung ermitteln
        Dim katIndices(4) As Integer
        katIndices(0) = -1
        katIndices(1) = -1
        katIndices(2) = -1
        katIndices(3) = -1
        katIndices(4) = -1

        Dim katFields() As String = {"Kategorie_A", "Kategorie_B", "Kategorie_C", "Kategorie_D", "Kategorie_E"}
        Dim KatLevelVorSchritt As Integer = -1

        ' Level k is resolved by a row whose columns for levels 0 to k-1 equal the indices already
        ' found, whose next-level column is -1, and whose Bezeichnung equals the document's name
        ' at level k. For example, if KategorieA is "X", the row with Kategorie_B = -1 and
        ' Bezeichnung "X" might give Kategorie_A = 3. Then "Y" in KategorieB is looked up among
        ' rows with Kategorie_A = 3 and Kategorie_C = -1.
        For katFieldsIndex As Integer = 0 To katIndices.Length - 1
            Dim Bezeichnung As String = ""
            Dim Kat As String = katFields(katFieldsIndex)
            Dim KatValueNext As String
            ' The last level has no deeper column, so Nothing turns off the next-level check.
            If katFieldsIndex = 4 Then
                KatValueNext = Nothing
            Else
                KatValueNext = katFields(katFieldsIndex + 1)
            End If

            Select Case katFieldsIndex
                Case 0 : Bezeichnung = Document.KategorieA
                Case 1 : Bezeichnung = Document.KategorieB
                Case 2 : Bezeichnung = Document.KategorieC
                Case 3 : Bezeichnung = Document.KategorieD
                Case 4 : Bezeichnung = Document.KategorieE
            End Select

            ' An empty name ends the walk, and the deeper levels stay at -1.
            If Not Bezeichnung = "" Then
                katIndices(katFieldsIndex) = -1

                ' Die eingetragene Kategorisierung suchen ...
                For Each r As DataRow In kDT.Rows
                    Dim found As Boolean = True
                    ' die Kategoriespalten durchsuchen
                    For c As Integer = 0 To katFieldsIndex - 1
                        If Not r(katFields(c)) = katIndices(c) Then
                            found = False
                            Exit For
                        End If
                    Next

                    If Not (found AndAlso (KatValueNext Is Nothing OrElse r(KatValueNext) = -1) AndAlso r("Bezeichnung") = Bezeichnung) Then Continue For

                    ' Dieses Dokument ist kategorisiert !!!
                    katIndices(katFieldsIndex) = r(Kat)
                    Exit For
                Next
                ' A name with no matching row records its level for the message and stops the
                ' walk.
                If katIndices(katFieldsIndex) = -1 Then
                    KatLevelVorSchritt = katFieldsIndex
                    Exit For
                End If
            Else
                ' eine Kategorisierung kann nicht mehr fortschreiten.
                Exit For
            End If

        Next

        If Not KatLevelVorSchritt = -1 Then
            ' The level number 0 to 4 picks its letter A to E for the message.
            MsgBox(String.Format("Der in Kategorie {0} eingetragene Wert konnte in der Kategorisierungs-Tabelle nicht gefunden werden. Eine Übernahme der Bezeichnungen ist nicht möglich. Kategorisieren Sie dieses Dokument zuerst erneut.", New String() {"A", "B", "C", "D", "E"}(KatLevelVorSchritt)), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' ok, Kategorisierung gefunden
        Dim Aliase(System.Enum.GetValues(GetType(Hauptwert)).Length - 1) As String
        ' Takes the first row whose five category columns equal the resolved indices exactly. That
        ' is the row of the deepest resolved level. If no row matches, the slots keep their
        ' default Nothing.
        For Each r As DataRow In kDT.Rows
            Dim found As Boolean = True
            For c As Integer = 0 To katIndices.Length - 1
                If Not r(katFields(c)) = katIndices(c) Then
                    found = False
                    Exit For
                End If
            Next
            If found Then
                ' Aliase mitnehmen
                For ci As Integer = 0 To Aliase.Length - 1
                    Dim hwt As Hauptwert = System.Enum.GetValues(GetType(Hauptwert)).GetValue(ci)
                    ' A DBNull description becomes an empty string, so the alias box is cleared
                    ' rather than left unchanged.
                    If r(HauptwertDescrColumn(hwt)) Is DBNull.Value Then
                        Aliase(ci) = ""
                    Else
                        Aliase(ci) = r(HauptwertDescrColumn(hwt))
                    End If
                Next
                Exit For
            End If
        Next

        ' The alias boxes are overwritten only when the user confirms with OK.
        If MsgBox("Die ausgewählten Bezeichnungen werden mit den für die Dokument-Kategorisierung definierten Bezeichnungen überschrieben. Wollen Sie fortfahren?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

            ' Bezeichnungen mitnehmen
            cbAliasA.Text = Aliase(0)
            cbAliasB.Text = Aliase(1)
            cbAliasC.Text = Aliase(2)
            cbAliasD.Text = Aliase(3)
            cbAliasE.Text = Aliase(4)
            cbAliasF.Text = Aliase(5)
            cbAliasG.Text = Aliase(6)
        End If
    End Sub

    Private Sub LVBenDef_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVBenDef.SelectedIndexChanged
        ' Only the first selected item is loaded into the editor. With no selection, for example
        ' after deselecting, the editor switches to add mode with empty fields.
        For Each Item As ListViewItem In Me.LVBenDef.SelectedItems
            Dim cp As FFDocument.CustomProperty = Item.Tag
            ShowCustomProperty(cp)
            Exit Sub
        Next
        OfferNewCustomProperty()
    End Sub

    ''' <summary>
    ''' Loading a property puts the commit button into edit mode: its Tag holds the property object
    ''' and its caption becomes "Ändern".
    ''' </summary>
    Private Sub ShowCustomProperty(ByVal cp As FFDocument.CustomProperty)
        ShowBenDefType(cp.Type)
        tbBenDefName.Text = cp.Name
        Me.cbBenDefValue.Tag = cp.Name
        Me.cbBenDefValue.Text = cp.ValueAsString
        Me.bBenDefRemove.Enabled = True
        Me.bBenDefCommit.Text = "Ändern"
        Me.bBenDefCommit.Tag = cp
    End Sub

    Private Sub OfferNewCustomProperty()
        ' A new property starts with the string type VT_LPSTR preselected.
        ShowBenDefType(VarEnum.VT_LPSTR)
        tbBenDefName.Text = ""
        cbBenDefValue.Text = ""
        OfferAddCustomProperty()
    End Sub

    Private Sub OfferAddCustomProperty()
        Me.bBenDefRemove.Enabled = False
        Me.bBenDefCommit.Text = "Hinzufügen"
        ' A Nothing Tag tells bBenDefCommit_Click to create a new property instead of changing
        ' one.
        Me.bBenDefCommit.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the type list from KnownTypes, in the Hashtable's key order, and selects the entry
    ''' whose code equals t. If t is not a known type, an "Unbekannt" entry with that code is
    ''' appended and selected, so the property keeps its type when committed. For example, t = 999
    ''' gives "Unbekannt (999)".
    ''' </summary>
    Private Sub ShowBenDefType(ByVal t As Integer)
        Dim typ As System.Collections.Hashtable = FFDocument.CustomProperty.KnownTypes()
        Dim SelectedIndex As Integer = -1
        cbBenDefType.Items.Clear()

        For Each key As Integer In typ.Keys
            Dim i As Integer = cbBenDefType.Items.Add(New BenDefTypeItem(typ(key), key))

            If key = t Then
                SelectedIndex = i
            End If
        Next key

        If SelectedIndex = -1 Then
            SelectedIndex = cbBenDefType.Items.Add(New BenDefTypeItem(String.Format("Unbekannt ({0})", t), t))
        End If

        cbBenDefType.SelectedIndex = SelectedIndex
    End Sub

    Private Sub bBenDefRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bBenDefRemove.Click
        ' The selection is copied first because removing rows changes SelectedItems during the
        ' loop.
        Dim temp As New ArrayList(LVBenDef.SelectedItems)
        Dim index As Integer = -1
        Dim lvi As ListViewItem

        For Each lvi In temp
            index = lvi.Index
            lvi.Remove()
        Next

        ' Selects the row now at the last removed index, or the nearest row before it. For
        ' example, removing row 4 of 5 leaves 4 rows, so the index steps down to 3 and row 3 is
        ' selected. An empty list ends at -1 with nothing selected.
        Do Until index = -1
            If index < LVBenDef.Items.Count Then
                LVBenDef.Items(index).Selected = True
                Exit Do
            Else
                index -= 1
            End If
        Loop

        BenDefChanged = True
    End Sub

    ''' <summary>
    ''' In add mode, a name that is already used or empty is rejected, and a new property is built
    ''' with the chosen type. In edit mode, the existing object is changed in place. The value text
    ''' is then parsed for the chosen type. On failure, an error is shown and the previous type is
    ''' restored.
    ''' </summary>
    Private Sub bBenDefCommit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bBenDefCommit.Click
        Dim OriginalProp As FFDocument.CustomProperty = bBenDefCommit.Tag
        Dim neu As Boolean
        Dim nType As Integer = DirectCast(cbBenDefType.SelectedItem, BenDefTypeItem).Value
        Dim OriginalPropType As Integer

        If OriginalProp Is Nothing Then
            neu = True

            For Each lvi As ListViewItem In Me.LVBenDef.Items
                Dim cp As FFDocument.CustomProperty = lvi.Tag
                ' String.Equals is an ordinal, case-sensitive comparison, so names that differ
                ' only in case are both accepted.
                If cp.Name.Equals(tbBenDefName.Text) Then
                    System.Windows.Forms.MessageBox.Show("Eine Eigenschaft mit diesem Namen existiert bereits. Geben Sie einen anderen Namen ein.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    tbBenDefName.Focus()
                    Exit Sub
                End If
            Next

            If tbBenDefName.Text.Equals("") Then
                System.Windows.Forms.MessageBox.Show("Geben Sie einen Namen für die neue Eigenschaft ein.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                tbBenDefName.Focus()
                Exit Sub
            End If

            ' A new property is not in the list yet, so restoring VT_NULL on failure only affects
            ' the object that is thrown away.
            OriginalPropType = VarEnum.VT_NULL
            OriginalProp = New FFDocument.CustomProperty(tbBenDefName.Text, Nothing, nType)
        Else
            OriginalPropType = OriginalProp.Type
            neu = False

            ' The type is set before the value so that ValueAsString parses the text as the new
            ' type.
            OriginalProp.Type = nType
        End If

        Try
            OriginalProp.ValueAsString = cbBenDefValue.Text
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            OriginalProp.Type = OriginalPropType
            cbBenDefValue.Focus()
            Exit Sub
        End Try

        If neu Then
            AddBenDef(OriginalProp)
        Else
            ' The name is changed only after the value was accepted. The row is found by object
            ' identity and rebuilt.
            OriginalProp.Name = tbBenDefName.Text
            For Each lvi As ListViewItem In Me.LVBenDef.Items
                If lvi.Tag Is OriginalProp Then
                    UpdateBenDefItem(lvi)
                End If
            Next
        End If

        BenDefChanged = True
    End Sub

    Private Sub tbBenDefName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBenDefName.TextChanged

    End Sub

    Private Sub BtnKategorisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnKategorisieren.Click
        ' The dialog gets the categorization table for the document's type and the document
        ' itself, and it is shown modally. Other document types only get a message.
        Dim Form As New KategorisierungForm
        Select Case Data.GetKatTypeFromDocumentTypeConstants(Document.SEDocument.Type)
            Case FastFinderCommons.Configuration.KatType.Assembly
                Form.KatTable = Data.KatAssemb
            Case FastFinderCommons.Configuration.KatType.Part
                Form.KatTable = Data.KatPart
            Case FastFinderCommons.Configuration.KatType.Draft
                Form.KatTable = Data.KatDraft
            Case Else
                ' dieses Dokument ist nicht kategorisierbar
                MsgBox("Dokumente diesen Typs werden nicht kategorisiert.", MsgBoxStyle.Information)
                Exit Sub
        End Select
        Form.Document = Me.Document
        Form.ShowDialog()
    End Sub

    ''' <summary>
    ''' A type list entry pairs the display text, which the ComboBox shows through ToString, with
    ''' the numeric type code that bBenDefCommit_Click reads through Value.
    ''' </summary>
    Private Class BenDefTypeItem

        Private _name As String
        Private _value As Integer

        Public Sub New(ByVal name As String, ByVal v As Integer)
            Me._name = name
            Me._value = v
        End Sub

        Public Overrides Function ToString() As String
            Return _name
        End Function

        Public ReadOnly Property Value() As Integer
            Get
                Return _value
            End Get
        End Property

    End Class

End Class
