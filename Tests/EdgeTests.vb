' Drives the add-in through the CAD host's object model. Each test writes a document as
' tab-separated lines into the shared Folder. Run then connects the add-in, opens the document,
' fires a command or an event, and finally saves and closes everything. Steps answer the windows
' that open on the way, each recognised by its type name. Afterwards the test reads the document
' file back, or reads DLM_SldEdgeDoks through Query. Folder comes from Prepare on first use, so
' the settings for Login and the seeded category and import list exist before any test runs.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports SolidEdgeHost

''' <summary>
''' The add-in's jobs as Solid Edge runs them: the host stand-in loads FFedge, opens a document and
''' fires a command or an event; each step plays the user's part on the window on top (found by its
''' type name, as the add-in's forms are its own). Documents lie in a folder that is the login's
''' watch folder, against the server stand-in.
''' </summary>
Public Class EdgeTests

    ''' <summary>Prepared once: the add-in reads its settings and categories only at its first connection.</summary>
    Private Shared ReadOnly Folder As String = Prepare()

    ''' <summary>
    ''' Every setting is saved for Login, the user the add-in runs as, so its first connection picks
    ''' them up.
    ''' </summary>
    Private Shared Function Prepare() As String
        Dim dlm As DLM = OpenDLM()
        Dim dir As String = NewFolder("ffedge-")
        ' The template must be a real file: the in-place test copies it to make the new part.
        File.WriteAllText(Path.Combine(dir, "Vorlage.par"), "")
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, Login)
        config.AsString(ConfigItem.WatchFolder, Login) = dir
        config.AsString(ConfigItem.Data_DefaultTemplate_InPlace, Login) = Path.Combine(dir, "Vorlage.par")
        config.AsBoolean(ConfigItem.Data_IsShowReviewLayer_Drawing_ON_OFF, Login) = True
        config.AsBoolean(ConfigItem.UsePreview, Login) = True
        config.AsString(ConfigItem.EMail, Split(Login, "\")(0) & "\pruefer") = "pruefer@example.com"
        ' localhost matches the listener the review test opens on the loopback port 25.
        config.AsString(ConfigItem.SMTPHost_118, Login) = "localhost"
        config.AsString(ConfigItem.DefaultSenderEMail_117, Login) = "konstrukteur@example.com"
        config.Save(dlm)
        ' Rows are only inserted when absent, so repeated runs against the same database add no
        ' duplicates. "Wellen" is the node the categorising test selects.
        If Query("SELECT Bezeichnung FROM DLM_Kategorien_Bauteile WHERE Kategorie_A = 901").Count = 0 Then
            Query("INSERT INTO DLM_Kategorien_Bauteile (Kategorie_A, Kategorie_B, Kategorie_C, Kategorie_D, Kategorie_E, Bezeichnung) VALUES (901, -1, -1, -1, -1, 'Wellen')")
        End If
        ' An import list with the single entry Titel, which the import test expects to land in the
        ' Title property.
        If Query("SELECT Name FROM DLM_Schriftkopf WHERE Name = 'Import'").Count = 0 Then
            Query("INSERT INTO DLM_Schriftkopf (Name, Bezeichnung, Ja_Nein) VALUES ('Import', 'Titel', 1)")
        End If
        Return dir
    End Function

    ''' <summary>
    ''' Single throws unless exactly one row has this filename. The asserts compare the result with
    ''' the column values joined by "|", e.g. "|0" for an empty DokuBez and RevBez 0.
    ''' </summary>
    Private Shared Function Row(ByVal Columns As String, ByVal Filename As String) As String
        Return Query("SELECT " & Columns & " FROM DLM_SldEdgeDoks WHERE filename = @p0", Filename).Single()
    End Function

    ''' <summary>A document file in the folder; each line's fields are given separated by "|".</summary>
    Private Shared Function NewDocument(ByVal Name As String, ByVal ParamArray Lines() As String) As String
        ' "Property|2|30|Document Number|M-1" becomes one tab-separated line. Lines end with a
        ' line feed, so a document without lines is a single line feed.
        Dim file As String = Path.Combine(Folder, Name)
        IO.File.WriteAllText(file, String.Join(vbLf, Lines.Select(Function(l) l.Replace("|", vbTab))) & vbLf)
        Return file
    End Function

    Private Shared Function Id() As String
        ' Six hex digits keep file names and database keys apart across runs in the shared folder
        ' and database.
        Return Guid.NewGuid().ToString("N").Substring(0, 6)
    End Function

    Private Shared Function Line(ByVal ParamArray Fields() As String) As String
        ' Fields in the document file are tab-separated, so Contains with this string checks a
        ' whole name and value pair.
        Return String.Join(vbTab, Fields)
    End Function

    ''' <summary>Connects the add-in, opens Document and runs Work, then saves and closes every document; Steps as in Drive.</summary>
    Private Shared Sub Run(ByVal Document As String, ByVal Work As Action(Of Host), ByVal ParamArray Steps() As Func(Of Form, Boolean))
        ' Work runs between opening and SaveAndCloseAll, so the file read after Run holds what the
        ' add-in wrote when saving.
        Drive(Sub()
                  Dim h As New Host
                  h.Connect()
                  h.OpenDocument(Document)
                  Work(h)
                  h.SaveAndCloseAll()
              End Sub, Steps)
    End Sub

    Private Shared Function Command(ByVal Id As Integer) As Action(Of Host)
        ' The test fails on any result of the command other than 0.
        Return Sub(h) Assert.Equal(0, h.FireCommand(Id))
    End Function

    ''' <summary>A step on the window whose type is named TypeName.</summary>
    Private Shared Function [On](ByVal TypeName As String, ByVal Action As Func(Of Form, Boolean)) As Func(Of Form, Boolean)
        ' For a window of another type the step gives False without running Action.
        Return Function(top) top.GetType().Name = TypeName AndAlso Action(top)
    End Function

    ''' <summary>Fills text fields ("Name=Value") of the window TypeName and clicks Button.</summary>
    Private Shared Function Fill(ByVal TypeName As String, ByVal Button As String, ByVal ParamArray Fields() As String) As Func(Of Form, Boolean)
        Return [On](TypeName, Function(f)
                                  For Each field As String In Fields
                                      ' The name ends at the first "=", and the value is
                                      ' everything after it, so a value may itself contain "=".
                                      Find(Of Control)(f, field.Split("="c)(0)).Text = field.Substring(field.IndexOf("="c) + 1)
                                  Next
                                  Return Click(f, Button)
                              End Function)
    End Function

    ''' <summary>The message box with Caption; Check sees its text.</summary>
    Private Shared Function Message(ByVal Caption As String, Optional ByVal Check As Action(Of String) = Nothing) As Func(Of Form, Boolean)
        Return Function(box)
                   If box.Text <> Caption Then Return False
                   ' The text is read from the box's private field msgbox_text; the box is then
                   ' answered with OK.
                   If Check IsNot Nothing Then Check(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                   Return Answer(box, "OK")
               End Function
    End Function

    <Fact>
    Public Sub Command0_Metadaten_WritesTheFieldsIntoTheDocument()
        Dim part As String = NewDocument("m" & Id() & ".par")
        ' The form's fields DokuBez, Titel and Schlüsselwörter are expected back under Document
        ' Number, Title and Keywords.
        Run(part, Command(0), Fill("MetadatenForm", "ButtonOK", "DokuBez=M-1", "Titel=Welle", "Schlüsselwörter=Stahl; Guss"))
        Dim text As String = File.ReadAllText(part)
        Assert.Contains(Line("Document Number", "M-1"), text)
        Assert.Contains(Line("Title", "Welle"), text)
        Assert.Contains(Line("Keywords", "Stahl; Guss"), text)
    End Sub

    <Fact>
    Public Sub Command1_ImportExport_SetsTheValuesOfTheImportList()
        Dim part As String = NewDocument("i" & Id() & ".par")
        Run(part, Command(1),
            [On]("ImportExportForm", Function(f)
                                         ' The rows as the sheet would give them: every column of the import list.
                                         Dim doc As Object = f.GetType().GetField("doc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                         ' The step reads the Import list seeded by Prepare
                                         ' through its own DLM on the same server. It then calls
                                         ' the form's private GetFields and SetFields to write
                                         ' "Importiert" into every listed column. Abbruch is
                                         ' clicked afterwards, yet the assert expects the value in
                                         ' the saved file.
                                         Dim dlm As New DLM With {.ServerName = TestEnvironment.ServerName}
                                         Dim list As DataTable = dlm.EigenschaftsTabelleFuellen("Import", dlm.sqlConnection)
                                         Dim names As New Dictionary(Of String, String)
                                         Dim values = CType(CallPrivate(f, "GetFields", doc, list, New Dictionary(Of String, String), names), Dictionary(Of String, String))
                                         ' The keys are copied first, so the loop does not
                                         ' enumerate the dictionary it writes to.
                                         For Each column As String In values.Keys.ToList()
                                             values(column) = "Importiert"
                                         Next
                                         CallPrivate(f, "SetFields", doc, values, names)
                                         Return Click(f, "Abbruch")
                                     End Function))
        Assert.Contains(Line("Title", "Importiert"), File.ReadAllText(part))
    End Sub

    <Fact>
    Public Sub Command2_Kategorisierung_StoresTheChosenCategory()
        Dim part As String = NewDocument("k" & Id() & ".par")
        Run(part, Command(2),
            [On]("KategorisierungForm", Function(f)
                                            ' Only the top-level nodes are searched; "Wellen" is
                                            ' the category seeded by Prepare.
                                            Dim tree As TreeView = Find(Of TreeView)(f, "trvKat")
                                            tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Wellen")
                                            Return Click(f, "ButtonOK")
                                        End Function))
        Dim text As String = File.ReadAllText(part)
        Assert.Contains(Line("Hauptmerkmal C", "Wellen"), text)
        Assert.Contains(Line("DLM_Kategorisiert_von", Environment.UserName), text)
    End Sub

    <Fact>
    Public Sub Command3_Schriftkopf_PutsTheTitleBlockOnTheSheet()
        Dim n As String = Id()
        ' The draft's Template property links it through DLM_Blattformat to the title block table
        ' SK<n>. That table has one field, DokuBez, whose value S-<n> the assert expects on the
        ' sheet next to its font Arial.
        Dim draft As String = NewDocument("s" & n & ".dft", "Set|SummaryInformation", "Property|7|30|Template|V" & n & ".dft",
                                          "Set|ProjectInformation", "Property|2|30|Document Number|S-" & n)
        Query("INSERT INTO DLM_Blattformat (Template, Blattformat, VersatzX, VersatzY, Schriftkopftabelle) VALUES (@p0, 'A4-Sheet', 10, 0, @p1)", "V" & n & ".dft", "SK" & n)
        Query("INSERT INTO DLM_Schriftkopf (Name, ID_Nr, Bezeichnung, Ja_Nein, UrsprungX, UrsprungY, Breite, Hoehe, MaxZeichen, L_Z_R, Schriftart, Schriftgrad, Fett, Kursiv, Unterstrichen, Farbe) " &
              "VALUES (@p0, '', 'DokuBez', 1, 20, 30, 50, 5, 30, 'L', 'Arial', 3.5, 0, 0, 0, 0)", "SK" & n)
        Run(draft, Command(3), Fill("SchriftkopfForm", "ButtonOK"))
        Assert.Contains(vbTab & "S-" & n & vbTab & "Arial", File.ReadAllText(draft))
    End Sub

    <Fact>
    Public Sub Command4_Massstab_StoresTheScalesOfTheViews()
        ' The scales are 0.5, 2 and 0.5 again. The stored list names each scale once: 0.5 gives
        ' 1:2 and 2 gives 2:1, and the second 0.5 adds nothing.
        Dim draft As String = NewDocument("z" & Id() & ".dft", "Sheet|Blatt1|0|A4-Sheet", "View|0.5|True", "View|2|True", "View|0.5|True")
        Run(draft, Command(4))
        Assert.Contains(Line("DLM_Massstab", "1:2; 2:1"), File.ReadAllText(draft))
    End Sub

    <Fact>
    Public Sub Command5_Kopie_SavesACopyWithoutNumberAndRevision()
        Dim n As String = Id()
        Dim part As String = NewDocument("c" & n & ".par", "Set|ProjectInformation", "Property|2|30|Document Number|C-1", "Property|3|30|Revision|3")
        Run(part, Command(5), Fill("CopyFilenameForm", "ButtonOK", "TextBoxFilename=copy" & n & ".par"))
        Dim copy As String = Path.Combine(Folder, "copy" & n & ".par")
        Assert.Contains(Line("Revision", "0"), File.ReadAllText(copy))
        ' The copy is expected with revision 0 and no document number, both in the file and in its
        ' row.
        Assert.Equal("|0", Row("DokuBez, RevBez", copy))
    End Sub

    <Fact>
    Public Sub Command6_Revision_SavesTheNewRevision()
        Dim n As String = Id()
        Dim part As String = NewDocument("r" & n & ".par", "Set|ProjectInformation", "Property|2|30|Document Number|R-" & n, "Property|3|30|Revision|1")
        ' The new revision goes to a new file r<n>-2.par. Its row must carry the old number,
        ' revision 2 and the text from the form.
        Run(part, Command(6), Fill("NewRevisionForm", "ButtonOK", "tbRevision=2", "TextBoxRevText=Bohrung", "TextBoxFilename=r" & n & "-2.par"))
        Dim revision As String = Path.Combine(Folder, "r" & n & "-2.par")
        Assert.Contains(Line("DLM_Revision_Text", "Bohrung"), File.ReadAllText(revision))
        Assert.Equal("R-" & n & "|2|Bohrung", Row("DokuBez, RevBez, Revision_Text", revision))
        ' A file whose name is just its revision opens the form too.
        Dim bare As String = NewDocument("Q" & n & ".par", "Set|ProjectInformation", "Property|2|30|Document Number|Q-" & n, "Property|3|30|Revision|Q" & n)
        Run(bare, Command(6), Fill("NewRevisionForm", "ButtonOK", "tbRevision=2", "TextBoxFilename=q" & n & "-2.par"))
        Assert.Equal("Q-" & n & "|2", Row("DokuBez, RevBez", Path.Combine(Folder, "q" & n & "-2.par")))
    End Sub

    <Fact>
    Public Sub Command7_Pruefung_PutsTheDocumentInReviewAndSendsTheMail()
        Dim part As String = NewDocument("p" & Id() & ".par")
        ' The mail server the settings name: an SMTP listener on this machine's port 25.
        Dim smtp As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 25)
        smtp.Start()
        Dim received As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() ReceiveMail(smtp))
        Try
            Run(part, Command(7),
                Fill("PrueferForm", "ButtonOK", "ComboBoxPruefer=pruefer"),
                [On]("E_Mail", Function(f)
                                   Assert.Equal("pruefer (pruefer@example.com)", Find(Of TextBox)(f, "TBAn").Text)
                                   Return Click(f, "Senden")
                               End Function))
            ' Waits at most 10 seconds for the client to finish the SMTP dialogue.
            Assert.True(received.Wait(10000))
            Assert.Contains("RCPT TO:<pruefer@example.com>", received.Result)
        Finally
            ' The port is freed even when an assert fails, so the next run can listen again.
            smtp.Stop()
        End Try
        Dim text As String = File.ReadAllText(part)
        ' After the review the document is expected to carry Status 2 and the reviewer's name.
        Assert.Contains(Line("Property", "7", "3", "Status", "2"), text)
        Assert.Contains(Line("DLM_Freigegeben_von", "pruefer"), text)
    End Sub

    ''' <summary>Takes one mail as an SMTP server does and returns all the client sent.</summary>
    Private Shared Function ReceiveMail(ByVal Listener As Net.Sockets.TcpListener) As String
        ' Each command line gets 250, except DATA, which gets 354, and QUIT, which gets 221 and
        ' ends the dialogue. Message lines get no answer until the lone ".". Every line the client
        ' sends, the body included, goes into the result, so the RCPT TO line can be checked. The
        ' function also returns when the client closes the connection.
        Using client As Net.Sockets.TcpClient = Listener.AcceptTcpClient(), stream As Net.Sockets.NetworkStream = client.GetStream()
            Dim reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim dialogue As New Text.StringBuilder()
            Dim inData As Boolean = False
            writer.WriteLine("220 localhost")
            Do
                Dim l As String = reader.ReadLine()
                If l Is Nothing Then Exit Do
                dialogue.AppendLine(l)
                If inData Then
                    ' The inData check comes first, so a body line starting with QUIT or DATA is
                    ' not taken as a command.
                    If l = "." Then inData = False : writer.WriteLine("250 OK")
                ElseIf l.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then
                    inData = True : writer.WriteLine("354 Go ahead")
                ElseIf l.StartsWith("QUIT", StringComparison.OrdinalIgnoreCase) Then
                    writer.WriteLine("221 Bye") : Exit Do
                Else
                    writer.WriteLine("250 OK")
                End If
            Loop
            Return dialogue.ToString()
        End Using
    End Function

    <Fact>
    Public Sub Command8_Freigabe_StoresTheChosenStatus()
        Dim part As String = NewDocument("f" & Id() & ".par", "Set|ProjectInformation", "Property|2|30|Document Number|F-1")
        Run(part, Command(8),
            [On]("FreigabeForm", Function(f)
                                     ' The list index is set from the status enum's value. The
                                     ' asserts expect status 3 both in the file and in the row.
                                     Find(Of ListBox)(f, "ListBoxStatus").SelectedIndex = SolidEdgeFramework.DocumentStatus.igStatusReleased
                                     Return Click(f, "ButtonOK")
                                 End Function))
        Assert.Contains(Line("DLM_Status", "3"), File.ReadAllText(part))
        Assert.Equal("3", Row("Status", part))
        ' A released document is closed read-only.
        Assert.True(New FileInfo(part).IsReadOnly)
    End Sub

    <Fact>
    Public Sub Command9_Austauschen_ReplacesThePartByItsNewerRevision()
        Dim n As String = Id()
        Dim old As String = NewDocument("t" & n & "-1.par", "Set|ProjectInformation", "Property|2|30|Document Number|T-" & n, "Property|3|30|Revision|1")
        Dim newer As String = NewDocument("t" & n & "-2.par", "Set|ProjectInformation", "Property|2|30|Document Number|T-" & n, "Property|3|30|Revision|2")
        ' Both revisions share the number T-<n>, with RevBez 1 and 2, so the add-in can offer the
        ' newer one for the assembly's link to the old file.
        For Each revision In {old, newer}
            Query("INSERT INTO DLM_SldEdgeDoks (DokID, DokuBez, RevBez, Typ, filename) VALUES (@p0, @p1, @p2, '.par', @p3)",
                  Guid.NewGuid(), "T-" & n, If(revision = old, "1", "2"), revision)
        Next
        Dim assembly As String = NewDocument("a" & n & ".asm", "Link|" & old)
        Run(assembly, Command(9),
            [On]("SelRevisionsForm", Function(f)
                                         ' Index 1 is the entry the assert expects to be revision
                                         ' 2.
                                         Find(Of ComboBox)(f, "ComboBox1").SelectedIndex = 1
                                         Return Click(f, "Button1")
                                     End Function))
        Assert.Contains(Line("Link", newer), File.ReadAllText(assembly))
    End Sub

    <Fact>
    Public Sub Command10_InDB_WritesTheDocumentRow()
        Dim n As String = Id()
        Dim part As String = NewDocument("d" & n & ".par", "Set|ProjectInformation", "Property|2|30|Document Number|D-" & n)
        Run(part, Command(10))
        ' Dateiname holds just the file's name and Typ its extension, while filename holds the
        ' full path.
        Assert.Equal("D-" & n & "|d" & n & ".par|.par", Row("DokuBez, Dateiname, Typ", part))
        ' Exactly one preview row must share the document row's DokID.
        Assert.Single(Query("SELECT p.DokID FROM DLM_SldEdgeDoksPreview p JOIN DLM_SldEdgeDoks d ON d.DokID = p.DokID WHERE d.filename = @p0", part))
    End Sub

    <Fact>
    Public Sub Command10_InDB_ValuesReadInTheDecimalCulture_FailedSaveKeepsTheRow()
        Dim n As String = Id()
        ' Without a model the stored weight counts; a variable gives main value A in mm.
        Dim part As String = NewDocument("w" & n & ".par", "Set|Custom", "Property|2|30|DLM_Gewicht|1,5", "Variable|Hauptwert_A|0.1255")
        Run(part, Command(10))
        Assert.Equal("1.500000|125500.000", Row("Gewicht, hwa", part))
        Assert.Contains(Line("DLM_Hauptwert_A", "125,500"), File.ReadAllText(part))
        ' A date the server cannot take makes the save fail; the document's row stays as it was.
        Dim failing As String = NewDocument("f" & n & ".par", "Set|Custom", "Property|2|30|DLM_Kategorisiert_am|31.12.2026 10:00")
        ' The row exists before the command, so the failed save must leave DokuBez F-<n>
        ' unchanged.
        Query("INSERT INTO DLM_SldEdgeDoks (DokID, DokuBez, Typ, filename) VALUES (@p0, @p1, '.par', @p2)", Guid.NewGuid(), "F-" & n, failing)
        ' The error box with this caption is expected and answered with OK.
        Run(failing, Command(10), Message("Speichern in Datenbank"))
        Assert.Equal("F-" & n, Row("DokuBez", failing))
    End Sub

    <Fact>
    Public Sub Command11_Ueber_ShowsTheVersion()
        ' The About box's text must contain the version string.
        Run(NewDocument("u" & Id() & ".par"), Command(11),
            Message("Über FFedge", Sub(text) Assert.Contains("Version: 4.21.2.572", text)))
    End Sub

    <Fact>
    Public Sub DocumentEvents_OpenSaveCloseQuit_KeepDatabaseAndStamps()
        Dim part As String = NewDocument("e" & Id() & ".par")
        ' DLM_OpenDoks is expected to hold one row for the file while it is open and none once it
        ' is closed, whether by SaveAndCloseAll or by quitting.
        Dim openRows = Function() Query("SELECT Anwender FROM DLM_OpenDoks WHERE Filename = @p0", part).Count
        Run(part, Sub(h)
                      Assert.Equal(1, openRows())
                      Dim doc = CType(h.Application.ActiveDocument, SolidEdgeFramework.SolidEdgeDocument)
                      ' Property 2 of SummaryInformation is the title, and the save must copy it
                      ' into the row's Titel.
                      CType(doc.Properties, SolidEdgeFramework.PropertySets).Item("SummaryInformation").PropertyByID(2).Value = "Gespeichert"
                      h.SaveAndCloseAll()
                      Assert.Equal(0, openRows())
                      Assert.Equal("Gespeichert", Row("Titel", part))
                      h.OpenDocument(part)
                      Assert.Equal(1, openRows())
                      h.Application.Quit()
                      Assert.Equal(0, openRows())
                  End Sub)
        ' On save the add-in stamps the editor and the creator with the Windows user name.
        Dim text As String = File.ReadAllText(part)
        Assert.Contains(Line("Bearbeiter", Environment.UserName), text)
        Assert.Contains(Line("Erstellt_Name", Environment.UserName), text)
    End Sub

    <Fact>
    Public Sub ActiveDocumentChange_UpdatesOutOfDateViews()
        ' The draft's only view is flagged False. Opening the draft while the part is open changes
        ' the active document, and the view is then expected to be True.
        Dim draft As String = NewDocument("v" & Id() & ".dft", "Sheet|Blatt1|0|A4-Sheet", "View|0.5|False")
        Run(NewDocument("w" & Id() & ".par"), Sub(h) h.OpenDocument(draft))
        Assert.Contains(Line("View", "0.5", "True"), File.ReadAllText(draft))
    End Sub

    <Fact>
    Public Sub CreateInPlacePartUI_ReturnsTheChosenFileAndTemplate_PartWrittenToDatabaseWhenItOpens()
        Dim n As String = Id()
        Dim filename As String = Nothing, title As String = Nothing, template As String = Nothing
        Run(NewDocument("g" & n & ".asm"),
            Sub(h)
                ' The call fills the three ByRef arguments. The form's file name is joined to
                ' Folder, and the template is Prepare's Vorlage.par.
                Assert.Equal(0, CType(h.Application.FileUIEvents, SolidEdgeFramework.FileUIEvents).CreateInPlacePartUI(filename, title, template))
                ' The CAD program makes the part from the template and opens it.
                File.Copy(template, filename)
                h.OpenDocument(filename)
                ' The part's row must exist as soon as the new part is opened, before any save.
                Assert.Equal("vor" & n & ".par", Row("Dateiname", filename))
            End Sub,
            Fill("CreateInPlacePartForm", "ButtonOK", "TextBoxFilename=vor" & n & ".par"))
        Assert.Equal(Path.Combine(Folder, "vor" & n & ".par"), filename)
        Assert.Equal(Path.Combine(Folder, "Vorlage.par"), template)
    End Sub

    <Fact>
    Public Sub E20_Disconnection_SavesTheConfiguration()
        Dim fromDraft As Boolean
        Run(NewDocument("x" & Id() & ".dft"),
            Sub(h)
                ' The step toggles the checkbox and cancels the form, and fromDraft keeps the new
                ' state for the assert after Run.
                Command(3)(h)
                h.SaveAndCloseAll()
                ' Quitting disconnects the add-in, which writes its settings. The error box on
                ' closing is expected and answered by the last step.
                h.Quit()
            End Sub,
            [On]("SchriftkopfForm", Function(f)
                                        Dim box As CheckBox = Find(Of CheckBox)(f, "ChBFromDraft")
                                        box.Checked = Not box.Checked
                                        fromDraft = box.Checked
                                        Return Click(f, "ButtonCancel")
                                    End Function),
            Message("Fehler beim Schliessen der Anwendung"))
        ' AsBoolean holds the flag as text, so it is compared with "True" or "False".
        Assert.Equal(fromDraft.ToString(), Query("SELECT AsBoolean FROM DLM_Ini2 WHERE Benutzer = @p0 AND Name = 'Fe_Schriftkopf_FromDraft'", Login).Single())
    End Sub

    <Fact>
    Public Sub E21_RegisterFunction_WritesTheKey_UnregisterFunctionDeletesIt()
        Run(NewDocument("y" & Id() & ".par"),
            Sub(h)
                ' As regasm does: the add-in's method marked with the attribute, given the add-in's Type.
                Dim t As Type = h.AddInObject.GetType()
                ' Single requires exactly one method with the attribute. It is invoked as a static
                ' method with the add-in's Type, as regasm passes it.
                Dim regasm = Sub(attribute As Type) t.GetMethods().Single(Function(m) m.IsDefined(attribute, False)).Invoke(Nothing, {t})
                ' The add-in's class key under HKEY_CLASSES_ROOT, named by its Guid.
                Dim key As String = "CLSID\{" & t.GUID.ToString() & "}"
                regasm(GetType(ComRegisterFunctionAttribute))
                Assert.Equal("FastFinder", Registry.ClassesRoot.OpenSubKey(key).GetValue("409"))
                ' The add-in leaves its Summary key open; Mono writes such a key out only when flushed.
                Dim summary As RegistryKey = Registry.ClassesRoot.OpenSubKey(key & "\Summary\")
                Assert.Equal("Verwaltung von Solid Edge Dokumenten", summary.GetValue("409"))
                summary.Flush()
                regasm(GetType(ComUnregisterFunctionAttribute))
                ' Unregistering must remove the whole class key, Summary included.
                Assert.Null(Registry.ClassesRoot.OpenSubKey(key))
            End Sub)
    End Sub

End Class
