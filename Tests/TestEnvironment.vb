Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports FFprep

''' <summary>
''' Points the programs' server-name setting at the SQL Server stand-in that scripts/test.sh starts on this machine,
''' and the helpers every test file shares: the database as FFprep creates it, queries, and the driver of the dialogs.
''' </summary>
Public Module TestEnvironment
    Private prepared As Boolean
    Public ReadOnly Login As String = Environment.UserDomainName & "\" & Environment.UserName

    ''' <summary>The server the stand-in listens on, as scripts/test.sh hands it over; there is no default, as a test deletes the database.</summary>
    Public ReadOnly Property ServerName As String
        Get
            Return Environment.GetEnvironmentVariable("FF_SQLSERVER")
        End Get
    End Property

    ''' <summary>Writes the server-name setting once, as the user would with "DB wechseln".</summary>
    Public Sub UseServer()
        If prepared Then Return
        ConfigClass.WriteServername(ServerName)
        prepared = True
    End Sub

    ''' <summary>The rows of a query in the product's database, each as its columns joined with "|"; Args are @p0, @p1, ...</summary>
    Public Function Query(ByVal Sql As String, ByVal ParamArray Args() As Object) As List(Of String)
        Return QueryIn(DLM.DatabaseName, Sql, Args)
    End Function

    Public Function QueryIn(ByVal Database As String, ByVal Sql As String, ByVal ParamArray Args() As Object) As List(Of String)
        UseServer()
        Dim rows As New List(Of String)
        Using conn As New SqlConnection("Data Source=" & ServerName & ";Initial Catalog=" & Database & ";Pooling=false;User ID=" & Login & ";Password=")
            conn.Open()
            Dim cmd As New SqlCommand(Sql, conn)
            For a As Integer = 0 To Args.Length - 1
                cmd.Parameters.AddWithValue("@p" & a, If(Args(a), DBNull.Value))
            Next
            Using r As SqlDataReader = cmd.ExecuteReader()
                While r.Read()
                    rows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(c) Convert.ToString(r(c), CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return rows
    End Function

    Public Function DatabaseExists() As Boolean
        Return QueryIn("master", "SELECT name FROM sys.databases").Contains(DLM.DatabaseName)
    End Function

    ''' <summary>A DLM on the test server; the database, when missing, is made by FFprep's create wizard.</summary>
    Public Function OpenDLM() As DLM
        If Not DatabaseExists() Then Drive(AddressOf MainForm.Main, CreateDatabaseSteps().Concat({MainShows("Entfernen", Close:=True)}).ToArray())
        Return New DLM With {.ServerName = ServerName}
    End Function

    ''' <summary>
    ''' Runs Start and offers the window on top to each step in turn, on the program's message loop, until
    ''' the step takes it (returns True). A window that no step takes within 30 s, or a step that throws,
    ''' is closed and fails the test, so nothing hangs.
    ''' </summary>
    Public Sub Drive(ByVal Start As Action, ByVal ParamArray Steps() As Func(Of Form, Boolean))
        UseServer()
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
            Start()
        Finally
            timer.Dispose()
        End Try
        Assert.Null(problem)
        Assert.Equal(Steps.Length, i)
    End Sub

    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        Return CType(Parent.Controls.Find(Name, True)(0), T)
    End Function

    Public Function Click(ByVal Parent As Control, ByVal Name As String) As Boolean
        Find(Of Button)(Parent, Name).PerformClick()
        Return True
    End Function

    ''' <summary>A message box or file dialog: clicks the button with the given caption ("Yes", "OK" ...).</summary>
    Public Function Answer(ByVal f As Form, ByVal Caption As String) As Boolean
        Dim button As Button = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = Caption)
        If button Is Nothing Then Return False
        button.PerformClick()
        Return True
    End Function

    ''' <summary>Calls a private method, as the handler of a dialog would; integers become the parameter's enum.</summary>
    Public Function CallPrivate(ByVal o As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Dim m As MethodInfo = o.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim p() As ParameterInfo = m.GetParameters()
        For a As Integer = 0 To Args.Length - 1
            If p(a).ParameterType.IsEnum Then Args(a) = [Enum].ToObject(p(a).ParameterType, Args(a))
        Next
        Return m.Invoke(o, Args)
    End Function

    ''' <summary>A step on a window of type T: Action returns False while the window is not ready.</summary>
    Public Function [On](Of T As Form)(ByVal Action As Func(Of T, Boolean)) As Func(Of Form, Boolean)
        Return Function(top) TypeOf top Is T AndAlso Action(CType(top, T))
    End Function

    ''' <summary>FFprep's MainForm once its database button reads Caption; then clicks Button or closes the program.</summary>
    Public Function MainShows(ByVal Caption As String, Optional ByVal Button As String = "ButtonCreateDelete", Optional ByVal Close As Boolean = False) As Func(Of Form, Boolean)
        Return [On](Of MainForm)(Function(f)
                                     If Find(Of Button)(f, "ButtonCreateDelete").Text <> Caption Then Return False
                                     If Close Then f.Close() Else Click(f, Button)
                                     Return True
                                 End Function)
    End Function

    ''' <summary>The wizard on its last page ("Fertig"): checks it, then closes the wizard with OK.</summary>
    Public Function Finish(Of T As WizardForm)(Optional ByVal Check As Action(Of T) = Nothing) As Func(Of Form, Boolean)
        Return [On](Of T)(Function(w)
                              If Find(Of Button)(w, "ButtonCancel").Text <> "Fertig" Then Return False
                              If Check IsNot Nothing Then Check(w)
                              Return Click(w, "ButtonCancel")
                          End Function)
    End Function

    Public Function NewFolder(ByVal Prefix As String) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Prefix & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The create wizard's steps: the data folder, "Weiter" (runs the three steps), "Fertig".</summary>
    Private Function CreateDatabaseSteps() As Func(Of Form, Boolean)()
        Dim folder As String = NewFolder("ffprep-")
        Return {MainShows("Erstellen"),
                [On](Of CreateDatabaseForm)(Function(w)
                                                Find(Of TextBox)(w, "TextBoxDBFolder").Text = folder
                                                Return Click(w, "ButtonNext")
                                            End Function),
                Finish(Of CreateDatabaseForm)()}
    End Function
End Module
