' A dialog for assigning a document a category path of up to five levels, chosen from a tree, plus
' two main features (Hauptmerkmal) in combo boxes. Setting KatTable builds the tree recursively
' through AddKats. Setting Document copies the document's categories into the five text boxes,
' looks up the matching tree node and keeps it as OriginalSelection, so KatTable must be set first
' for that lookup to find anything. Selecting a node rewrites the text boxes from its path.
' Closing with OK writes the values back to the document in OnClosing.
#Region " Imports "

Imports System
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Imports FastFinderCommons

#End Region


Friend Class KategorisierungForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MetadatenForm.AssignDBComplete(Me.HauptmerkmalA, "Hauptmerkmal A", True)
        MetadatenForm.AssignDBComplete(Me.HauptmerkmalB, "Hauptmerkmal B", True)

    End Sub

#End Region

#Region " Membervariablen "

    Private sDocument As FFDocument
    ''' <summary>
    ''' Node matched when Document was set, or Nothing if no match was found. OnClosing compares the
    ''' selected node with it by reference to decide whether the category changed.
    ''' </summary>
    Private OriginalSelection As TreeNode

#End Region

#Region " Eigenschaften "

    WriteOnly Property KatTable() As System.Data.DataTable
        Set(ByVal Value As System.Data.DataTable)
            ' Replacing the table discards all existing nodes, including any node already stored
            ' in OriginalSelection.
            Me.trvKat.Nodes.Clear()
            Me.AddKats(Value, Me.trvKat.Nodes)
        End Set
    End Property


    Property Document() As FFDocument
        Get
            Return sDocument
        End Get
        Set(ByVal Value As FFDocument)
            With Me
                .TextBoxA.Text = Value.KategorieA
                .TextBoxB.Text = Value.KategorieB
                .TextBoxC.Text = Value.KategorieC
                .TextBoxD.Text = Value.KategorieD
                .TextBoxE.Text = Value.KategorieE

                ' An empty KategorisiertAm means the document has not been categorized yet, so no
                ' author or date is shown.
                If value.KategorisiertAm = "" Then
                    .LabelHeader.Text = "Wählen Sie die Kategorie aus:"
                Else
                    .LabelHeader.Text = String.Format("Kategorisierung von {0} am {1}:", Value.KategorisiertVon, Value.KategorisiertAm)
                End If

                CType(.HauptmerkmalA, ComboBox).Text = Value.HauptmerkmalA
                CType(.HauptmerkmalB, ComboBox).Text = Value.HauptmerkmalB

                ' Selektierten Eintrag besorgen:' 
                .OriginalSelection = Nothing
                With Me.trvKat
                    Dim node As System.Windows.Forms.TreeNode = Nothing
                    Dim nodeA, nodeB, nodeC, nodeD, nodeE As System.Windows.Forms.TreeNode
                    Dim bFound As Boolean = False

                    ' The lookup descends one tree level for each filled text box, matching node
                    ' text exactly. bFound becomes True once the first empty box is reached after
                    ' all previous levels matched, or when E also matches. Example: A="X", B="Y",
                    ' C="" selects node Y under X. If any filled level has no match, nothing is
                    ' selected. The loops do not stop at a match, so among siblings with equal
                    ' text the last one visited sets node.
                    If Me.TextBoxA.Text <> "" Then
                        For Each nodeA In .Nodes
                            If nodeA.Text = Me.TextBoxA.Text Then
                                node = nodeA
                                If Me.TextBoxB.Text <> "" Then
                                    For Each nodeB In nodeA.Nodes
                                        If nodeB.Text = Me.TextBoxB.Text Then
                                            node = nodeB
                                            If Me.TextBoxC.Text <> "" Then
                                                For Each nodeC In nodeB.Nodes
                                                    If nodeC.Text = Me.TextBoxC.Text Then
                                                        node = nodeC
                                                        If Me.TextBoxD.Text <> "" Then
                                                            For Each nodeD In nodeC.Nodes
                                                                If nodeD.Text = Me.TextBoxD.Text Then
                                                                    node = nodeD
                                                                    If Me.TextBoxE.Text <> "" Then
                                                                        For Each nodeE In nodeD.Nodes
                                                                            If nodeE.Text = Me.TextBoxE.Text Then
                                                                                node = nodeE
                                                                                bFound = True
                                                                            End If
                                                                        Next
                                                                    Else
                                                                        bFound = True
                                                                    End If
                                                                End If
                                                            Next
                                                        Else
                                                            bFound = True
                                                        End If
                                                    End If
                                                Next
                                            Else
                                                bFound = True
                                            End If
                                        End If
                                    Next
                                Else
                                    bFound = True
                                End If
                            End If
                        Next
                    End If

                    ' When nothing is found, OriginalSelection stays Nothing and the tree keeps
                    ' whatever selection it had.
                    If bFound Then
                        Me.OriginalSelection = node
                        .SelectedNode = node
                    End If

                End With

                ' KennungView aktualisieren:' 
                Me.KennungView1.Document = value

                ' Document lokal abspeichern:' 
                sDocument = value

            End With
        End Set
    End Property

#End Region

#Region " Methoden "

    ''' <summary>
    ''' Parts holds the category numbers of the ancestor path, one per level. Rows for the next
    ''' level must equal those numbers in the earlier columns, have a value other than -1 in their
    ''' own column, and have -1 in the following column. Recursion adds one level per call and stops
    ''' at column E.
    ''' </summary>
    Private Sub AddKats(ByVal Kats As System.Data.DataTable, ByVal Nodes As System.Windows.Forms.TreeNodeCollection, Optional ByVal Parts() As Integer = Nothing)
        Dim Rows As System.Data.DataRow()
        Dim Row As System.Data.DataRow
        Dim Node As System.Windows.Forms.TreeNode
        Dim Selection As String = ""
        Dim NewParts() As Integer
        Dim NewChr As String
        Dim NewChr1 As String
        Dim NewChr2 As String
        Dim NullString As String = "-1"

        If Parts Is Nothing Then
            ' An empty array makes the loop skip, so the first call builds the top level from
            ' column A.
            ReDim Parts(-1)
        End If

        NewChr = "A"
        NewChr1 = "B"

        For i As Integer = 0 To Parts.Length - 1
            Selection &= "Kategorie_" & Chr(Asc("A") + i) & " = " & Parts(i).ToString & " AND "
            NewChr = Chr(Asc("A") + i + 1)
            NewChr1 = Chr(Asc("A") + i + 2)
        Next

        ' Column E has no following column, so the "-1" test is dropped there. Example: with
        ' Parts={1,2,3,4}, the filter is "Kategorie_A = 1 AND … Kategorie_D = 4 AND Kategorie_E <>
        ' -1".
        If NewChr1 <> "F" Then
            Selection &= " Kategorie_" & NewChr1 & " = " & NullString & " AND "
        End If
        ' Example: with Parts={3}, the filter is "Kategorie_A = 3 AND  Kategorie_C = -1 AND
        ' Kategorie_B <> -1".
        Selection &= "Kategorie_" & NewChr & " <> " & NullString

        ' The extra last slot receives each row's own number before recursing. The array is shared
        ' across rows, but that slot is overwritten for every row.
        ReDim NewParts(Parts.Length)
        Parts.CopyTo(NewParts, 0)

        If Not Kats Is Nothing Then
            Rows = Kats.Select(Selection)
            For Each Row In Rows
                ' The Bezeichnung text is what the Document setter matches against and what
                ' AfterSelect copies into the text boxes.
                Node = Nodes.Add(Row("Bezeichnung"))

                If NewChr <> "E" Then
                    NewParts(Parts.Length) = Row("Kategorie_" & NewChr)
                    Me.AddKats(Kats, Node.Nodes, NewParts)
                End If
            Next
        End If
    End Sub

#End Region

#Region " 2Do Methoden "

    ''' <summary>
    ''' This handler collects node texts from the selection up to the root, then pads the front with
    ''' empty strings to five entries, so res(4) is always the root. Example: Y under X gives [Y,
    ''' X], padded to ["", "", "", Y, X], which sets A=X, B=Y and C through E empty. With no
    ''' selection, all five boxes are cleared.
    ''' </summary>
    Private Sub trvKat_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvKat.AfterSelect
        Dim n As System.Windows.Forms.TreeNode
        Dim res As New System.Collections.ArrayList
        With Me
            n = .trvKat.SelectedNode
            If Not n Is Nothing Then
                ' Only mouse selection expands the node; the selection made in the Document setter
                ' does not.
                If e.Action = TreeViewAction.ByMouse Then n.Expand()
                While Not n Is Nothing
                    res.Add(n.Text)
                    n = n.Parent
                End While
            End If
            While res.Count < 5
                res.Insert(0, "")
            End While
            .TextBoxA.Text = res(4)
            .TextBoxB.Text = res(3)
            .TextBoxC.Text = res(2)
            .TextBoxD.Text = res(1)
            .TextBoxE.Text = res(0)
        End With
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        ' Document freigeben:
        sDocument = Nothing
    End Sub

    ''' <summary>
    ''' Changes are saved only when the dialog result is OK; any other way of closing leaves the
    ''' document untouched.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Prüfen, ob der Dialog mit OK geschlossen wurde:
        If Me.DialogResult = DialogResult.OK Then
            ' Wurde die Kategorie geändert?
            If Not Me.trvKat.SelectedNode Is Me.OriginalSelection Then
                Me.Document.KategorieA = Me.TextBoxA.Text
                Me.Document.KategorieB = Me.TextBoxB.Text
                Me.Document.KategorieC = Me.TextBoxC.Text
                Me.Document.KategorieD = Me.TextBoxD.Text
                Me.Document.KategorieE = Me.TextBoxE.Text
                ' The timestamp is formatted in the current culture. The Document setter only
                ' tests it for being empty.
                Me.Document.KategorisiertAm = Now.ToString
                Me.Document.KategorisiertVon = System.Environment.UserName
            End If
            ' Hauptmerkmal ungleich dem bisherigen Wert ? Dann abspeichern:
            If Me.Document.HauptmerkmalA <> CType(Me.HauptmerkmalA, ComboBox).Text Then Me.Document.HauptmerkmalA = CType(Me.HauptmerkmalA, ComboBox).Text
            ' The two main features are checked independently of the category, so they can be
            ' saved even when the category is unchanged.
            If Me.Document.HauptmerkmalB <> CType(Me.HauptmerkmalB, ComboBox).Text Then Me.Document.HauptmerkmalB = CType(Me.HauptmerkmalB, ComboBox).Text
        End If
    End Sub

#End Region

End Class
