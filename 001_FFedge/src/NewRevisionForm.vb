''' <summary>
''' Dialog for creating a new revision of a document: it proposes the next revision label and a
''' matching filename from the original's revision and filename. Setting Original stores the
''' original revision and filename in the two checkboxes' Tag properties and loads the revisions
''' already in the database, and every later regeneration reads from these. GenerateRevision derives
''' the label and skips any that already exist, and GenFilename splices it into the name. The
''' text-change handlers keep each checkbox checked exactly while its field still equals the
''' generated value, so editing a field by hand clears the box.
''' </summary>
Friend Class NewRevisionForm
    Inherits CopyFilenameForm

    ''' <summary>
    ''' Revisions already stored for this document and file type; the code compares only row 0
    ''' against candidates, and the second dimension indexes the entries.
    ''' </summary>
    Private aAllRevisions(,) As String
    ''' <summary>
    ''' Separator between base name and revision in filenames; stays "-" unless Solid Edge supplies
    ''' a non-empty value.
    ''' </summary>
    Private SERevDelim As String = "-"

    Public Overrides WriteOnly Property Original() As FFDocument
        Set(ByVal newValue As FFDocument)
            MyBase.Original = newValue
            Dim Dateityp As String

            'Trennzeichen für Dateinamen
            Try
                Dim TempDelim As Object = Nothing
                ' Any failure here is swallowed, leaving the default separator in place.
                newValue.SEDocument.Application.GetGlobalParameter(CType(33, SolidEdgeFramework.ApplicationGlobalConstants), TempDelim)
                If (Not TempDelim Is Nothing) And (TempDelim <> "") Then SERevDelim = TempDelim
            Catch ex As Exception
            End Try

            Me.Text = "Neue Revision erstellen"

            ' The Tags hold the original revision and filename; every regeneration reads them from
            ' here, so they must be set before Load and before any text-change event.
            CheckBoxGenRevision.Tag = newValue.RevBez
            CheckBoxGenFilename.Tag = newValue.Filename

            TextBoxRevText.Text = ""
            tbRevision.Text = ""

            Dateityp = System.IO.Path.GetExtension(newValue.Filename).ToLower()
            ' The extension is lowercased before the lookup, so revisions are matched per document
            ' and lowercase file type.
            aAllRevisions = Data.GetAllRevisionsFromDB(newValue.DokuBez, Dateityp)
        End Set
    End Property

    Public ReadOnly Property Revision() As String
        Get
            Revision = tbRevision.Text
        End Get
    End Property

    Public ReadOnly Property RevText() As String
        Get
            RevText = TextBoxRevText.Text
        End Get
    End Property

    ''' <summary>
    ''' Repeatedly advances the label until it is not in aAllRevisions. For example, original "B"
    ''' with "C" and "D" on record gives "E". Returns Nothing when the label cannot be advanced.
    ''' </summary>
    Private Function GenerateRevision(ByVal OrigRevBez As String) As String
        Dim aRev As String
        Dim aRevFound As Boolean
        Dim aRunCount As Integer
        Dim i As Integer

        aRev = OrigRevBez
        ' Caps the number of advance attempts; once the counter reaches zero the loop stops with
        ' the last candidate.
        aRunCount = 1000 'Infinite loop protection

        Do
            GenerateRevision = GenerateRevisionSimple(aRev)
            If (GenerateRevision Is Nothing) Then Exit Do

            'Sicherstellen, dass unsere Original-Revision nicht bereits existiert
            aRevFound = False

            For i = 0 To aAllRevisions.GetUpperBound(1)
                If GenerateRevision = aAllRevisions(0, i) Then
                    aRev = GenerateRevision
                    aRevFound = True
                    Exit For
                End If
            Next

            If Not aRevFound Or aRunCount = 0 Then
                Exit Do
            End If

            aRunCount -= 1
        Loop

    End Function

    ''' <summary>
    ''' Returns the next label after OrigRevBez, or Nothing for null, empty or unparsable input.
    ''' </summary>
    Private Function GenerateRevisionSimple(ByVal OrigRevBez As String) As String
        Dim aNewRevision As Integer
        Dim i As Integer
        Dim aFmt As String

        If CBool(Not (OrigRevBez Is Nothing) AndAlso OrigRevBez <> "") Then
            Try
                'Try as number
                aNewRevision = CInt(CDbl(OrigRevBez) + 1)

                'The String might have zeros at the beginning of the number.
                'Use format function to fill in zeroes.
                aFmt = ""
                For i = 0 To OrigRevBez.Length - 1
                    aFmt = aFmt & "0"
                Next

                ' A zero mask as long as the input keeps leading zeros: "009" becomes "010"; a
                ' longer result is not truncated, so "99" becomes "100".
                GenerateRevisionSimple = Format(aNewRevision, aFmt)
            Catch ex As Exception
                Try
                    Dim aIndex As Integer = OrigRevBez.Length - 1
                    ' Working copy; wrapped positions are written into it while the scan moves
                    ' left to the next position.
                    Dim aSC As String = New String(OrigRevBez.ToCharArray)

                    'Tries to do the same as one would expect from "next letter":
                    'AA -> AB, AZ -> BA
                    '22 -> 23, 29 -> 30, 99 -> 100, 999 -> 1000
                    Do While aIndex >= 0
                        ' Scans from the rightmost character, carrying like an odometer: "AZ" sets
                        ' Z to A, then A to B, giving "BA".
                        Select Case OrigRevBez(aIndex)

                            ' A space counts as the slot before "a", so it becomes "a" without a
                            ' carry.
                            Case "a"c To "z"c, " "c 'small letters
                                Select Case OrigRevBez(aIndex)
                                    Case "z"c
                                        aSC = ReplaceCharAt(aSC, aIndex, "a"c)
                                    Case " "c
                                        GenerateRevisionSimple = ReplaceCharAt(aSC, aIndex, "a"c)
                                        Exit Function
                                    Case Else
                                        GenerateRevisionSimple = ReplaceCharAt(aSC, aIndex, Chr(AscW(OrigRevBez(aIndex)) + 1))
                                        Exit Function
                                End Select

                            ' An underscore counts as the slot before "A" in the same way.
                            Case "A"c To "Z"c, "_"c 'Capital Letters
                                Select Case OrigRevBez(aIndex)
                                    Case "Z"c
                                        aSC = ReplaceCharAt(aSC, aIndex, "A"c)
                                    Case "_"c
                                        GenerateRevisionSimple = ReplaceCharAt(aSC, aIndex, "A"c)
                                        Exit Function
                                    Case Else
                                        GenerateRevisionSimple = ReplaceCharAt(aSC, aIndex, Chr(AscW(OrigRevBez(aIndex)) + 1))
                                        Exit Function
                                End Select

                            ' Any other character, such as a digit mixed with letters, makes the
                            ' label unparsable.
                            Case Else
                                'failed. do nothing
                                GenerateRevisionSimple = Nothing
                                Exit Do
                        End Select
                        aIndex -= 1
                    Loop
                    ' Reached when every position wrapped (e.g. "ZZ") or on an unparsable
                    ' character; no longer label is built.
                    GenerateRevisionSimple = Nothing
                Catch ex2 As Exception
                    GenerateRevisionSimple = Nothing
                End Try
            End Try
        Else
            GenerateRevisionSimple = Nothing
        End If
    End Function

    ''' <summary>
    ''' P must lie within the string; Substring throws otherwise.
    ''' </summary>
    Friend Function ReplaceCharAt(ByVal S As String, ByVal P As Integer, ByVal C As Char) As String
        Return S.Substring(0, P) & C & S.Substring(P + 1)
    End Function

    ''' <summary>
    ''' Builds the new filename from the original and tbRevision.Text, keeping the extension.
    ''' Returns Nothing if either original is null or the revision is empty.
    ''' </summary>
    Private Function GenFilename(ByVal OrigFilename As String, ByVal OrigRevBez As String) As String
        Dim Extension As String, Basename As String
        Dim LastCharOfBasename As Char

        If CBool(Not (OrigRevBez Is Nothing) AndAlso Not (OrigFilename Is Nothing) AndAlso OrigRevBez <> "") Then
            Extension = System.IO.Path.GetExtension(OrigFilename)
            Basename = System.IO.Path.GetFileNameWithoutExtension(OrigFilename)

            'Check if Original end with orig RevBez.
            If Basename.EndsWith(OrigRevBez) AndAlso Basename.Length > OrigRevBez.Length Then
                ' The character just before the trailing revision decides whether the revision is
                ' a separate suffix.
                LastCharOfBasename = CType(Basename.Substring(Basename.Length - OrigRevBez.Length - 1, 1), Char)

                ' With delimiter "-", "Part-A.par" and revision B gives "Part-B.par". "PartA.par"
                ' has 't' before the A, inside '0'..'z', so it gives "PartA-B.par".
                If (LastCharOfBasename < "0"c) Or (LastCharOfBasename > "z"c) Or (LastCharOfBasename = SERevDelim) Then
                    'If char before Rev is not a number or letter (or delim) then we just drop 
                    'the original RevBez and append the new one
                    Return Basename.Substring(0, Basename.Length - OrigRevBez.Length) & Me.tbRevision.Text & Extension
                Else
                    Return Basename & SERevDelim & Me.tbRevision.Text & Extension
                End If

            Else
                'There is no revision on original filename, so just append new Rev Bez
                Return Basename & SERevDelim & Me.tbRevision.Text & Extension
            End If
        Else
            'No Original Rev no revision in filename
            GenFilename = Nothing
        End If
    End Function

    Private Sub CheckBoxGenRevision_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGenRevision.CheckedChanged
        With Me.CheckBoxGenRevision
            If .Checked Then
                Dim aRev As String
                ' If the label cannot be derived, the box is unchecked again so it never stays
                ' checked without a generated value.
                aRev = GenerateRevision(.Tag)
                If Not (aRev Is Nothing) Then
                    tbRevision.Text = aRev
                Else
                    MsgBox("Das Format der Original-Revision konnte nicht entschlüsselt werden. Die Revision kann nicht automatisch generiert werden.", MsgBoxStyle.Exclamation, "Automatische Revision nicht möglich")
                    .Checked = False
                End If
            End If
        End With
    End Sub

    Private Sub tbRevision_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRevision.TextChanged
        Dim aRev As String
        'Deckt sich das Textfeld mit der Originalrevision?
        aRev = GenerateRevision(Me.CheckBoxGenRevision.Tag)

        If Not (aRev Is Nothing) Then
            CheckBoxGenRevision.Checked = (aRev = tbRevision.Text)
        Else
            CheckBoxGenRevision.Checked = False
        End If

        ' Non-interactive so that typing never triggers message boxes.
        UpdateGeneratedFilename(False)
    End Sub

    Private Sub CheckBoxGenFilename_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxGenFilename.CheckedChanged
        UpdateGeneratedFilename(True)
    End Sub

    ''' <summary>
    ''' Interactive controls only whether the failure message is shown; in both cases the box is
    ''' unchecked when no filename can be built.
    ''' </summary>
    Friend Sub UpdateGeneratedFilename(ByVal Interactive As Boolean)
        With Me.CheckBoxGenFilename
            If .Checked Then
                Dim aFn As String
                aFn = GenFilename(.Tag, Me.CheckBoxGenRevision.Tag)
                If Not (aFn Is Nothing) Then
                    Me.TextBoxFilename.Text = aFn
                Else
                    If Interactive Then MsgBox("Das Format des Original-Dateinamens konnte nicht entschlüsselt werden. Der Dateiname kann nicht automatisch generiert werden.", MsgBoxStyle.Exclamation, "Automatische Revision nicht möglich")
                    .Checked = False
                End If
            End If
        End With

    End Sub

    Private Sub TextBoxFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFilename.TextChanged
        ' Guards against the handler running before the checkbox field is assigned.
        If CheckBoxGenFilename Is Nothing Then Exit Sub

        'Überprüfen, ob Dateinamen zum ursprünglichen passt
        Dim aFn As String
        aFn = GenFilename(CheckBoxGenFilename.Tag, CheckBoxGenRevision.Tag)
        If Not (aFn Is Nothing) Then
            ' Mirrors the revision handler: a hand-edited filename that no longer matches unchecks
            ' the box.
            CheckBoxGenFilename.Checked = (aFn = TextBoxFilename.Text)
        Else
            CheckBoxGenFilename.Checked = False
        End If
    End Sub

    Private Sub NewRevisionForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With CheckBoxGenRevision
            ' Derivation is offered only when the original has a revision.
            .Enabled = (.Tag <> "")
            If .Enabled Then
                .Text = String.Format("von Original-Revision ableiten (Original-Revision: {0})", .Tag)

                'Automatisch Revision vorschlagen
                Dim aRev As String
                aRev = GenerateRevision(CType(.Tag, String))
                If Not (aRev Is Nothing) Then
                    ' Setting the text fires tbRevision_TextChanged, which checks the box and
                    ' refreshes the filename.
                    tbRevision.Text = aRev
                End If
            Else
                .Text = "von Original-Revision ableiten"
            End If
        End With

        Dim aFn As String
        'Automatisch Dateiname erzeugen, Felder aktualisieren
        aFn = GenFilename(CStr(CheckBoxGenFilename.Tag), CType(CheckBoxGenRevision.Tag, String))
        If Not (aFn Is Nothing) Then TextBoxFilename.Text = aFn
    End Sub

End Class
