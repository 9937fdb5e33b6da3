Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

#Region "Eigene Klassen und zugehörige Member"
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these fields, and reassigning a field moves those
    ''' handlers to the new control. Dropping WithEvents breaks every Handles clause that names the
    ''' field.
    ''' </summary>
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents TextBoxBenennung2 As System.Windows.Forms.TextBox
    Private WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents TextBoxBenennung3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each special table has a name box, a path box and a check box. The controls in all three
    ''' groups share the group's number.
    ''' </summary>
    Private WithEvents GroupBoxSondertabelle1 As System.Windows.Forms.GroupBox
    Private WithEvents Label21 As System.Windows.Forms.Label
    Private WithEvents Label22 As System.Windows.Forms.Label
    Private WithEvents TextBoxSpecial1Name As System.Windows.Forms.TextBox
    Private WithEvents TextBoxSpecial1Path As System.Windows.Forms.TextBox
    Private WithEvents CheckBoxSpecial1 As System.Windows.Forms.CheckBox
    Private WithEvents GroupBoxSondertabelle2 As System.Windows.Forms.GroupBox
    Private WithEvents TextBoxSpecial2Path As System.Windows.Forms.TextBox
    Private WithEvents TextBoxSpecial2Name As System.Windows.Forms.TextBox
    Private WithEvents Label23 As System.Windows.Forms.Label
    Private WithEvents Label24 As System.Windows.Forms.Label
    Private WithEvents CheckBoxSpecial2 As System.Windows.Forms.CheckBox
    Private WithEvents GroupBoxSondertabelle3 As System.Windows.Forms.GroupBox
    Private WithEvents TextBoxSpecial3Path As System.Windows.Forms.TextBox
    Private WithEvents TextBoxSpecial3Name As System.Windows.Forms.TextBox
    Private WithEvents Label25 As System.Windows.Forms.Label
    Private WithEvents Label26 As System.Windows.Forms.Label
    Private WithEvents CheckBoxSpecial3 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Keywords and materials both use StringListEditControl, so a change to that control affects
    ''' both lists.
    ''' </summary>
    Private WithEvents SchluesselwoerterList As StringListEditControl
    Private WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Private WithEvents MaterialList As StringListEditControl
    Private WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Private WithEvents TextBoxWatchFolder As System.Windows.Forms.TextBox
    Private WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Private WithEvents StatusLabel19 As FastFinderCommons.StatusLabel
    Private WithEvents StatusLabel20 As FastFinderCommons.StatusLabel
    Private WithEvents StatusLabel21 As FastFinderCommons.StatusLabel
    Private WithEvents StatusLabel22 As FastFinderCommons.StatusLabel
    Private WithEvents StatusLabel23 As FastFinderCommons.StatusLabel
    Private WithEvents StatusLabel24 As FastFinderCommons.StatusLabel
    Private WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Private WithEvents cbDraftAutomatischAktualisieren As System.Windows.Forms.CheckBox
    Private WithEvents cbDateinamenAssiUeberAlleTypen As System.Windows.Forms.CheckBox
    Private WithEvents Label20 As System.Windows.Forms.Label
    Private WithEvents TextBoxKategorie As System.Windows.Forms.TextBox
    Private WithEvents TextBoxFirma As System.Windows.Forms.TextBox
    Private WithEvents TextBoxThema As System.Windows.Forms.TextBox
    Private WithEvents TextBoxProjekt As System.Windows.Forms.TextBox
    Private WithEvents TextBoxKommentar As System.Windows.Forms.TextBox
    Private WithEvents TextBoxManager As System.Windows.Forms.TextBox
    Private WithEvents TextBoxTitel As System.Windows.Forms.TextBox
    Private WithEvents TextBoxMaterial As System.Windows.Forms.TextBox
    Private WithEvents Label35 As System.Windows.Forms.Label
    Private WithEvents CBAnwKatALL As System.Windows.Forms.CheckBox
    Private WithEvents CBPruefMayKat As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The number in each name is the status that the user-permission control belongs to, from 0 to
    ''' 5. Declaration order has no effect at run time.
    ''' </summary>
    Private WithEvents AnwenderStatus0Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus1Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus5Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus4Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus3Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus2Perm As AnwenderStatusPerm
    ''' <summary>
    ''' Reviewer permissions use the same AnwenderStatusPerm control type as user permissions. Only
    ''' statuses 5 and 4 have reviewer fields here.
    ''' </summary>
    Private WithEvents PrueferStatus5Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus4Perm As AnwenderStatusPerm
#End Region

End Class
