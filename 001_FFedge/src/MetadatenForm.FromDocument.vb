' Builds the metadata form for a Solid Edge document and fills it from that document, then sets
' which actions the current user may take. The constructor wraps the document in an FFDocument and
' assigns it to the Document property. That setter copies each field into the controls, so it has
' to run after InitializeComponent. Several comboboxes are tagged with a database column or
' property name. On their first Enter event, DBCompleteEnter loads the distinct values from the
' SQL connection once. After a successful load it clears the tag, so later Enter events do
' nothing.
Imports SolidEdgeFileProperties
Imports SolidEdgePart
Imports SolidEdgeAssembly
Imports SolidEdgeFramework
Imports SolidEdgeDraft
Imports FastFinderCommons

Partial Friend Class MetadatenForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the form around the given document. The steps run in a fixed order: the controls are
    ''' created, then the fields are filled, then the lookup lists and the preview are set up, and
    ''' finally the categorize permission is worked out.
    ''' </summary>
    Public Sub New(ByVal theDocument As SolidEdgeFramework.SolidEdgeDocument)

        '  This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Assigning here runs the Document setter, which writes to the controls. This is why it
        ' must come after InitializeComponent.
        Me.Document = New FFDocument(theDocument)
        connection = Data.Connection

        ' This only stores the column name in the Tag and hooks the Enter handler. No database
        ' query runs until the user enters the combobox.
        AssignDBComplete(Projekt, "Projekt")

        AssignDBComplete(Benennung1, "Benennung1")
        AssignDBComplete(Benennung2, "Benennung2")
        AssignDBComplete(Benennung3, "Benennung3")

        AssignDBComplete(Titel, "Titel")
        AssignDBComplete(Thema, "Thema")
        AssignDBComplete(Autor, "Autor")
        AssignDBComplete(Manager, "Manager")
        AssignDBComplete(Firma, "Firma")

        AssignDBComplete(Kategorie, "Kategorie")

        Try
            ' Keywords come from the configuration as any enumerable of strings. If this fails,
            ' the error is only logged, and the list keeps whatever was added before the failure.
            For Each resultCompountName As String In CType(Data.Config.AsObject(Configuration.ConfigItem.Schlüsselwortliste), System.Collections.IEnumerable)
                Me.Schlüsselwörter.Items.Add(resultCompountName)
            Next
        Catch ex2 As Exception
            Debug.WriteLine("Schlüsselwortliste: " & ex2.Message)
        End Try

        Try

            For Each value As String In CType(Data.Config.AsObject(Configuration.ConfigItem.Materialwortliste), System.Collections.IEnumerable)
                Me.Material.Items.Add(value)
            Next

            Dim theValues As Object = Nothing
            Dim count As Integer

            ' GetMaterialList returns the count and an array through its arguments. These entries
            ' are added after the configured material words, and duplicates are not removed.
            ' Because both sources share one Try, a failure while reading the configured words
            ' also skips the material table.
            Data.seApp.GetMaterialTable.GetMaterialList(count, theValues)
            For index As Integer = 0 To count - 1
                Me.Material.Items.Add(theValues(index))
            Next

        Catch ex2 As Exception
            Debug.WriteLine("Materialwortliste: " & ex2.Message)
        End Try

        ' The tag holds the description column that DLM.HauptwertDescrColumn gives for each main
        ' value A to G. DBCompleteEnter later concatenates this tag directly into its SELECT.
        AssignDBComplete(Me.cbAliasA, DLM.HauptwertDescrColumn(DLM.Hauptwert.A))
        AssignDBComplete(Me.cbAliasB, DLM.HauptwertDescrColumn(DLM.Hauptwert.B))
        AssignDBComplete(Me.cbAliasC, DLM.HauptwertDescrColumn(DLM.Hauptwert.C))
        AssignDBComplete(Me.cbAliasD, DLM.HauptwertDescrColumn(DLM.Hauptwert.D))
        AssignDBComplete(Me.cbAliasE, DLM.HauptwertDescrColumn(DLM.Hauptwert.E))
        AssignDBComplete(Me.cbAliasF, DLM.HauptwertDescrColumn(DLM.Hauptwert.F))
        AssignDBComplete(Me.cbAliasG, DLM.HauptwertDescrColumn(DLM.Hauptwert.G))

        ' The tag starts as Nothing, so DBCompleteEnter returns at once for this box until a
        ' property name is put into its Tag.
        AssignDBComplete(Me.cbBenDefValue, Nothing, BenutzDef:=True)
        Me.OfferNewCustomProperty()

        ' A preview is only attempted when FullName holds more than the bare Name.
        If theDocument.FullName <> theDocument.Name Then
            ' The full name is passed through FFDocument.DeleteMaster before the FileInfo for the
            ' thumbnail is built.
            Dim fi As System.IO.FileInfo = New System.IO.FileInfo(FFDocument.DeleteMaster(theDocument.FullName))

            Try
                Me.picPreview.Width = Me.Panel2.Width
                Me.picPreview.Height = Me.Panel2.Height
                Dim theImage As System.Drawing.Bitmap
                ' The thumbnail is requested at the panel's size. If extraction throws for any
                ' reason, the picture box is simply left empty.
                theImage = System.Drawing.FileThumbnail.ExtractThumbNail(fi, New System.Drawing.Size(Me.Panel2.Width, Me.Panel2.Height))
                Me.picPreview.Image = theImage
                Me.picPreview.Dock = DockStyle.Fill
            Catch ex As Exception
                Me.picPreview.Image = Nothing
            End Try
        End If

        ' Decides MayKat from the configured user group. A Konstrukteur always may. A Pruefer
        ' takes MayKat from the reviewer options. An Anwender may only if MayKat is set and either
        ' MayKatAll is set or the document's Autor equals Environment.UserName. Example: an
        ' Anwender with MayKat=True and MayKatAll=False gets True only on documents they authored.
        ' Any other group keeps FFDocument's own MayKat value.
        Select Case CType(Data.Config.AsInteger(Configuration.ConfigItem.UserGroup), Configuration.UserGroup)
            Case FastFinderCommons.Configuration.UserGroup.Konstrukteur
                Me.Document.MayKat = True
            Case FastFinderCommons.Configuration.UserGroup.Pruefer
                Me.Document.MayKat = CType(Data.Config.AsObject(Configuration.ConfigItem.PrueferOptions), Configuration.PrueferPermissions).MayKat
            Case FastFinderCommons.Configuration.UserGroup.Anwender
                Dim theUserInfo As Configuration.AnwenderPermissions = CType(Data.Config.AsObject(Configuration.ConfigItem.AnwenderOptions), Configuration.AnwenderPermissions)

                If theUserInfo.MayKat Then
                    If theUserInfo.MayKatAll Then
                        Me.Document.MayKat = True
                    Else
                        If theUserInfo.MayKat Then
                            If Me.Document.Autor = Environment.UserName Then
                                Me.Document.MayKat = True
                            End If
                        End If
                    End If
                End If
            Case Else
        End Select

        Try
            Dim docType As SolidEdgeFramework.DocumentTypeConstants = theDocument.Type
            ' Weldment documents are always excluded from categorizing. If reading Type throws,
            ' the value from the user-group check stands.
            Me.Document.MayKat = Me.Document.MayKat AndAlso docType <> SolidEdgeFramework.DocumentTypeConstants.igWeldmentDocument
        Catch ex As Exception
        End Try
        Me.BtnKategorisieren.Enabled = Me.Document.MayKat

        If Me.Document.NichtSchneiden = True Then
            Return
        End If

    End Sub


#Region "DB auto complete combobox"
    ''' <summary>
    ''' Shared, so any form can use it. The Tag does two jobs: it names the column or property to
    ''' query, and a non-Nothing value means "not loaded yet". BenutzDef picks the handler that
    ''' queries the user-defined property table instead of the document table.
    ''' </summary>
    Public Shared Sub AssignDBComplete(ByVal CB As FastFinderCommons.AutoCompleteCombobox, ByVal ColumnName As String, Optional ByVal BenutzDef As Boolean = False)
        CB.Tag = ColumnName

        If BenutzDef Then
            AddHandler CB.Enter, AddressOf DBCompleteEnterBenutzDef
        Else
            AddHandler CB.Enter, AddressOf DBCompleteEnterNormal
        End If
    End Sub

    Private Shared Sub DBCompleteEnterNormal(ByVal sender As Object, ByVal e As EventArgs)
        DBCompleteEnter(sender, e, False)
    End Sub

    Private Shared Sub DBCompleteEnterBenutzDef(ByVal sender As Object, ByVal e As EventArgs)
        DBCompleteEnter(sender, e, True)
    End Sub


    ''' <summary>
    ''' Lazily fills the combobox from the database on Enter. It runs only while Tag is set and a
    ''' connection exists. After a complete read, Tag is cleared so the query runs at most once per
    ''' box. If a SqlException occurs, Tag stays set, so the next Enter tries again.
    ''' </summary>
    Private Shared Sub DBCompleteEnter(ByVal sender As Object, ByVal e As EventArgs, ByVal BenutzDef As Boolean)
        Dim CB As FastFinderCommons.AutoCompleteCombobox = CType(sender, FastFinderCommons.AutoCompleteCombobox)

        If CB.Tag Is Nothing Then
            Return
        End If

        If Not Data.Connection Is Nothing Then
            Dim OldCursor As Cursor = Nothing
            ' Shows a wait cursor on whichever form is active. The Finally block restores it even
            ' if loading fails.
            If Not Form.ActiveForm Is Nothing Then
                OldCursor = Form.ActiveForm.Cursor
                Form.ActiveForm.Cursor = Cursors.WaitCursor
            End If

            CB.BeginUpdate()
            Try
                ' Die Daten aus der DB laden und in die Combobox füllen
                If Data.Connection.State = ConnectionState.Closed Then
                    Data.Connection.Open()
                End If

                CB.Items.Clear()
                Dim ColumnName As String = CType(CB.Tag, String)

                Dim ProductCond As String = ""
                Dim theLikeCommand As String

                ' Liste initial mal mit Benutzdefinierten Werten füllen.
                If BenutzDef Then
                    ' ProductCond is empty here, so both queries add no further condition.
                    theLikeCommand = "SELECT DISTINCT Wert FROM DLM_SldEdgeDoksBenutzDef WHERE Name = @Name AND NOT (Wert = '')" & ProductCond
                Else
                    ' The column name is inserted into the statement text, while @ColName only
                    ' carries the name as a value. Empty and blank entries are actually dropped by
                    ' the Trim check in the read loop.
                    theLikeCommand = "SELECT DISTINCT " & ColumnName & "" & ProductCond & " FROM DLM_SldEdgeDoks WHERE NOT (@ColName = '')"
                End If

                Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(theLikeCommand, Data.Connection)
                If BenutzDef Then
                    cmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = ColumnName
                Else
                    cmd.Parameters.Add("@ColName", ColumnName)
                End If

                Dim reader As System.Data.SqlClient.SqlDataReader = cmd.ExecuteReader
                Try
                    ' The configured timeout is multiplied by 10,000,000 ticks of 100 ns, so it is
                    ' in seconds. For example, 5 gives 50,000,000 ticks, which is 5 s.
                    Dim maxTime As TimeSpan = New TimeSpan(Data.Config.AsInteger(Configuration.ConfigItem.AutoCompleteTimeOut) * 10000000)
                    Dim startzeit As DateTime = DateTime.Now
                    Do While (reader.Read())

                        Try
                            Dim tt As TimeSpan = DateTime.Now.Subtract(startzeit)
                            ' Once the time budget is spent, a marker entry is added and reading
                            ' stops. Tag is still cleared afterwards, so the truncated list is
                            ' kept and not reloaded.
                            If tt.CompareTo(maxTime) > 0 Then
                                CB.Items.Add(".diese Liste ist unvollständig.")
                                Exit Do
                            End If

                            ' CStr throws on a DBNull value. The empty Catch then skips that row,
                            ' as it does for any other per-row error. Whitespace-only values are
                            ' skipped as well.
                            Dim Value As String = CStr(reader.Item(0))
                            If Trim(Value) <> "" Then
                                CB.Items.Add(reader.Item(0))
                            End If
                        Catch
                        End Try
                    Loop
                Finally
                    ' Closing the reader in Finally frees the shared connection even when a row or
                    ' the timeout check throws.
                    reader.Close()
                End Try

                CB.Tag = Nothing

            Catch ex2 As SqlClient.SqlException
                Debug.WriteLine("DBCompleteEnter: " & ex2.Message)
            Catch ex As Exception
                FastFinderCommons.Utils.ExceptionBox("", ex)
            Finally
                If Not Form.ActiveForm Is Nothing Then
                    Form.ActiveForm.Cursor = OldCursor
                End If

                ' Pairs with BeginUpdate above, so the combobox redraws once after all items are
                ' added.
                CB.EndUpdate()
            End Try
        End If
    End Sub

#End Region


#Region "Was im Dokument drin steckt kommt in die Form rein"
    ''' <summary>
    ''' The setter copies every field of the new FFDocument into the controls and only stores it in
    ''' sDocument at the end. While it runs, the getter still returns the previous document.
    ''' </summary>
    Private Property Document() As FFDocument
        Get
            Return Me.sDocument
        End Get
        Set(ByVal theDocument As FFDocument)
            With theDocument
                Me.DokuBez.Text = .DokuBez
                Me.ANr.Text = .ArtikelNr

                Me.RevBez.Text = .RevBez
                Me.RevText.Text = .RevText
                If .RevText = "" Then
                    Me.LabelRevInfo.Text = ""
                Else
                    ' Placeholder {1} is RevisionVon and {0} is RevisionAm, so the author appears
                    ' before the date in the text.
                    Me.LabelRevInfo.Text = String.Format("(Eingetragen von {1} am {0})", .RevisionAm, .RevisionVon)
                End If
                Me.Projekt.Text = .Projekt
                Me.Material.Text = .Material
                ' A weight that was never set shows as an empty box instead of a number.
                If .GewichtIsSet Then
                    Me.Gewicht.Text = CType(.Gewicht, String)
                Else
                    Me.Gewicht.Text = ""
                End If
                Me.Benennung1.Text = .Benennung1
                Me.Benennung2.Text = .Benennung2
                Me.Benennung3.Text = .Benennung3
                Me.Titel.Text = .Titel
                Me.Thema.Text = .Thema
                Me.Autor.Text = .Autor
                Me.Manager.Text = .Manager
                Me.Firma.Text = .Firma

                Me.Kategorie.Text = .Kategorie

                Me.Schlüsselwörter.Text = .Stichwörter
                Me.Anmerkungen.Text = .Kommentar

                Me.ErstelltNameOriginal.Text = .ErstelltNameOriginal
                Me.ErstelltDatumOriginal.Text = .ErstelltDatumOriginal

                Me.cbAliasA.Text = .GetHauptwertAlias(DLM.Hauptwert.A)
                Me.cbAliasB.Text = .GetHauptwertAlias(DLM.Hauptwert.B)
                Me.cbAliasC.Text = .GetHauptwertAlias(DLM.Hauptwert.C)
                Me.cbAliasD.Text = .GetHauptwertAlias(DLM.Hauptwert.D)
                Me.cbAliasE.Text = .GetHauptwertAlias(DLM.Hauptwert.E)
                Me.cbAliasF.Text = .GetHauptwertAlias(DLM.Hauptwert.F)
                Me.cbAliasG.Text = .GetHauptwertAlias(DLM.Hauptwert.G)

                Dim mustedit As Boolean = False
                ' mustedit, as left by GetHauptwert, decides the box state. When True, the box is
                ' disabled and shown beige on black. Otherwise it gets normal window colors. Each
                ' of the seven values A to G repeats this and overwrites the same mustedit
                ' variable.
                Me.tbHWA.Text = .GetHauptwert(DLM.Hauptwert.A, mustedit)
                If mustedit Then
                    Me.tbHWA.Enabled = False
                    Me.tbHWA.BackColor = Color.Beige
                    Me.tbHWA.ForeColor = Color.Black
                Else
                    Me.tbHWA.Enabled = True
                    Me.tbHWA.BackColor = SystemColors.Window
                    Me.tbHWA.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWB.Text = .GetHauptwert(DLM.Hauptwert.B, mustedit)
                If mustedit Then
                    Me.tbHWB.Enabled = False
                    Me.tbHWB.BackColor = Color.Beige
                    Me.tbHWB.ForeColor = Color.Black
                Else
                    Me.tbHWB.Enabled = True
                    Me.tbHWB.BackColor = SystemColors.Window
                    Me.tbHWB.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWC.Text = .GetHauptwert(DLM.Hauptwert.C, mustedit)
                If mustedit Then
                    Me.tbHWC.Enabled = False
                    Me.tbHWC.BackColor = Color.Beige
                    Me.tbHWC.ForeColor = Color.Black
                Else
                    Me.tbHWC.Enabled = True
                    Me.tbHWC.BackColor = SystemColors.Window
                    Me.tbHWC.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWD.Text = .GetHauptwert(DLM.Hauptwert.D, mustedit)
                If mustedit Then
                    Me.tbHWD.Enabled = False
                    Me.tbHWD.BackColor = Color.Beige
                    Me.tbHWD.ForeColor = Color.Black
                Else
                    Me.tbHWD.Enabled = True
                    Me.tbHWD.BackColor = SystemColors.Window
                    Me.tbHWD.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWE.Text = .GetHauptwert(DLM.Hauptwert.E, mustedit)
                If mustedit Then
                    Me.tbHWE.Enabled = False
                    Me.tbHWE.BackColor = Color.Beige
                    Me.tbHWE.ForeColor = Color.Black
                Else
                    Me.tbHWE.Enabled = True
                    Me.tbHWE.BackColor = SystemColors.Window
                    Me.tbHWE.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWF.Text = .GetHauptwert(DLM.Hauptwert.F, mustedit)
                If mustedit Then
                    Me.tbHWF.Enabled = False
                    Me.tbHWF.BackColor = Color.Beige
                    Me.tbHWF.ForeColor = Color.Black
                Else
                    Me.tbHWF.Enabled = True
                    Me.tbHWF.BackColor = SystemColors.Window
                    Me.tbHWF.ForeColor = SystemColors.WindowText
                End If

                Me.tbHWG.Text = .GetHauptwert(DLM.Hauptwert.G, mustedit)
                If mustedit Then
                    Me.tbHWG.Enabled = False
                    Me.tbHWG.BackColor = Color.Beige
                    Me.tbHWG.ForeColor = Color.Black
                Else
                    Me.tbHWG.Enabled = True
                    Me.tbHWG.BackColor = SystemColors.Window
                    Me.tbHWG.ForeColor = SystemColors.WindowText
                End If

                Try
                    ' The model-to-draft button shows only for draft documents. If Type cannot be
                    ' read, the button is hidden.
                    Me.ButtonModelToDraft.Visible = (.SEDocument.Type = SolidEdgeFramework.DocumentTypeConstants.igDraftDocument)
                Catch ex As Exception
                    Me.ButtonModelToDraft.Visible = False
                End Try

                Dim zusDokus As String() = .ZusDoku
                Me.lvZusDoku.Items.Clear()

                ' Null slots are skipped, but the original array index is still passed to
                ' AddZusDoku. This keeps each entry tied to its slot position.
                For Counter As Integer = 0 To zusDokus.Length - 1
                    If Not zusDokus(Counter) Is Nothing Then
                        Me.AddZusDoku(zusDokus(Counter), Counter)
                    End If
                Next

                If Me.lvZusDoku.Items.Count > 0 Then
                    ' In a WinForms ListView, a width of -1 sizes a column to its longest item and
                    ' -2 sizes it to its header. The header sizing is used when the list is empty.
                    Me.lvZusDoku.Columns(0).Width = -1
                    Me.lvZusDoku.Columns(1).Width = -1
                Else
                    Me.lvZusDoku.Columns(0).Width = -2
                    Me.lvZusDoku.Columns(1).Width = -2
                End If

                With Me.LVBenDef
                    .BeginUpdate()
                    Try
                        .Items.Clear()
                        ' Each user-defined property is added through AddBenDef. The middle column
                        ' takes the list width minus 150, which leaves room for the 80 and 60
                        ' pixel columns plus a margin.
                        Dim bds = theDocument.BenDef
                        For counter = 0 To bds.Length - 1
                            Dim item = bds(counter)
                            AddBenDef(item)
                        Next
                        .Columns(0).Width = 80
                        .Columns(1).Width = .Width - 150
                        .Columns(2).Width = 60
                    Finally
                        .EndUpdate()
                    End Try
                End With
                ' Reset after loading, so filling the list is not counted as a user change.
                BenDefChanged = False
            End With


            Me.sDocument = theDocument
        End Set
    End Property

#End Region
End Class
