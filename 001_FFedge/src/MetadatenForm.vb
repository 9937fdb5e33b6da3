' Declares the controls and fields of a Windows Forms dialog: OK and Cancel buttons, a file-open
' dialog, several tab pages with list views, text boxes and combo boxes, a SQL connection field, a
' document holder and a change flag. Every control is a WithEvents field, so handler methods
' attach to it through Handles clauses. Dispose releases the designer component container before
' the base form cleans up.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports FastFinderCommons
Imports FastFinderCommons.DateAndTimeUtilities
Imports FastFinderCommons.FileUtilities
Imports FastFinderCommons.Utilities

Partial Friend Class MetadatenForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' When a new control instance is assigned to a WithEvents field, Visual Basic detaches any
    ''' Handles-clause handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents ButtonOK As System.Windows.Forms.Button
    Private WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonModelToDraft As System.Windows.Forms.Button
    Private WithEvents OpenZusDoku As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents TabPage8 As System.Windows.Forms.TabPage
    Private WithEvents bBenDefCommit As System.Windows.Forms.Button
    Private WithEvents bBenDefRemove As System.Windows.Forms.Button
    Private WithEvents cbBenDefType As System.Windows.Forms.ComboBox
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents Label15 As System.Windows.Forms.Label
    Private WithEvents tbBenDefName As System.Windows.Forms.TextBox
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents cbBenDefValue As AutoCompleteCombobox
    Private WithEvents LVBenDef As System.Windows.Forms.ListView
    Private WithEvents BenDefName As System.Windows.Forms.ColumnHeader
    Private WithEvents BenDefWert As System.Windows.Forms.ColumnHeader
    Private WithEvents Typ As System.Windows.Forms.ColumnHeader
    Private WithEvents TabPage7 As System.Windows.Forms.TabPage
    Private WithEvents BtnOeffnen As System.Windows.Forms.Button
    Private WithEvents BtnEntfernen As System.Windows.Forms.Button
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents lvZusDoku As System.Windows.Forms.ListView
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Private WithEvents Label13 As System.Windows.Forms.Label
    Private WithEvents Label12 As System.Windows.Forms.Label
    Private WithEvents tbHWG As System.Windows.Forms.TextBox
    Private WithEvents tbHWF As System.Windows.Forms.TextBox
    Private WithEvents tbHWE As System.Windows.Forms.TextBox
    Private WithEvents tbHWD As System.Windows.Forms.TextBox
    Private WithEvents tbHWC As System.Windows.Forms.TextBox
    Private WithEvents tbHWB As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader

    Private connection As SqlConnection

    ''' <summary>
    ''' container for SolidEdgeDocument object
    ''' </summary>
    Private sDocument As FFDocument

#Region "BenDef"
    ''' <summary>
    ''' Starts as False in each new form instance and keeps that value until code in the class sets
    ''' it.
    ''' </summary>
    Private BenDefChanged As Boolean
#End Region

    ''' <summary>
    ''' The disposing flag is True only for an explicit Dispose call, and only then is the managed
    ''' component container released. During finalization it is skipped because those objects may
    ''' already have been collected.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        ' The base call runs in both cases, so the form's window handle and its own resources are
        ' freed whichever path is taken.
        MyBase.Dispose(disposing)
    End Sub
End Class
