' End-to-end tests of FFprep: RunFFprep starts the program through MainForm.Main and plays the
' listed steps one after another on whatever window is on top. MakeDocuments writes a small part,
' assembly and drawing as text and points the global watch folder two levels above them.
' AddDocumentsSteps and RemoveDocumentsSteps return step arrays that tests join with Concat into
' one run, so one program session adds and then removes. After the program closes, the tests read
' the database directly with Query and Documents.
Imports System.IO
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports FFprep

''' <summary>
''' FFprep's jobs as the user runs them: MainForm.Main starts the program, and each step plays the
''' user's part on the window on top (buttons by name, the wizards' pages, the message boxes),
''' against the server stand-in. Only the file dialogs are skipped: a step hands the wizard its
''' files through the routine the dialog's handler calls.
''' </summary>
Public Class PrepTests

    ''' <summary>
    ''' Drive runs Main with the steps; the program's whole lifetime falls inside this call.
    ''' </summary>
    Private Shared Sub RunFFprep(ByVal ParamArray Steps() As Func(Of Form, Boolean))
        Drive(AddressOf MainForm.Main, Steps)
    End Sub

    ''' <summary>
    ''' A part with custom properties, an assembly using it and a drawing of it, in a new folder
    ''' two levels below the watch folder.
    ''' </summary>
    Private Shared Function MakeDocuments() As String
        Dim folder As String = Path.Combine(NewFolder("ffprep-"), "Proj", "Sub")
        Directory.CreateDirectory(folder)
        Dim part As String = Path.Combine(folder, "Welle.par")
        ' Tab-separated lines: "Set" opens a property set, and each "Property" line carries two
        ' numbers, a name and a value. The weight "1,5" is written with a decimal comma and is
        ' expected back as 1.500000.
        File.WriteAllText(part, "Set" & vbTab & "Custom" & vbLf &
            "Property" & vbTab & "2" & vbTab & "30" & vbTab & "DLM_ArtikelNr" & vbTab & "A-100" & vbLf &
            "Property" & vbTab & "3" & vbTab & "30" & vbTab & "WerkstoffNorm" & vbTab & "DIN 17100" & vbLf &
            "Property" & vbTab & "4" & vbTab & "30" & vbTab & "DLM_Gewicht" & vbTab & "1,5" & vbLf &
            "Set" & vbTab & "ProjectInformation" & vbLf &
            "Property" & vbTab & "2" & vbTab & "30" & vbTab & "Document Number" & vbTab & "Welle" & vbLf &
            "Property" & vbTab & "3" & vbTab & "30" & vbTab & "Revision" & vbTab & "01" & vbLf)
        File.WriteAllText(Path.Combine(folder, "Getriebe.asm"), "Link" & vbTab & part & vbLf)
        File.WriteAllText(Path.Combine(folder, "Welle.dft"), "Link" & vbTab & part & vbLf)

        Dim dlm As DLM = OpenDLM()
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, ConfigClass.GlobalUser)
        ' The watch folder is the grandparent of the document folder, so the documents sit two
        ' levels inside it.
        config.AsString(ConfigItem.WatchFolder, ConfigClass.GlobalUser) = Path.GetDirectoryName(Path.GetDirectoryName(folder))
        ' Saved and closed before returning, so FFprep reads the new watch folder from the
        ' database.
        config.Save(dlm.sqlConnection)
        dlm.sqlConnection.Close()
        Return folder
    End Function

    ''' <summary>The add wizard's steps for every document in Folder; the result page must count Count added.</summary>
    Private Shared Function AddDocumentsSteps(ByVal Folder As String, ByVal Count As Integer, Optional ByVal Target As String = Nothing, Optional ByVal Method As Integer = 0) As Func(Of Form, Boolean)()
        Return {MainShows("Entfernen", "ButtonAddToDB"),
                [On](Of AddToDBForm)(Function(w)
                                         ' What MI_SelectFolder_Click does with the folder dialog's choice.
                                         CallPrivate(w, "AddFolderToSelection", Folder, False, Target, Method)
                                         ' After the folder is added, the wizard is told its
                                         ' selection changed, as the menu handler does, before
                                         ' Next is pressed.
                                         CallPrivate(w, "SelectedFilesChanged", True)
                                         Return Click(w, "ButtonNext")
                                     End Function),
                Finish(Of AddToDBForm)(Sub(w) Assert.Equal(Count.ToString(), Find(Of Label)(w, "LabelSuccessFiles").Text))}
    End Function

    Private Shared Function Documents(ByVal Folder As String) As List(Of String)
        ' The LIKE prefix matches every document whose filename starts with Folder, including
        ' subfolders. Only the bare names are returned, sorted.
        Return Query("SELECT Dateiname FROM DLM_SldEdgeDoks WHERE filename LIKE @p0 ORDER BY Dateiname", Folder & "%")
    End Function

    ''' <summary>The remove wizard: Choose picks the documents on the first page, then "Weiter" and "Fertig".</summary>
    Private Shared Function RemoveDocumentsSteps(ByVal Choose As Action(Of RemoveFromDBForm)) As Func(Of Form, Boolean)()
        ' The main window must offer "Entfernen" before the remove button is pressed; after the
        ' wizard finishes, the main window is closed.
        Return {MainShows("Entfernen", "ButtonRemoveFromDB"),
                [On](Of RemoveFromDBForm)(Function(w)
                                              Choose(w)
                                              Return Click(w, "ButtonNext")
                                          End Function),
                Finish(Of RemoveFromDBForm)(),
                MainShows("Entfernen", Close:=True)}
    End Function

    <Fact>
    Public Sub StartShowsServerAndDatabaseState_ChangedServerSavedOnClosing()
        ' Whether the database already exists decides which caption the main button shows at the
        ' end: "Entfernen" if it exists, "Erstellen" if not.
        Dim exists As Boolean = DatabaseExists()
        ' The upper-cased server name is what the user "types" into the input box.
        Dim changed As String = TestEnvironment.ServerName.ToUpper()
        RunFFprep([On](Of MainForm)(Function(f)
                                        Assert.Equal(TestEnvironment.ServerName, Find(Of TextBox)(f, "TextBoxServer").Text)
                                        Assert.True(Find(Of Button)(f, "ButtonConfigure").Enabled)
                                        Return Click(f, "ButtonDBWechseln")
                                    End Function),
                  Function(box)
                      ' Utils.InputStringBox: the server name as the user types it.
                      box.Controls.OfType(Of TextBox)().Single().Text = changed
                      Return Answer(box, "OK")
                  End Function,
                  [On](Of MainForm)(Function(f) Find(Of TextBox)(f, "TextBoxServer").Text = changed),
                  MainShows(If(exists, "Entfernen", "Erstellen"), Close:=True))
        ' The changed name must be saved when the program closes, not just shown in the text box.
        Assert.Equal(changed, ConfigClass.ReadServername())
    End Sub

    <Fact>
    Public Sub CreateDatabase_WizardMakesAllTablesAndRoles()
        ' The database is dropped from master, so OpenDLM has to create it anew.
        If DatabaseExists() Then QueryIn("master", "DROP DATABASE [" & DLM.DatabaseName & "]")
        OpenDLM()

        Dim tables As List(Of String) = Query("SELECT name FROM sys.tables")
        ' Every table listed in DLM.Tables must exist.
        For Each table As DLM.TableSpec In DLM.Tables
            Assert.Contains(table.Name, tables)
        Next
        Dim roles As List(Of String) = Query("SELECT name FROM sys.database_principals WHERE type = 'R'")
        Assert.Contains("DLM_SldEdgePruefer", roles)
        Assert.Contains("DLM_SldEdgeViewers", roles)
        Assert.Contains("DLM_SldEdgeUsers", roles)
        ' After creation, DLM_DBStatus holds exactly one row with the state "OK".
        Assert.Equal("OK", Query("SELECT Zustand FROM DLM_DBStatus").Single())
    End Sub

    <Fact>
    Public Sub RemoveDatabase_AfterTheQuestion()
        OpenDLM()
        ' Pressing "Entfernen" raises a confirmation box; after "Yes" the main button must read
        ' "Erstellen".
        RunFFprep(MainShows("Entfernen"),
                  [On](Of Form)(Function(box) box.GetType().Name = "MessageBoxForm" AndAlso Answer(box, "Yes")),
                  MainShows("Erstellen", Close:=True))
        Assert.False(DatabaseExists())
    End Sub

    <Fact>
    Public Sub AddDocuments_PartAssemblyDrawing_RowsPropertiesLinks()
        OpenDLM()
        Dim folder As String = MakeDocuments()
        Dim part As String = Path.Combine(folder, "Welle.par")
        ' Three files were written, so the wizard must report 3 added.
        RunFFprep(AddDocumentsSteps(folder, 3).Concat({MainShows("Entfernen", Close:=True)}).ToArray())

        Assert.Equal({"Getriebe.asm", "Welle.dft", "Welle.par"}, Documents(folder))
        ' "Proj" and "Sub" come from the folder levels, and "1,5" is stored as 1.500000.
        Assert.Equal("A-100|Welle|01|Proj|Sub|1.500000", Query("SELECT ArtikelNr, DokuBez, RevBez, EbeneA, EbeneB, Gewicht FROM DLM_SldEdgeDoks WHERE filename = @p0", part).Single())
        Assert.Equal("DIN 17100", Query("SELECT b.Wert FROM DLM_SldEdgeDoksBenutzDef b, DLM_SldEdgeDoks d WHERE b.DokID = d.DokID AND d.filename = @p0 AND b.Name = 'WerkstoffNorm'", part).Single())
        Assert.Equal(part, Query("SELECT v.Partfilename FROM DLM_VerbAssembPart v, DLM_SldEdgeDoks d WHERE v.AssembDokId = d.DokID AND d.filename = @p0", Path.Combine(folder, "Getriebe.asm")).Single())
        Assert.Equal(part, Query("SELECT v.Modellfilename FROM DLM_VerbDraftModell v, DLM_SldEdgeDoks d WHERE v.DraftDokId = d.DokID AND d.filename = @p0", Path.Combine(folder, "Welle.dft")).Single())
    End Sub

    <Fact>
    Public Sub AddDocuments_OutsideTheWatchFolder_MovedIntoIt()
        Dim folder As String = MakeDocuments()
        Dim outside As String = NewFolder("outside-")
        ' An empty part file outside the watch folder.
        File.WriteAllText(Path.Combine(outside, "Lager.par"), "")
        ' What AskForImportPathAndMethod returns for "verschieben" into the folder Folder.
        RunFFprep(AddDocumentsSteps(outside, 1, folder, 1).Concat({MainShows("Entfernen", Close:=True)}).ToArray())
        ' The file must be moved, not copied: it is gone from the outside folder and present in
        ' the target folder.
        Assert.False(File.Exists(Path.Combine(outside, "Lager.par")))
        Assert.True(File.Exists(Path.Combine(folder, "Lager.par")))
        ' Only Lager.par is listed because this test never adds the documents that MakeDocuments
        ' wrote.
        Assert.Equal({"Lager.par"}, Documents(folder))
    End Sub

    <Fact>
    Public Sub RemoveDocuments_Purify_RemovesOnlyDeletedFiles()
        OpenDLM()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w)
                                           ' Only the drawing is deleted on disk before "purify"
                                           ' is chosen, so only its row may go.
                                           File.Delete(Path.Combine(folder, "Welle.dft"))
                                           Find(Of RadioButton)(w, "rbPurifyDB").Checked = True
                                       End Sub)).ToArray())
        Assert.Equal({"Getriebe.asm", "Welle.par"}, Documents(folder))
    End Sub

    <Fact>
    Public Sub RemoveDocuments_CleanAll_EmptiesTheDatabase()
        OpenDLM()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w) Find(Of RadioButton)(w, "rbCleanDB").Checked = True)).ToArray())
        ' Cleaning empties the whole table, not just this folder's rows.
        Assert.Empty(Query("SELECT Filename FROM DLM_SldEdgeDoks"))
        ' A document's custom properties and links go with its row.
        Assert.Empty(Query("SELECT DokID FROM DLM_SldEdgeDoksBenutzDef"))
        ' Removing all documents must also remove their assembly links.
        Assert.Empty(Query("SELECT AssembDokId FROM DLM_VerbAssembPart"))
    End Sub

    <Fact>
    Public Sub RemoveDocuments_ManualSelection_RemovesThoseOnly()
        OpenDLM()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w)
                                           ' What MI_SelectFiles_Click does with the file dialog's choice.
                                           CallPrivate(w, "AddToSelection", Path.Combine(folder, "Welle.dft"))
                                           ' After the drawing is added to the selection, the
                                           ' wizard is told its selection changed, as the file
                                           ' dialog's handler does.
                                           CallPrivate(w, "SelectedFilesChanged", True)
                                           Find(Of RadioButton)(w, "rbSelectedFiles").Checked = True
                                       End Sub)).ToArray())
        ' Only the selected drawing is removed; the part and the assembly stay.
        Assert.Equal({"Getriebe.asm", "Welle.par"}, Documents(folder))
    End Sub

End Class
