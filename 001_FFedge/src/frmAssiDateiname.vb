' A dialog that finds a filename not yet recorded in the DLM_SldEdgeDoks table, using one of three
' schemes chosen by radio button: a zero-padded running number inside a From/To range with
' optional prefix and postfix, a date stamp with a three-digit counter, or a minute-precision
' timestamp. Each scheme builds a SQL LIKE pattern, queries the table on the connection given
' through Connection, and on success stores the name in lGenFilename, which callers read through
' GenFilename. Unless DisplayAllPar is on, the running-number and date lookups also require Typ to
' match Erweiterung, while the time lookup matches the name with the extension appended. Digit
' counts, prefix and mode come from Config on load or in AutoGenerateFileName and are written back
' when the dialog closes with OK, so Connection and Erweiterung must be set before any name is
' generated.
Imports System.Data.SqlClient
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports FFedge.Data

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Friend Class frmAssiDateiname

    ''' <summary>
    ''' Result of the last successful generation; it keeps its previous value when a generator
    ''' returns False.
    ''' </summary>
    Private lGenFilename As String
    Private lErweiterung As String = ""
    Private sConnection As SqlConnection
    ''' <summary>
    ''' Ten to the power of (digit count minus one), set in ChangeLfdNr; for 4 digits it is 1000,
    ''' and the range entries and numeric bounds are multiples of it.
    ''' </summary>
    Private ZehnHochAnz As Long = 1

    Public ReadOnly Property GenFilename() As String
        Get
            GenFilename = lGenFilename
        End Get
    End Property

    Public Property Erweiterung() As String
        Get
            Erweiterung = lErweiterung
        End Get
        Set(ByVal Value As String)
            lErweiterung = Value
        End Set
    End Property


    Public Property Connection() As SqlConnection
        Get
            Connection = sConnection
        End Get
        Set(ByVal Value As SqlConnection)
            sConnection = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens the connection if needed and runs the generator for the checked mode; the label is
    ''' only refreshed when that generator returns True, and nothing happens when no mode is
    ''' checked.
    ''' </summary>
    Private Sub DoGenerate_Filename()
        If Connection.State <> ConnectionState.Open Then
            Connection.Open()
        End If
        If rbLfdNr.Checked Then
            If DoGenerateFilenameLfdNr(Connection) Then
                LabelFilename.Text = "Neuer Dateiname: " & lGenFilename
            End If
        ElseIf rbDatum.Checked Then
            If DoGenerateFilenameDatum(Connection) Then
                LabelFilename.Text = "Neuer Dateiname: " & lGenFilename
            End If
        ElseIf rbTime.Checked Then
            If DoGenerateFilenameTime(Connection) Then
                LabelFilename.Text = "Neuer Dateiname: " & lGenFilename
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shortens S1 one character at a time until S2 starts with it, e.g. "0100" and "0199" give
    ''' "01"; returns an empty string when no leading characters match.
    ''' </summary>
    Private Function CommonPrefix(ByVal S1 As String, ByVal S2 As String) As String
        Do While S1 <> ""
            If (S2.StartsWith(S1)) Then
                Return S1
            End If
            S1 = S1.Substring(0, S1.Length - 1)
        Loop
        Return S1
    End Function

    ''' <summary>
    ''' Returns True and sets lGenFilename to one above the highest matching number inside the
    ''' From/To range, or to From when none exists; gaps below that maximum are not reused, and
    ''' matching prefixes and postfixes are added to the dropdowns as a side effect.
    ''' </summary>
    Private Function DoGenerateFilenameLfdNr(ByVal connDLM As SqlClient.SqlConnection) As Boolean
        Dim AnzahlAlleStellen As Integer = Convert.ToInt32(LfdNummerAnzahlStellen.Value)
        Dim AnzahlAnfangsStellen As Integer = Convert.ToInt32(PrefixAnzahlStellen.Value)
        Dim AnzahlEndStellen As Integer = Convert.ToInt32(PostfixAnzahlStellen.Value)
        ' Rejects an inverted range before any query runs and returns focus to the start field.
        If nFrom.Value > nTo.Value Then
            MsgBox("Der Startwert für die laufende Nummer darf nicht größer als der Endwert sein.", vbOKOnly + vbExclamation, "Eingabefehler")
            nFrom.Focus()
            Return False
        End If
        Try
            Dim strFormatString As String = ""
            For AnzahlStellen As Integer = 1 To AnzahlAlleStellen
                strFormatString &= "0"
            Next
            ' The shared leading digits of From and To narrow the query; with 4 digits and range
            ' 100 to 199 this is "01", so only 0100 to 0199 can match.
            Dim CommonFormat As String = CommonPrefix(Format(nFrom.Value, strFormatString), Format(nTo.Value, strFormatString))
            Dim SearchPrefix As String
            ' For -1 ChangePrefix has put "%" into the prefix box, so the pattern starts with a
            ' wildcard for any prefix.
            If (AnzahlAnfangsStellen = -1) Then
                SearchPrefix = Prefix.Text & CommonFormat
            Else
                ' Padding is written back into the box itself; each "_" is a LIKE single-character
                ' wildcard, so unfilled positions match any character.
                Do Until Prefix.Text.Length >= AnzahlAnfangsStellen
                    Prefix.Text = Prefix.Text & "_"
                Loop
                SearchPrefix = Prefix.Text.Substring(0, AnzahlAnfangsStellen) & CommonFormat
            End If
            ' Remaining digit positions become wildcards; prefix "AB" with the example above gives
            ' "AB01__".
            For AnzahlStellen As Integer = 1 To (AnzahlAlleStellen - CommonFormat.Length)
                SearchPrefix &= "_"
            Next
            ' Postfix count -1 allows any tail, 0 adds nothing, and a positive count appends the
            ' padded postfix text.
            If AnzahlEndStellen < 0 Then
                SearchPrefix &= "%"
            ElseIf AnzahlEndStellen > 0 Then
                Do Until Postfix.Text.Length >= AnzahlEndStellen
                    Postfix.Text = Postfix.Text & "_"
                Loop
                SearchPrefix &= Postfix.Text.Substring(0, AnzahlEndStellen)
            End If
            ' A dot plus three wildcards requires exactly a three-character extension, which is
            ' why the splitting below subtracts 4 from the name length.
            SearchPrefix &= ".___"

            Try
                Dim cmdDLM As SqlCommand
                If Config.AsBoolean(ConfigItem.DisplayAllPar, Nothing) Then
                    cmdDLM = New SqlClient.SqlCommand("SELECT DISTINCT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname ORDER BY Dateiname", connDLM)
                    cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = SearchPrefix
                Else
                    cmdDLM = New SqlClient.SqlCommand("SELECT DISTINCT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname AND Typ LIKE @Typ ORDER BY Dateiname", connDLM)
                    cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = SearchPrefix
                    cmdDLM.Parameters.Add("@Typ", SqlDbType.NVarChar).Value = lErweiterung
                End If

                Dim dlmdr As SqlClient.SqlDataReader = cmdDLM.ExecuteReader
                ' Candidate number that only ever grows while rows are read, so the row order does
                ' not change the result.
                Dim AktFilenamenZahl As Long = Convert.ToInt64(nFrom.Value)
                ' Suspends redrawing of both dropdowns while discovered items are added.
                Prefix.BeginUpdate()
                Postfix.BeginUpdate()
                Try
                    Dim NewFilename As String
                    Do While dlmdr.Read()
                        NewFilename = ""
                        ' Each row is parsed separately, so a name too short for the Substring
                        ' calls is reported together with the name and the loop goes on.
                        Try
                            NewFilename = dlmdr("Dateiname").ToString
                            Dim NewPrefix As String
                            Dim NewPrefixZahl As String
                            Dim NewPostfix As String
                            NewPrefix = "" : NewPrefixZahl = "" : NewPostfix = ""
                            ' Fixed-width split, e.g. prefix 2, digits 4, postfix 1 turns
                            ' "AB0105X.abc" into "AB", "0105" and "X"; without a positive postfix
                            ' count the whole tail before the extension becomes the postfix.
                            If AnzahlAnfangsStellen >= 0 Then
                                NewPrefix = NewFilename.Substring(0, AnzahlAnfangsStellen)
                                If AnzahlEndStellen > 0 Then
                                    NewPostfix = NewFilename.Substring(AnzahlAnfangsStellen + AnzahlAlleStellen, AnzahlEndStellen)
                                Else
                                    NewPostfix = NewFilename.Substring(AnzahlAnfangsStellen + AnzahlAlleStellen, NewFilename.Length - AnzahlAnfangsStellen - AnzahlAlleStellen - 4)
                                End If
                                NewPrefixZahl = NewFilename.Substring(AnzahlAnfangsStellen, AnzahlAlleStellen)
                            Else
                                ' With the "%" prefix the number is taken as the digits directly
                                ' before the extension; shorter names yield an empty number, which
                                ' IsNumeric then skips.
                                If Prefix.Text = "%" Then
                                    If NewFilename.Length - 4 >= AnzahlAlleStellen Then
                                        NewPrefix = NewFilename.Substring(0, NewFilename.Length - AnzahlAlleStellen - 4)
                                        NewPrefixZahl = NewFilename.Substring(NewFilename.Length - AnzahlAlleStellen - 4, AnzahlAlleStellen)
                                    Else
                                        NewPrefixZahl = ""
                                    End If
                                Else
                                    ' A literal prefix typed into the box: the number is read
                                    ' right after its text.
                                    NewPrefix = Prefix.Text
                                    NewPrefixZahl = NewFilename.Substring(Prefix.Text.Length, AnzahlAlleStellen)
                                End If
                                ' Whatever lies between the number and the four-character
                                ' extension becomes the postfix, empty when nothing is left.
                                NewPostfix = NewFilename.Substring(NewPrefix.Length + NewPrefixZahl.Length, NewFilename.Length - NewPrefix.Length - NewPrefixZahl.Length - 4)
                            End If

                            ' Non-numeric digit fields are ignored, so they neither advance the
                            ' counter nor fill the dropdowns.
                            If IsNumeric(NewPrefixZahl) Then
                                Dim NeuerFilename As Long = CLng(Val(NewPrefixZahl))
                                ' Every distinct non-empty prefix and postfix found is offered in
                                ' the dropdowns for a later, narrower preview.
                                If Prefix.FindStringExact(NewPrefix) = -1 Then
                                    If NewPrefix <> "" Then
                                        Prefix.Items.Add(NewPrefix)
                                    End If
                                End If
                                If Postfix.FindStringExact(NewPostfix) = -1 Then
                                    If NewPostfix <> "" Then
                                        Postfix.Items.Add(NewPostfix)
                                    End If
                                End If
                                ' Only numbers at or above the current candidate and within the
                                ' range move it: rows 0100, 0101 and 0105 for range 100 to 199 end
                                ' with 106.
                                If (NeuerFilename >= AktFilenamenZahl) AndAlso (NeuerFilename <= nTo.Value) Then
                                    AktFilenamenZahl = NeuerFilename + 1
                                End If
                            End If
                        Catch ex As Exception
                            Utils.ExceptionBox(ex.Message & NewFilename, ex)
                        End Try
                    Loop
                Finally
                    ' The reader is closed before the connection is used again, also when reading
                    ' throws.
                    dlmdr.Close()
                End Try
                Prefix.EndUpdate()
                Postfix.EndUpdate()
                ' Candidate passed the upper bound, e.g. 0199 already exists in range 100 to 199;
                ' no name is produced.
                If AktFilenamenZahl > nTo.Value Then
                    MsgBox("Im gewählten Bereich ist keine laufende Nummer mehr frei.", vbOKOnly + vbExclamation, "Bereich erschöpft")
                    Return False
                End If
                Dim GenPrefix As String = Prefix.Text
                ' "%" placeholders are dropped from the result, so only literal prefix and postfix
                ' text is kept around the padded number, e.g. "AB" & "0106" & "X" & extension.
                If GenPrefix = "%" Then
                    GenPrefix = ""
                End If
                If Postfix.Text = "%" Then
                    lGenFilename = GenPrefix & Format(AktFilenamenZahl, strFormatString) & lErweiterung
                Else
                    lGenFilename = GenPrefix & Format(AktFilenamenZahl, strFormatString) & Postfix.Text & lErweiterung
                End If
                Return True
            Finally
            End Try
        Catch ex As Exception
            Utils.ExceptionBox("Fehler beim Suchen der nächsten laufenden Nummber.", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tries the current date as yyMMdd followed by counter 001, 002 and so on, returning the first
    ''' name no row starts with; if …001 and …002 exist, …003 is chosen.
    ''' </summary>
    Private Function DoGenerateFilenameDatum(ByVal connDLM As SqlClient.SqlConnection) As Boolean
        Dim Zeit As DateTime
        Try
            Zeit = Now
            Dim CompleteYear As String = Zeit.ToString("yy")
            Dim Month As String = Zeit.ToString("MM")
            Dim Day As String = Zeit.ToString("dd")

            Dim i As Integer
            Try
                i = 1
                Do
                    ' Format with "000" pads to three digits but does not truncate, so counter
                    ' 1000 gives a longer name rather than wrapping.
                    Dim NewDateiname As String = CompleteYear & Month & Day & Format(i, "000")
                    Dim cmdDLM As SqlCommand
                    If Config.AsBoolean(ConfigItem.DisplayAllPar, Nothing) Then
                        cmdDLM = New SqlClient.SqlCommand("SELECT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname", connDLM)
                        cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = NewDateiname & ".%"
                    Else
                        cmdDLM = New SqlClient.SqlCommand("SELECT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname AND Typ LIKE @Typ", connDLM)
                        cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = NewDateiname & ".%"
                        cmdDLM.Parameters.Add("@Typ", SqlDbType.NVarChar).Value = lErweiterung
                    End If
                    ' ExecuteScalar returns Nothing when the query yields no row, which marks the
                    ' name as free.
                    If cmdDLM.ExecuteScalar Is Nothing Then
                        lGenFilename = NewDateiname & lErweiterung
                        Return True
                    End If
                    i += 1
                Loop
            Finally
            End Try
        Catch ex As Exception
            Utils.ExceptionBox("Fehler beim Suchen des nächsten Dateinamens.", ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the current time to the minute as the name; if it is taken the user can retry, which
    ''' reads the clock again, or cancel, which returns False.
    ''' </summary>
    Private Function DoGenerateFilenameTime(ByVal connDLM As SqlClient.SqlConnection) As Boolean


        Dim DlmValue As Object
        Dim NewDateiname As String

        Try
            ' The loop is left only through a Return, either a free name or any button other than
            ' Retry.
            Do While 1 > 0
                NewDateiname = Now.ToString("yyMMddHHmm")
                Dim cmdDLM As SqlClient.SqlCommand
                If Config.AsBoolean(ConfigItem.DisplayAllPar, Nothing) Then
                    cmdDLM = New SqlClient.SqlCommand("SELECT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname", connDLM)
                    cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = NewDateiname & ".%"
                Else
                    cmdDLM = New SqlClient.SqlCommand("SELECT Dateiname FROM DLM_SldEdgeDoks WHERE Dateiname LIKE @Dateiname", connDLM)
                    ' Without DisplayAllPar the pattern is the name with the extension appended
                    ' directly, and no Typ condition is added.
                    cmdDLM.Parameters.Add("@Dateiname", SqlDbType.NVarChar).Value = NewDateiname & lErweiterung
                End If
                DlmValue = cmdDLM.ExecuteScalar
                If DlmValue Is Nothing Then
                    lGenFilename = NewDateiname & lErweiterung
                    Return True
                Else
                    Select Case MsgBox(String.Format("Es ist bereits eine Datei mit dem momentanen Datum und Uhrzeit vorhanden (Dateiname: '{0}'). Wiederholen Sie den Vorgang in einer Minute.", DlmValue.ToString), vbRetryCancel, "Dateiname bereits vorhanden")
                        Case MsgBoxResult.Retry
                        Case Else
                            Return False
                    End Select
                End If
            Loop

        Catch ex As Exception
            Utils.ExceptionBox("Fehler beim Überprüfen der Datenbank.", ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Preview searches with the prefix and postfix currently in the boxes.
    ''' </summary>
    Private Sub ButtonVorschau_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonVorschau.Click
        DoGenerate_Filename()
    End Sub

    ''' <summary>
    ''' Replaces the prefix with all underscores so the search covers every prefix of that width and
    ''' fills the dropdown; for counts 0 or -1 the loop does not run and the prefix text becomes
    ''' empty.
    ''' </summary>
    Private Sub ButtonListeErzeugen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonListeErzeugen.Click
        Dim StrPrefix As String = ""
        For AnzahlStellen As Integer = 1 To Convert.ToInt32(PrefixAnzahlStellen.Value)
            StrPrefix &= "_"
        Next
        Prefix.Text = StrPrefix
        DoGenerate_Filename()
    End Sub


    ''' <summary>
    ''' Set while cbRange itself writes From/To so the ValueChanged handlers do not switch the combo
    ''' back to its custom entry.
    ''' </summary>
    Private cbRangeChanging As Boolean = False
    ''' <summary>
    ''' Entry 0 keeps the user's values and only widens both bounds to the full range, entry 1
    ''' selects the full range, and higher entries select one tenth of it.
    ''' </summary>
    Private Sub cbRange_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbRange.SelectedIndexChanged
        Dim index As Integer = CType(sender, ComboBox).SelectedIndex
        cbRangeChanging = True
        If index = 0 Then
            Me.nFrom.Minimum = 0D
            Me.nFrom.Maximum = 10 * Me.ZehnHochAnz - 1
            Me.nTo.Minimum = 0D
            Me.nTo.Maximum = 10 * Me.ZehnHochAnz - 1
            Me.nFrom.Focus()
        ElseIf index = 1 Then
            Me.nFrom.Minimum = 0D
            Me.nFrom.Maximum = 10 * Me.ZehnHochAnz - 1
            Me.nTo.Minimum = 0D
            Me.nTo.Maximum = 10 * Me.ZehnHochAnz - 1
            Me.nFrom.Value = 0D
            Me.nTo.Value = 10 * Me.ZehnHochAnz - 1
        Else
            ' Entry 4 with 4 digits gives index 3 and range 2000 to 2999, i.e. the entry's
            ' position minus 2 times ZehnHochAnz.
            index -= 1
            Me.nFrom.Minimum = (index - 1) * Me.ZehnHochAnz
            Me.nTo.Maximum = index * Me.ZehnHochAnz - 1
            Me.nFrom.Value = (index - 1) * Me.ZehnHochAnz
            Me.nTo.Value = index * Me.ZehnHochAnz - 1
        End If
        cbRangeChanging = False
    End Sub

    ''' <summary>
    ''' Any manual edit of From marks the range as custom; To does the same below.
    ''' </summary>
    Private Sub nFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nFrom.ValueChanged
        If Not cbRangeChanging Then
            Me.cbRange.SelectedIndex = 0
        End If
    End Sub

    Private Sub nTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nTo.ValueChanged
        If Not cbRangeChanging Then
            Me.cbRange.SelectedIndex = 0
        End If
    End Sub

    Private Sub PrefixAnzahlStellen_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrefixAnzahlStellen.ValueChanged
        Change()
    End Sub

    Private Sub LfdNummerAnzahlStellen_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LfdNummerAnzahlStellen.ValueChanged
        Change()
    End Sub

    Private Sub PostfixAnzahlStellen_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PostfixAnzahlStellen.ValueChanged
        Change()
    End Sub

    ''' <summary>
    ''' Runs on any digit-count change; ChangeLfdNr rebuilds the range list and reselects the full
    ''' range.
    ''' </summary>
    Private Sub Change()
        ChangePrefix()
        ChangeLfdNr()
        ChangePostfix()
    End Sub

    Private Sub ChangePrefix()
        If Me.PrefixAnzahlStellen.Value = 0D Then
            Me.PrefixText.Text = "ohne Prefix"
            Me.Prefix.Visible = False
            Me.Prefix.Items.Clear()
            Me.Prefix.Text = ""
        ElseIf Me.PrefixAnzahlStellen.Value = -1D Then
            Me.PrefixText.Text = "mit beliebigem Prefix"
            Me.Prefix.Visible = True
            Me.Prefix.Items.Clear()
            Me.Prefix.Items.Add("%")
            Me.Prefix.SelectedItem = "%"
            ' An arbitrary prefix forces postfix count 0; if that value changes, its ValueChanged
            ' handler calls Change again.
            Me.PostfixAnzahlStellen.Value = 0
        Else
            Me.PrefixText.Text = "mit " & Me.PrefixAnzahlStellen.Value.ToString & " Stellen Prefix:"
            Me.Prefix.Visible = True
            Dim Pre As String = ""
            ' Underscores show the expected width and act as wildcards in the search, and
            ' MaxLength stops longer typed input.
            For n As Integer = 1 To CInt(Me.PrefixAnzahlStellen.Value)
                Pre &= "_"
            Next
            Me.Prefix.MaxLength = CInt(Me.PrefixAnzahlStellen.Value)
            Me.Prefix.Items.Clear()
            Me.Prefix.Items.Add(Pre)
            Me.Prefix.SelectedItem = Pre
        End If
    End Sub

    Private Sub ChangeLfdNr()
        Dim strFormat As String = "0"
        Me.rbLfdNr.Text = "über laufende Nummer Anzahl Stellen : " + Me.LfdNummerAnzahlStellen.Value.ToString
        Me.cbRange.Items.Clear()
        Me.cbRange.Items.Add("Benutzerdefiniert")
        strFormat = "0"
        Me.ZehnHochAnz = 1
        ' Builds a zero format with a thousands separator every three digits and multiplies
        ' ZehnHochAnz by ten per extra digit; 4 digits give "0,000" and 1000.
        For i As Integer = 1 To CInt(Me.LfdNummerAnzahlStellen.Value) - 1
            strFormat = "0" & strFormat
            If ((i + 1) Mod 3 = 0) Then
                strFormat = "," & strFormat
            End If
            Me.ZehnHochAnz = (Me.ZehnHochAnz * 10)
        Next
        Me.cbRange.Items.Add(Format(0, strFormat) & " bis " & Format(10 * Me.ZehnHochAnz - 1, strFormat))
        For j As Integer = 0 To 9
            Me.cbRange.Items.Add(Format(j * Me.ZehnHochAnz, strFormat) & " bis " & Format(((j + 1) * Me.ZehnHochAnz) - 1, strFormat))
        Next
        ' Selecting the full-range entry fires cbRange_SelectedIndexChanged, which sets the
        ' From/To bounds and values.
        Me.cbRange.SelectedIndex = 1
    End Sub

    Private Sub ChangePostfix()
        If Me.PostfixAnzahlStellen.Value = 0D Then
            Me.PostfixText.Text = "ohne Postfix"
            Me.Postfix.Visible = False
            Me.Postfix.Items.Clear()
            Me.Postfix.Text = ""
        ElseIf Me.PostfixAnzahlStellen.Value = -1D Then
            Me.PostfixText.Text = "mit beliebigem Postfix"
            Me.Postfix.Visible = True
            Me.Postfix.Items.Clear()
            Me.Postfix.Items.Add("%")
            Me.Postfix.SelectedItem = "%"
        Else
            ' Mirrors ChangePrefix for the postfix, except that an arbitrary postfix does not
            ' reset the prefix count.
            Me.PostfixText.Text = "mit " & Me.PostfixAnzahlStellen.Value.ToString & " Stellen Postfix:"
            Me.Postfix.Visible = True
            Dim Pre As String = ""
            For n As Integer = 1 To CInt(Me.PostfixAnzahlStellen.Value)
                Pre &= "_"
            Next
            Me.Postfix.MaxLength = CInt(Me.PostfixAnzahlStellen.Value)
            Me.Postfix.Items.Clear()
            Me.Postfix.Items.Add(Pre)
            Me.Postfix.SelectedItem = Pre
        End If
    End Sub

    ''' <summary>
    ''' Settings are saved only when the dialog closes with OK; the running-number settings only
    ''' when the save box is checked, while the other modes always store their mode number.
    ''' </summary>
    Private Sub frmAssiDateiname_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If DialogResult = DialogResult.OK Then
            If rbLfdNr.Checked Then
                If cbDateinamenAssiSaveChanges.Checked Then
                    Config.AsInteger(ConfigItem.LfdNr_Prefix, Nothing) = Convert.ToInt32(PrefixAnzahlStellen.Value)
                    Config.AsInteger(ConfigItem.LfdNr_Anzahl, Nothing) = Convert.ToInt32(LfdNummerAnzahlStellen.Value)
                    Config.AsInteger(ConfigItem.LfdNr_Postfix, Nothing) = Convert.ToInt32(PostfixAnzahlStellen.Value)
                    Config.AsString(ConfigItem.Prefix_Chars, Nothing) = Prefix.Text
                    Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 0
                End If
            ElseIf rbDatum.Checked Then
                Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 1
            ElseIf rbTime.Checked Then
                Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores mode and digit counts from Config and sets the heading to show whether every type
    ''' or only Erweiterung is searched.
    ''' </summary>
    Private Sub frmAssiDateiname_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 0 Then
            Me.rbLfdNr.Checked = True
        ElseIf Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 1 Then
            Me.rbDatum.Checked = True
        ElseIf Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 2 Then
            Me.rbTime.Checked = True
        End If

        cbRange.SelectedIndex = 1

        LabelFilename.Text = ""
        Me.LblÜberschrift.Text = "Freien Dateinamen bestimmen "
        If Config.AsBoolean(ConfigItem.DisplayAllPar, Nothing) Then
            Me.LblÜberschrift.Text &= "über alle *par,*asm,..."
        Else
            Me.LblÜberschrift.Text &= "nur für" & lErweiterung
        End If
        ' Counts are set before the prefix text because their ValueChanged handlers make
        ' ChangePrefix replace the text with underscores.
        Me.PrefixAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Prefix, Nothing)
        Me.LfdNummerAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Anzahl, Nothing)
        Me.PostfixAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Postfix, Nothing)
        If Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 0 Then
            Prefix.Text = Config.AsString(ConfigItem.Prefix_Chars, Nothing)
        End If

        Dim TooltipPrefix As String = "Bei _ als Platzhalter wird über alle Pre/Postfixe gesucht, sonst über den eingegebenen." & vbCr & _
                                      "Nach Erzeugen der Liste stehen die möglichen Pre/Postfixe in der DropDown Liste zur Auswahl." & vbCr & _
                                      "Ein Klicken auf Vorschau sucht nur für dieses Pre/Postfix. % ist Platzhalter für beliebigen Text." & vbCr & _
                                      "Bei Ok wird die Auswahl übernommen."

        ToolTip1.SetToolTip(Prefix, TooltipPrefix)
        ' Delays are in milliseconds, keeping the long tooltip open for a good while.
        ToolTip1.AutoPopDelay = 100000
        ToolTip1.InitialDelay = 100
        ToolTip1.ReshowDelay = 100
    End Sub

    ''' <summary>
    ''' Same configuration loading as on Load, followed at once by generation, so a caller can get
    ''' GenFilename without user input once Connection and Erweiterung are set.
    ''' </summary>
    Friend Sub AutoGenerateFileName()
        Me.PrefixAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Prefix, Nothing)
        Me.LfdNummerAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Anzahl, Nothing)
        Me.PostfixAnzahlStellen.Value = Config.AsInteger(ConfigItem.LfdNr_Postfix, Nothing)
        If Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 0 Then
            Prefix.Text = Config.AsString(ConfigItem.Prefix_Chars, Nothing)
            Me.rbLfdNr.Checked = True
        ElseIf Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 1 Then
            Me.rbDatum.Checked = True
        ElseIf Config.AsInteger(ConfigItem.FileNameMode, Nothing) = 2 Then
            Me.rbTime.Checked = True
        End If
        DoGenerate_Filename()
    End Sub
End Class
