' Lets a user choose, for each linked document, one revision file, either from those a database
' query finds or from a file the user browses to. FindRevisions reads the revision label and file
' path for a document label and type from the database. SelRevisionsForm.Links builds one
' SelRevisionControl per Link, fills it with the sorted revisions and preselects the one whose
' file matches the current link. Afterwards SelectedLinks collects the checked controls and writes
' each chosen file path back into its Link.
Imports FFedge.SelRevisionControl
Imports FastFinderCommons

Partial Public Class SelRevisionControl

    ''' <summary>
    ''' Pairs a revision label with a full file path. ToString supplies the combo box text, so only
    ''' the file name part of the path is shown, e.g. "3 (part.par)".
    ''' </summary>
    Public Class Revision
        Public RevBez As String
        Public Filename As String

        Public Sub New(ByVal RevBez As String, ByVal Filename As String)
            Me.RevBez = RevBez
            Me.Filename = Filename
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("{0} ({1})", RevBez, System.IO.Path.GetFileName(Filename))
        End Function
    End Class

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property DokuBez() As String
        Get
            Return CheckBox1.Text
        End Get
        Set(ByVal Value As String)
            CheckBox1.Text = Value
        End Set
    End Property

    Public Property InitialDirectory() As String
        Get
            Return OpenFileDialog1.InitialDirectory
        End Get
        Set(ByVal Value As String)
            OpenFileDialog1.InitialDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' True while the item list is being refilled, so the resulting selection changes do not tick
    ''' the check box as user picks would.
    ''' </summary>
    Private DuringSet As Boolean = False

    Public WriteOnly Property Revisions() As Revision()
        Set(ByVal Values As Revision())
            DuringSet = True
            ' Array.Sort reorders the caller's array in place. Turning Sorted off keeps the combo
            ' in comparer order rather than re-sorting by display text.
            Array.Sort(Values, New RevisionComparer)
            ComboBox1.Sorted = False
            With ComboBox1.Items
                .Clear()
                For Each r As Revision In Values
                    .Add(r)
                Next
            End With
            DuringSet = False
        End Set
    End Property

    Public Property SelectedRevision() As Revision
        Get
            If ComboBox1.SelectedIndex >= 0 Then
                Return ComboBox1.Items(ComboBox1.SelectedIndex)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Revision)
            ComboBox1.SelectedItem = Value
            ' Colours the control when the selection is not the last, highest-sorted item. With 3
            ' items and index 1, 2 > 1 marks it. A value not in the list leaves index -1, which
            ' also marks it whenever any items exist.
            If (ComboBox1.Items.Count - 1) > ComboBox1.SelectedIndex Then
                Me.BackColor = Color.LightSalmon
            End If
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return CheckBox1.Checked
        End Get
        Set(ByVal Value As Boolean)
            CheckBox1.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Any selection change outside the Revisions setter counts as the user choosing that revision,
    ''' so the row is ticked for inclusion.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Not DuringSet Then
            CheckBox1.Checked = True
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        OpenFileDialog1.Filter = "Baugruppen - Dateien (*.asm)|*.asm|Volumenkörper - Dateien (*.par)|*.par|Blechteil - Dateien (*.psm)|*.psm|Schweissteil - Dateien (*.pwd)|*.pwd|Solid Edge - Dateien (*.asm; *.par; *.psm; *.pwd)|*.asm; *.par; *.psm; *.pwd|Alle Dateien (*.*)|*.*"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' A browsed file gets an empty label and is appended after the sorted items. Selecting
            ' it also ticks the row through the selection handler.
            Dim i As Integer = ComboBox1.Items.Add(New Revision("", OpenFileDialog1.FileName))
            ComboBox1.SelectedIndex = i
            Me.Checked = True
        End If
    End Sub
End Class

Friend Class RevisionComparer
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Members are late-bound on Object, so both arguments must be Revision-like objects with a
    ''' RevBez. When both labels parse as integers they compare numerically ("2" before "10").
    ''' Otherwise they compare as strings, e.g. "A" against "10". Because And does not
    ''' short-circuit, both TryParse calls always run.
    ''' </summary>
    Public Function Compare(ByVal sX As Object, ByVal sY As Object) As Integer Implements IComparer.Compare
        Dim numX As Integer
        Dim numY As Integer
        If Int32.TryParse(sX.RevBez, numX) And Int32.TryParse(sY.RevBez, numY) Then
            Return numX.CompareTo(numY)
        Else
            Return sX.RevBez.CompareTo(sY.RevBez)
        End If
    End Function

End Class

Partial Public Class SelRevisionsForm

    ''' <summary>
    ''' Carries one document link into the form. SelectedLink stays empty until SelectedLinks fills
    ''' it from the user's choice.
    ''' </summary>
    Public Class Link
        Public DokuBez As String
        Public Revisions As SelRevisionControl.Revision()
        Public CurrentLink As String
        Public Occurrence As Object
        Public SelectedLink As String

        Public Sub New(ByVal CurrentLink As String, ByVal DokuBez As String, ByVal Revisions As SelRevisionControl.Revision(), ByVal Occurrence As Object)
            Me.DokuBez = DokuBez
            Me.Revisions = Revisions
            Me.CurrentLink = CurrentLink
            Me.Occurrence = Occurrence
        End Sub
    End Class

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _InitialDirectory As String
    Public Property InitialDirectory() As String
        Get
            Return _InitialDirectory
        End Get
        Set(ByVal Value As String)
            _InitialDirectory = Value
        End Set
    End Property

    Public WriteOnly Property Links() As Link()
        Set(ByVal values As Link())
            With Panel1
                .SuspendLayout()
                .Controls.Clear()
                For Each lnk As Link In values
                    Dim s As New SelRevisionControl()
                    s.DokuBez = lnk.DokuBez
                    s.Revisions = lnk.Revisions
                    s.InitialDirectory = _InitialDirectory
                    ' If several revisions match the current link, the last match stays selected.
                    ' If none match, nothing is selected and the control is not coloured.
                    For Each r As Revision In lnk.Revisions
                        If r.Filename = lnk.CurrentLink Then
                            s.SelectedRevision = r
                        End If
                    Next

                    ' Must follow the selection above, because setting SelectedRevision fires the
                    ' selection handler, which ticks the box. This untick leaves every row
                    ' unchecked until the user acts.
                    s.Checked = False
                    s.Tag = lnk
                    s.Dock = DockStyle.Top
                    .Controls.Add(s)
                    ' Each new control goes to the front of the z-order, so top docking stacks the
                    ' rows in the same order as the array.
                    s.BringToFront()
                Next
                .ResumeLayout()
            End With
        End Set
    End Property

    Public ReadOnly Property SelectedLinks() As Link()
        Get
            Dim result As New ArrayList
            For Each s As SelRevisionControl In Panel1.Controls
                ' Rows that are ticked but have no selected revision are skipped.
                If s.Checked AndAlso s.SelectedRevision IsNot Nothing Then
                    Dim l As Link = s.Tag
                    ' The Link stored in Tag is the same object passed to Links, so the caller's
                    ' instance is updated too.
                    l.SelectedLink = s.SelectedRevision.Filename
                    result.Add(l)
                End If
            Next
            Return result.ToArray(GetType(Link))
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing rather than an empty array when the availability check fails, so callers
    ''' must test for Nothing.
    ''' </summary>
    Public Shared Function FindRevisions(ByVal DokuBez As String, ByVal Typ As String) As Revision()
        If IsDataAvailable(True) Then
            Dim Conn As SqlClient.SqlConnection = Connection
            With Conn
                Dim oC As ConnectionState = .State
                ' The connection is opened only if needed. The Finally below closes it only if it
                ' started out Closed, leaving any other prior state as it was.
                If oC <> ConnectionState.Open Then
                    .Open()
                End If
                Try
                    Dim Command As New SqlClient.SqlCommand("SELECT RevBez, filename FROM DLM_SldEdgeDoks WHERE DokuBez = @DokuBez AND (NOT DokuBez LIKE '') AND Typ = @Typ", Conn)
                    Command.Parameters.Add("@DokuBez", SqlDbType.NVarChar).Value = DokuBez
                    Command.Parameters.Add("@Typ", SqlDbType.NVarChar).Value = Typ
                    Dim Reader As System.Data.SqlClient.SqlDataReader = Command.ExecuteReader
                    Dim result As New ArrayList
                    Try
                        While Reader.Read
                            result.Add(New Revision(Reader.Item("RevBez"), Reader.Item("filename")))
                        End While
                    Catch ex As Exception
                        Diagnostics.Debug.WriteLine(ex.ToString)
                        Throw
                    Finally
                        Reader.Close()
                    End Try

                    Return result.ToArray(GetType(Revision))
                Finally
                    If oC = ConnectionState.Closed Then
                        .Close()
                    End If
                End Try

            End With
        Else
            Return Nothing
        End If
    End Function

End Class
