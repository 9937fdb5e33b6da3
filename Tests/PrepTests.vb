Imports System.IO
Imports System.Reflection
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
    ''' Runs FFprep from MainForm.Main and offers the window on top to each step in turn, on the
    ''' program's message loop, until the step takes it (returns True). A window that no step takes
    ''' within 30 s, or a step that throws, is closed and fails the test, so nothing hangs.
    ''' </summary>
    Private Shared Sub RunFFprep(ByVal ParamArray Steps() As Func(Of Form, Boolean))
        TestEnvironment.UseServer()
        Dim i As Integer = 0, waited As Integer = 0, busy As Boolean = False, problem As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If busy OrElse Application.OpenForms.Count = 0 Then Return
                Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                If Not top.Visible Then Return
                waited += 1
                If waited > 300 OrElse i >= Steps.Length Then
                    problem = If(problem, "Kein Schritt für das Fenster " & top.Text)
                    waited = 0
                    top.Close()
                    Return
                End If
                busy = True
                top.BeginInvoke(Sub()
                                    busy = False
                                    ' Counted first: a step that opens a dialog returns only after the dialog's steps.
                                    Dim k As Integer = i
                                    i += 1
                                    Try
                                        If Steps(k)(top) Then waited = 0 Else i = k
                                    Catch ex As Exception
                                        problem = If(problem, ex.ToString())
                                        top.Close()
                                    End Try
                                End Sub)
            End Sub
        timer.Start()
        Try
            MainForm.Main()
        Finally
            timer.Dispose()
        End Try
        Assert.Null(problem)
        Assert.Equal(Steps.Length, i)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>A step on a window of type T: Action returns False while the window is not ready.</summary>
    Private Shared Function [On](Of T As Form)(ByVal Action As Func(Of T, Boolean)) As Func(Of Form, Boolean)
        Return Function(top) TypeOf top Is T AndAlso Action(CType(top, T))
    End Function

    Private Shared Function Click(Of T As Form)(ByVal Name As String) As Func(Of Form, Boolean)
        Return [On](Of T)(Function(f)
                              Find(Of Button)(f, Name).PerformClick()
                              Return True
                          End Function)
    End Function

    ''' <summary>MainForm once its database button reads Caption; Then closes the program.</summary>
    Private Shared Function MainShows(ByVal Caption As String, Optional ByVal Button As String = "ButtonCreateDelete", Optional ByVal Close As Boolean = False) As Func(Of Form, Boolean)
        Return [On](Of MainForm)(Function(f)
                                     If Find(Of Button)(f, "ButtonCreateDelete").Text <> Caption Then Return False
                                     If Close Then f.Close() Else Find(Of Button)(f, Button).PerformClick()
                                     Return True
                                 End Function)
    End Function

    ''' <summary>The wizard on its last page ("Fertig"): checks it, then closes the wizard with OK.</summary>
    Private Shared Function Finish(Of T As WizardForm)(Optional ByVal Check As Action(Of T) = Nothing) As Func(Of Form, Boolean)
        Return [On](Of T)(Function(w)
                              If Find(Of Button)(w, "ButtonCancel").Text <> "Fertig" Then Return False
                              If Check IsNot Nothing Then Check(w)
                              Find(Of Button)(w, "ButtonCancel").PerformClick()
                              Return True
                          End Function)
    End Function

    ''' <summary>Calls a private method of a form, as the handler of the file dialog would.</summary>
    Private Shared Sub CallPrivate(ByVal f As Form, ByVal Name As String, ByVal ParamArray Args() As Object)
        Dim m As MethodInfo = f.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim p() As ParameterInfo = m.GetParameters()
        For a As Integer = 0 To Args.Length - 1
            If p(a).ParameterType.IsEnum Then Args(a) = [Enum].ToObject(p(a).ParameterType, Args(a))
        Next
        m.Invoke(f, Args)
    End Sub

    ''' <summary>The rows of a query, each as its columns joined with "|".</summary>
    Private Shared Function Query(ByVal Database As String, ByVal Sql As String, ByVal ParamArray Args() As Object) As List(Of String)
        TestEnvironment.UseServer()
        Dim rows As New List(Of String)
        Using conn As New SqlConnection("Data Source=" & TestEnvironment.ServerName & ";Initial Catalog=" & Database & ";Pooling=false;User ID=" & Environment.UserDomainName & "\" & Environment.UserName & ";Password=")
            conn.Open()
            Dim cmd As New SqlCommand(Sql, conn)
            For a As Integer = 0 To Args.Length - 1
                cmd.Parameters.AddWithValue("@p" & a, Args(a))
            Next
            Using r As SqlDataReader = cmd.ExecuteReader()
                While r.Read()
                    rows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(c) Convert.ToString(r(c)))))
                End While
            End Using
        End Using
        Return rows
    End Function

    Private Shared Function DatabaseExists() As Boolean
        Return Query("master", "SELECT name FROM sys.databases").Contains(DLM.DatabaseName)
    End Function

    Private Shared Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ffprep-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The create wizard's steps: the data folder, "Weiter" (runs the three steps), "Fertig".</summary>
    Private Shared Function CreateDatabaseSteps() As Func(Of Form, Boolean)()
        Dim folder As String = NewFolder()
        Return {MainShows("Erstellen"),
                [On](Of CreateDatabaseForm)(Function(w)
                                                Find(Of TextBox)(w, "TextBoxDBFolder").Text = folder
                                                Find(Of Button)(w, "ButtonNext").PerformClick()
                                                Return True
                                            End Function),
                Finish(Of CreateDatabaseForm)()}
    End Function

    Private Shared Sub EnsureDatabase()
        If Not DatabaseExists() Then RunFFprep(CreateDatabaseSteps().Concat({MainShows("Entfernen", Close:=True)}).ToArray())
    End Sub

    ''' <summary>
    ''' A part with custom properties, an assembly using it and a drawing of it, in a new folder
    ''' that also becomes the watch folder.
    ''' </summary>
    Private Shared Function MakeDocuments() As String
        Dim folder As String = Path.Combine(NewFolder(), "Proj")
        Directory.CreateDirectory(folder)
        Dim part As String = Path.Combine(folder, "Welle.par")
        File.WriteAllText(part, "Set" & vbTab & "Custom" & vbLf &
            "Property" & vbTab & "2" & vbTab & "30" & vbTab & "DLM_ArtikelNr" & vbTab & "A-100" & vbLf &
            "Property" & vbTab & "3" & vbTab & "30" & vbTab & "WerkstoffNorm" & vbTab & "DIN 17100" & vbLf &
            "Set" & vbTab & "ProjectInformation" & vbLf &
            "Property" & vbTab & "2" & vbTab & "30" & vbTab & "Document Number" & vbTab & "Welle" & vbLf &
            "Property" & vbTab & "3" & vbTab & "30" & vbTab & "Revision" & vbTab & "01" & vbLf)
        File.WriteAllText(Path.Combine(folder, "Getriebe.asm"), "Link" & vbTab & part & vbLf)
        File.WriteAllText(Path.Combine(folder, "Welle.dft"), "Link" & vbTab & part & vbLf)

        Dim dlm As New DLM
        dlm.ServerName = TestEnvironment.ServerName
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, ConfigClass.GlobalUser)
        ' With the separator at its end: the code splits the levels below it at "\" only.
        config.AsString(ConfigItem.WatchFolder, ConfigClass.GlobalUser) = Path.GetDirectoryName(folder) & Path.DirectorySeparatorChar
        config.Save(dlm.sqlConnection)
        dlm.sqlConnection.Close()
        Return folder
    End Function

    ''' <summary>The add wizard's steps for every document in Folder; the result page must count Count added.</summary>
    Private Shared Function AddDocumentsSteps(ByVal Folder As String, ByVal Count As Integer) As Func(Of Form, Boolean)()
        Return {MainShows("Entfernen", "ButtonAddToDB"),
                [On](Of AddToDBForm)(Function(w)
                                         ' What MI_SelectFolder_Click does with the folder dialog's choice.
                                         CallPrivate(w, "AddFolderToSelection", Folder, False, Nothing, 0)
                                         CallPrivate(w, "SelectedFilesChanged", True)
                                         Find(Of Button)(w, "ButtonNext").PerformClick()
                                         Return True
                                     End Function),
                Finish(Of AddToDBForm)(Sub(w) Assert.Equal(Count.ToString(), Find(Of Label)(w, "LabelSuccessFiles").Text))}
    End Function

    Private Shared Function Documents(ByVal Folder As String) As List(Of String)
        Return Query(DLM.DatabaseName, "SELECT Dateiname FROM DLM_SldEdgeDoks WHERE filename LIKE @p0 ORDER BY Dateiname", Folder & "%")
    End Function

    ''' <summary>The remove wizard: Choose picks the documents on the first page, then "Weiter" and "Fertig".</summary>
    Private Shared Function RemoveDocumentsSteps(ByVal Choose As Action(Of RemoveFromDBForm)) As Func(Of Form, Boolean)()
        Return {MainShows("Entfernen", "ButtonRemoveFromDB"),
                [On](Of RemoveFromDBForm)(Function(w)
                                              Choose(w)
                                              Find(Of Button)(w, "ButtonNext").PerformClick()
                                              Return True
                                          End Function),
                Finish(Of RemoveFromDBForm)(),
                MainShows("Entfernen", Close:=True)}
    End Function

    <Fact>
    Public Sub StartShowsServerAndDatabaseState_ClosingSavesServer()
        Dim exists As Boolean = DatabaseExists()
        RunFFprep([On](Of MainForm)(Function(f)
                                        Assert.Equal(TestEnvironment.ServerName, Find(Of TextBox)(f, "TextBoxServer").Text)
                                        Assert.True(Find(Of Button)(f, "ButtonConfigure").Enabled)
                                        Return True
                                    End Function),
                  MainShows(If(exists, "Entfernen", "Erstellen"), Close:=True))
        Assert.Equal(TestEnvironment.ServerName, ConfigClass.ReadServername())
    End Sub

    <Fact>
    Public Sub CreateDatabase_WizardMakesAllTablesAndRoles()
        If DatabaseExists() Then Query("master", "DROP DATABASE [" & DLM.DatabaseName & "]")
        RunFFprep(CreateDatabaseSteps().Concat({MainShows("Entfernen", Close:=True)}).ToArray())

        Dim tables As List(Of String) = Query(DLM.DatabaseName, "SELECT name FROM sys.tables")
        For Each table As DLM.TableSpec In DLM.Tables
            Assert.Contains(table.Name, tables)
        Next
        Dim roles As List(Of String) = Query(DLM.DatabaseName, "SELECT name FROM sys.database_principals WHERE type = 'R'")
        Assert.Contains("DLM_SldEdgePruefer", roles)
        Assert.Contains("DLM_SldEdgeViewers", roles)
        Assert.Contains("DLM_SldEdgeUsers", roles)
        Assert.Equal("OK", Query(DLM.DatabaseName, "SELECT Zustand FROM DLM_DBStatus").Single())
    End Sub

    <Fact>
    Public Sub RemoveDatabase_AfterTheQuestion()
        EnsureDatabase()
        RunFFprep(MainShows("Entfernen"),
                  [On](Of Form)(Function(box) box.GetType().Name = "MessageBoxForm" AndAlso ClickCaption(box, "Yes")),
                  MainShows("Erstellen", Close:=True))
        Assert.False(DatabaseExists())
    End Sub

    Private Shared Function ClickCaption(ByVal f As Form, ByVal Caption As String) As Boolean
        Dim button As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = Caption)
        If button Is Nothing Then Return False
        button.PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub AddDocuments_PartAssemblyDrawing_RowsPropertiesLinks()
        EnsureDatabase()
        Dim folder As String = MakeDocuments()
        Dim part As String = Path.Combine(folder, "Welle.par")
        RunFFprep(AddDocumentsSteps(folder, 3).Concat({MainShows("Entfernen", Close:=True)}).ToArray())

        Assert.Equal({"Getriebe.asm", "Welle.dft", "Welle.par"}, Documents(folder))
        Assert.Equal("A-100|Welle|01|Proj", Query(DLM.DatabaseName, "SELECT ArtikelNr, DokuBez, RevBez, EbeneA FROM DLM_SldEdgeDoks WHERE filename = @p0", part).Single())
        Assert.Equal("DIN 17100", Query(DLM.DatabaseName, "SELECT b.Wert FROM DLM_SldEdgeDoksBenutzDef b, DLM_SldEdgeDoks d WHERE b.DokID = d.DokID AND d.filename = @p0 AND b.Name = 'WerkstoffNorm'", part).Single())
        Assert.Equal(part, Query(DLM.DatabaseName, "SELECT v.Partfilename FROM DLM_VerbAssembPart v, DLM_SldEdgeDoks d WHERE v.AssembDokId = d.DokID AND d.filename = @p0", Path.Combine(folder, "Getriebe.asm")).Single())
        Assert.Equal(part, Query(DLM.DatabaseName, "SELECT v.Modellfilename FROM DLM_VerbDraftModell v, DLM_SldEdgeDoks d WHERE v.DraftDokId = d.DokID AND d.filename = @p0", Path.Combine(folder, "Welle.dft")).Single())
    End Sub

    <Fact>
    Public Sub RemoveDocuments_Purify_RemovesOnlyDeletedFiles()
        EnsureDatabase()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w)
                                           File.Delete(Path.Combine(folder, "Welle.dft"))
                                           Find(Of RadioButton)(w, "rbPurifyDB").Checked = True
                                       End Sub)).ToArray())
        Assert.Equal({"Getriebe.asm", "Welle.par"}, Documents(folder))
    End Sub

    <Fact>
    Public Sub RemoveDocuments_CleanAll_EmptiesTheDatabase()
        EnsureDatabase()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w) Find(Of RadioButton)(w, "rbCleanDB").Checked = True)).ToArray())
        Assert.Empty(Query(DLM.DatabaseName, "SELECT Filename FROM DLM_SldEdgeDoks"))
        ' A document's custom properties and links go with its row.
        Assert.Empty(Query(DLM.DatabaseName, "SELECT DokID FROM DLM_SldEdgeDoksBenutzDef"))
        Assert.Empty(Query(DLM.DatabaseName, "SELECT AssembDokId FROM DLM_VerbAssembPart"))
    End Sub

    <Fact>
    Public Sub RemoveDocuments_ManualSelection_RemovesThoseOnly()
        EnsureDatabase()
        Dim folder As String = MakeDocuments()
        RunFFprep(AddDocumentsSteps(folder, 3).Concat(
                  RemoveDocumentsSteps(Sub(w)
                                           ' What MI_SelectFiles_Click does with the file dialog's choice.
                                           CallPrivate(w, "AddToSelection", Path.Combine(folder, "Welle.dft"))
                                           CallPrivate(w, "SelectedFilesChanged", True)
                                           Find(Of RadioButton)(w, "rbSelectedFiles").Checked = True
                                       End Sub)).ToArray())
        Assert.Equal({"Getriebe.asm", "Welle.par"}, Documents(folder))
    End Sub

End Class
