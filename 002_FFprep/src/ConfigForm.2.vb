Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing.Color
Imports FFCommons.Utilities
Imports FFCommons.StartVariables
Imports FFCommons.Dateioperationen
Imports FFCommons.ConstStrings
Imports FFCommons.NamespaceNames
Imports rmDbs

Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so a single list serves every ConfigForm instance rather than one per window.
    ''' </summary>
    Private Shared __ENCList As New ArrayList

#Region "Vom Windwos-Formularspracheditor generierter Code "

    ''' <summary>
    ''' Only an explicit Dispose releases the designer container. When called from finalization
    ''' (disposing False), just the base class runs, because other managed objects may already be
    ''' finalized.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing when the form holds no container-managed component, so it
            ' must be checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Called whatever disposing is, so the base form always frees its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Controls are declared WithEvents so Handles clauses can bind to them. Assigning another
    ''' control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents Panel2 As System.Windows.Forms.Panel
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents ListView1 As System.Windows.Forms.ListView
    Private WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents Panel5 As System.Windows.Forms.Panel
    Private WithEvents Panel6 As System.Windows.Forms.Panel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents GroupBoxViewer As System.Windows.Forms.GroupBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents TextBoxUsername As System.Windows.Forms.TextBox
    Private WithEvents LabelNoSelection As System.Windows.Forms.Label
    Private WithEvents ComboBoxGroup As System.Windows.Forms.ComboBox
    Private WithEvents PanelPages As System.Windows.Forms.Panel
    Private WithEvents PanelSelection As System.Windows.Forms.Panel
    Private WithEvents GroupBoxSysAdmin As System.Windows.Forms.GroupBox
    Private WithEvents GroupBoxPruefer As System.Windows.Forms.GroupBox
    Private WithEvents GroupBoxAnwender As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents CBStandardBeibehalten As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents GroupBoxBenutzerBetrachterOptionen As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Six viewer checkboxes, each declared next to its own StatusLabel, one per document state a
    ''' user may be allowed to view.
    ''' </summary>
    Private WithEvents CheckBoxViewerStatus1 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel1 As FastFinderCommons.StatusLabel
    Private WithEvents CheckBoxViewerStatus2 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel2 As FastFinderCommons.StatusLabel
    Private WithEvents CheckBoxViewerStatus3 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel3 As FastFinderCommons.StatusLabel
    Private WithEvents CheckBoxViewerStatus4 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel4 As FastFinderCommons.StatusLabel
    Private WithEvents CheckBoxViewerStatus5 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel5 As FastFinderCommons.StatusLabel
    Private WithEvents CheckBoxViewerStatus6 As System.Windows.Forms.CheckBox
    Private WithEvents StatusLabel6 As FastFinderCommons.StatusLabel
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents Label12 As System.Windows.Forms.Label
    Private WithEvents TabControl1 As System.Windows.Forms.TabControl
    Private WithEvents Benutzer As System.Windows.Forms.TabPage
    Private WithEvents Splitter1 As System.Windows.Forms.Splitter
    Private WithEvents Bezeichnungen As System.Windows.Forms.TabPage
    Private WithEvents Sondertabellen As System.Windows.Forms.TabPage
    Private WithEvents Auswahllisten As System.Windows.Forms.TabPage
    Private WithEvents Sonstiges As System.Windows.Forms.TabPage
    Private WithEvents StatusLabel8 As FastFinderCommons.StatusLabel
    Private WithEvents GroupBoxBezeichnungenStatus As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The state name boxes are numbered from 0 while the viewer checkboxes above start at 1.
    ''' Account for that offset when relating one set to the other.
    ''' </summary>
    Private WithEvents TextBoxStatus0 As System.Windows.Forms.TextBox
    Private WithEvents TextBoxStatus1 As System.Windows.Forms.TextBox
    Private WithEvents StatusLabel7 As FastFinderCommons.StatusLabel
    Private WithEvents TextBoxStatus2 As System.Windows.Forms.TextBox
    Private WithEvents StatusLabel9 As FastFinderCommons.StatusLabel
    Private WithEvents TextBoxStatus3 As System.Windows.Forms.TextBox
    Private WithEvents StatusLabel10 As FastFinderCommons.StatusLabel
    Private WithEvents TextBoxStatus4 As System.Windows.Forms.TextBox
    Private WithEvents StatusLabel11 As FastFinderCommons.StatusLabel
    Private WithEvents TextBoxStatus5 As System.Windows.Forms.TextBox
    Private WithEvents StatusLabel12 As FastFinderCommons.StatusLabel
    Private WithEvents Label13 As System.Windows.Forms.Label
    Private WithEvents TextBoxDokuBez As System.Windows.Forms.TextBox
    Private WithEvents TextBoxArtikelNr As System.Windows.Forms.TextBox
    Private WithEvents Label14 As System.Windows.Forms.Label
    Private WithEvents TextBoxBenennung1 As System.Windows.Forms.TextBox
    Private WithEvents Label15 As System.Windows.Forms.Label
    Private WithEvents GroupBoxBezeichnungenEigenschaften As System.Windows.Forms.GroupBox

#End Region


End Class
