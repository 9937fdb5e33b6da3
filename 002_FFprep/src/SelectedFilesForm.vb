' Shows a list of chosen files in a modal dialog where the user can remove entries before
' continuing. Execute fills the list with paths relative to a base folder and shows the dialog. It
' then writes the remaining full paths back into the caller's ArrayList. The Remove button works
' on the current selection, and Ctrl+A selects every row. The dialog result is not checked, so the
' list is always written back.
Option Strict On
Imports System.ComponentModel
Imports System.IO

Public Class SelectedFilesForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Files is both input and output: after the dialog closes, it holds only the entries the user
    ''' left in the list.
    ''' </summary>
    Overridable Sub Execute(ByVal Files As ArrayList, ByVal BasePath As String)
        Button1.Enabled = False

        If BasePath = "" Then
            Label1.Visible = False
        Else
            Label1.Text = String.Format(Label1.Text, BasePath)
        End If
        If Not BasePath.EndsWith(Path.DirectorySeparatorChar) Then
            BasePath += Path.DirectorySeparatorChar
        End If

        With ListView1
            .BeginUpdate()
            .Items.Clear()

            Dim aFilename As String
            For Each aFilename In Files
                Dim aFile As String = aFilename
                If aFile.StartsWith(BasePath) Then
                    aFile = aFile.Substring(BasePath.Length)
                End If
                Dim itm As ListViewItem = .Items.Add(aFile)
                ' The Tag keeps the original full path, since the display text may have had the
                ' base folder stripped.
                itm.Tag = aFilename

                Select Case Path.GetExtension(aFilename).ToLower
                    Case ".dft"
                        itm.ImageIndex = 2
                    Case ".asm", ".pwd"
                        itm.ImageIndex = 1
                    Case ".par", ".psm"
                        itm.ImageIndex = 0
                End Select
            Next

            ' -1 sizes the column to its longest item; -2 sizes it to the header when the list is
            ' empty.
            If Files.Count > 0 Then
                .Columns(0).Width = -1
            Else
                .Columns(0).Width = -2
            End If

            .EndUpdate()

            ShowDialog()

            ' The caller's list is rebuilt from the rows that survive, in list order, however the
            ' dialog was closed.
            Files.Clear()
            Dim Item As ListViewItem
            For Each Item In .Items
                Files.Add(Item.Tag)
            Next
        End With
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Removing is allowed only while at least one row is selected, which matches the disabled
        ' state set in Execute.
        Button1.Enabled = (ListView1.SelectedIndices.Count > 0)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim I As ListViewItem
        For Each I In ListView1.SelectedItems
            I.Remove()
        Next
    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        ' Only Ctrl alone with A triggers this, because Modifiers must equal Control exactly, so
        ' Ctrl+Shift+A does nothing.
        If e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.A Then
            Dim I As ListViewItem
            For Each I In ListView1.Items
                I.Selected = True
            Next
        End If
    End Sub


End Class
