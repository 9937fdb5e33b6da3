' Lists files that failed an earlier step in a modal dialog and reports back which of them the
' caller should act on. Execute fills the list view with each file's path, shown relative to a
' base folder, an icon chosen by extension and its error message. It then shows the dialog. The
' outcome is handed back in two ways, depending on whether the dialog closes with OK.
Option Strict On
Imports System.ComponentModel
Imports System.IO

Public Class SelectedFilesErrorsForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Overridable Function Execute(ByVal ErrorFiles As ArrayList, ByVal BasePath As String) As ArrayList
        Button1.Enabled = False

        If BasePath = "" Then
            Label1.Visible = False
        Else
            ' Label1's designer text serves as a format template, and BasePath fills its
            ' placeholder.
            Label1.Text = String.Format(Label1.Text, BasePath)
        End If
        ' Ending the base with a separator makes the prefix strip drop it as well: base C:\Parts
        ' matches C:\Parts\a.par and shows a.par.
        If Not BasePath.EndsWith(Path.DirectorySeparatorChar) Then
            BasePath += Path.DirectorySeparatorChar
        End If

        With ListView1
            .BeginUpdate()
            .Items.Clear()

            Dim ErrorFile As AddToDBForm.FileError
            For Each ErrorFile In ErrorFiles
                Dim aFile As String = ErrorFile.Filename
                If aFile.StartsWith(BasePath) Then
                    aFile = aFile.Substring(BasePath.Length)
                End If
                Dim itm As ListViewItem = .Items.Add(aFile)
                ' The whole FileError is kept in the Tag, so results use the full path rather than
                ' the shortened display text.
                itm.Tag = ErrorFile

                ' Drawings, assemblies and parts get icons 2, 1 and 0; any other extension keeps
                ' the item's default image.
                Select Case Path.GetExtension(ErrorFile.Filename).ToLower
                    Case ".dft"
                        itm.ImageIndex = 2
                    Case ".asm", ".pwd"
                        itm.ImageIndex = 1
                    Case ".par", ".psm"
                        itm.ImageIndex = 0
                End Select

                itm.SubItems.Add(ErrorFile.Message)
            Next

            ' Width -1 fits the longest entry; -2 fits the header, used when there are no rows to
            ' measure.
            If ErrorFiles.Count > 0 Then
                .Columns(0).Width = -1
                .Columns(1).Width = -1
            Else
                .Columns(0).Width = -2
                .Columns(1).Width = -2
            End If

            .EndUpdate()

            ' On OK, ErrorFiles is emptied and the full filenames of the rows still listed come
            ' back as a new list.
            If ShowDialog() = DialogResult.OK Then
                ErrorFiles.Clear()
                Dim RetList As New ArrayList
                Dim item As ListViewItem
                For Each item In .Items
                    RetList.Add(CType(item.Tag, AddToDBForm.FileError).Filename)
                Next
                Return RetList
            Else
                ' On any other result, ErrorFiles is refilled in place with the FileError objects
                ' still listed, and Nothing signals that no retry was requested.
                ErrorFiles.Clear()
                Dim item As ListViewItem
                For Each item In .Items
                    ErrorFiles.Add(item.Tag)
                Next
                Return Nothing
            End If
        End With
    End Function

    Property ShowRetryButton() As Boolean
        Get
            Return Button2.Visible
        End Get
        Set(ByVal Value As Boolean)
            Button2.Visible = Value
        End Set
    End Property


End Class
