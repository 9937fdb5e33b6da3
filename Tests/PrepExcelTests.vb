Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports FFprep

''' <summary>
''' MainForm's own methods that FFprep's Excel jobs P10-P12 (sheet formats, title-block properties, categories)
''' rest on, against the server stand-in. The .xls files themselves go through OleDb, which Mono lacks (DESIGN.md).
''' </summary>
Public Class PrepExcelTests

    ''' <summary>MainForm as UseNewServer leaves it: the server shown in TextBoxServer.</summary>
    Private Shared Function NewMainForm() As MainForm
        Dim form As New MainForm
        form.Controls.Find("TextBoxServer", True)(0).Text = TestEnvironment.ServerName
        Return form
    End Function

    ''' <summary>
    ''' Calls a private method of MainForm. A message box it opens (a failed grant, an error) is closed
    ''' and fails the test, so nothing waits for a click under Xvfb.
    ''' </summary>
    Private Shared Function CallJob(ByVal Form As MainForm, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Dim result As Object = Nothing
        Drive(Sub() result = CallPrivate(Form, Name, Args))
        Return result
    End Function

    Private Shared Sub DropTable(ByVal Table As String)
        Try
            Query("DROP TABLE " & Table)
        Catch ex As SqlException
            ' not there
        End Try
    End Sub

    ''' <summary>MaybeCreateBlattformat makes the table, rebuilds an empty one with FLOAT offsets and keeps one with rows.</summary>
    <Fact>
    Public Sub MaybeCreateBlattformat_TableMadeRebuiltKept()
        Dim dlm As DLM = OpenDLM()
        Dim form As MainForm = NewMainForm()
        DropTable("DLM_Blattformat")
        Assert.False(CBool(CallJob(form, "MaybeCreateBlattformat", dlm)))  ' created, with the grants
        Assert.False(CBool(CallJob(form, "MaybeCreateBlattformat", dlm)))  ' empty: offsets rebuilt as FLOAT
        ' A row with a fractional offset.
        Query("DELETE FROM DLM_Blattformat")
        Query("INSERT INTO DLM_Blattformat (Template, Blattformat, VersatzX, VersatzY, Schriftkopftabelle) Values(@p0, @p1, @p2, @p3, @p4)",
              "Normal.dft", "A3", 10.0, -7.25, "DIN_A3")
        Assert.True(CBool(CallJob(form, "MaybeCreateBlattformat", dlm)))   ' rows there: kept as they are
        Assert.Equal({"Normal.dft|A3|10|-7.25|DIN_A3"},
                     Query("SELECT Template, Blattformat, VersatzX, VersatzY, Schriftkopftabelle FROM DLM_Blattformat"))
        dlm.sqlConnection.Close()
    End Sub

    ''' <summary>MaybeCreateSchriftKopf makes the table with its columns, then keeps it; s2b reads yes/no cells.</summary>
    <Fact>
    Public Sub MaybeCreateSchriftKopf_TableMadeThenKept_s2bReadsYesNoCells()
        Dim dlm As DLM = OpenDLM()
        Dim form As MainForm = NewMainForm()
        DropTable("DLM_Schriftkopf")
        Assert.False(CBool(CallJob(form, "MaybeCreateSchriftKopf", dlm, "DLM_Schriftkopf")))
        Assert.True(CBool(CallJob(form, "MaybeCreateSchriftKopf", dlm, "DLM_Schriftkopf")))
        ' A row in every column of the made table; the yes/no cells go through s2b.
        Dim yes As Func(Of Object, Boolean) = Function(cell) CBool(CallJob(form, "s2b", cell))
        Query("DELETE FROM DLM_Schriftkopf")
        Query("INSERT INTO DLM_Schriftkopf (Name, ID_Nr, Bezeichnung, Ja_Nein, UrsprungX, UrsprungY, Breite, Hoehe, MaxZeichen, L_Z_R, Schriftart, Schriftgrad, Fett, Kursiv, Unterstrichen, Farbe) " &
              "Values(@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15)",
              "Titel", "T1", "DLM_Titel", yes("Wahr"), 10.0, 20.0, 80.0, 5.0, 40.0, "L", "Arial", 3.5, yes("True"), yes("falsch"), yes(DBNull.Value), 255.0)
        Assert.Equal({"Titel|T1|DLM_Titel|True|10|20|80|5|40|L|Arial|3.5|True|False|False|255"},
                     Query("SELECT * FROM DLM_Schriftkopf"))
        dlm.sqlConnection.Close()
    End Sub

    <Fact>
    Public Sub Kategorien_SchemeReplaced_LinesReadBackInExportOrder()
        Dim dlm As DLM = OpenDLM()
        Dim form As MainForm = NewMainForm()
        Dim none(6) As String
        CallJob(form, "AddLineKat", dlm.sqlConnection, KatType.Bauteile, 7, -1, -1, -1, -1, "Alt", none)
        CallJob(form, "DeleteAllKat", dlm.sqlConnection, KatType.Bauteile)
        ' The lines ReadKategorienExcel makes of the sheet rows "Wellen", " | Vollwelle" (with aliases) and "Lager".
        CallJob(form, "AddLineKat", dlm.sqlConnection, KatType.Bauteile, 1, -1, -1, -1, -1, "Lager", none)
        CallJob(form, "AddLineKat", dlm.sqlConnection, KatType.Bauteile, 0, -1, -1, -1, -1, "Wellen", none)
        CallJob(form, "AddLineKat", dlm.sqlConnection, KatType.Bauteile, 0, 0, -1, -1, -1, "Vollwelle",
                New String() {"Durchmesser", "Länge", Nothing, Nothing, Nothing, Nothing, "Masse"})
        Assert.Equal({"0|-1|-1|-1|-1|Wellen|||||||", "0|0|-1|-1|-1|Vollwelle|Durchmesser|Länge|||||Masse", "1|-1|-1|-1|-1|Lager|||||||"},
                     Query("SELECT * FROM DLM_Kategorien_Bauteile ORDER BY Kategorie_A, Kategorie_B, Kategorie_C, Kategorie_D, Kategorie_E"))
        dlm.sqlConnection.Close()
    End Sub

End Class
