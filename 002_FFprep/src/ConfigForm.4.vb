Option Explicit On
Imports Microsoft.win32

Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The four permission controls are declared WithEvents, so Handles clauses in this partial
    ''' class attach to them. Assigning a new instance to one of these fields unhooks the old
    ''' control and hooks the new one.
    ''' </summary>
    Private WithEvents PrueferStatus3Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus2Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus1Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus0Perm As AnwenderStatusPerm

    Private WithEvents BtnAbbrechen As System.Windows.Forms.Button
    Private WithEvents BtnOK As System.Windows.Forms.Button
    Private WithEvents BtnEntfernen As System.Windows.Forms.Button
    Private WithEvents BtnHinzufuegen As System.Windows.Forms.Button
    Private WithEvents TBEMail As System.Windows.Forms.TextBox
    Private WithEvents BtnWatchFolderSelect As System.Windows.Forms.Button
    Private WithEvents CBAnwMayKat As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Private WithEvents TBLizenzpfad As System.Windows.Forms.TextBox
    Private WithEvents BtnLizenzpfad As System.Windows.Forms.Button
    Private WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Private WithEvents Sonstiges2 As System.Windows.Forms.TabPage
    Private WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Private WithEvents Label39 As System.Windows.Forms.Label

    Private WithEvents Label38 As System.Windows.Forms.Label

    Private WithEvents Label37 As System.Windows.Forms.Label
    Private WithEvents Label36 As System.Windows.Forms.Label
    Private WithEvents smtpServer As System.Windows.Forms.TextBox
    Private WithEvents EmailAbsender As System.Windows.Forms.TextBox
    Private WithEvents smtpPasswort As System.Windows.Forms.TextBox
    Private WithEvents smtpUser As System.Windows.Forms.TextBox
    Private WithEvents BtnSondertabelle3 As System.Windows.Forms.Button
    Private WithEvents BtnSondertabelle2 As System.Windows.Forms.Button
    Private WithEvents BtnSondertabelle1 As System.Windows.Forms.Button
    Private WithEvents TextBoxAlias As System.Windows.Forms.TextBox
    Private WithEvents Label40 As System.Windows.Forms.Label
    Private WithEvents CBAnwMayUndoFreigabe As System.Windows.Forms.CheckBox
    Private WithEvents CBAnwMayUndoFreigabeAll As System.Windows.Forms.CheckBox
    Private WithEvents CBPruefMayUndoFreigabe As System.Windows.Forms.CheckBox
    Private WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents tbRevBezPostfix As System.Windows.Forms.TextBox
    Private WithEvents tbRevBezPrefix As System.Windows.Forms.TextBox
    Private WithEvents cbUseBenRev As System.Windows.Forms.CheckBox
    Private WithEvents cbNeueRevision As System.Windows.Forms.CheckBox
    Private WithEvents Label42 As System.Windows.Forms.Label
    Private WithEvents tbRevNamePostfix As System.Windows.Forms.TextBox
    Private WithEvents tbRevNamePrefix As System.Windows.Forms.TextBox
    Private WithEvents Label41 As System.Windows.Forms.Label
    Private WithEvents tbRevDatumPostfix As System.Windows.Forms.TextBox
    Private WithEvents tbRevDatumPrefix As System.Windows.Forms.TextBox
    Private WithEvents Label19 As System.Windows.Forms.Label
    Private WithEvents tbRevTextPostfix As System.Windows.Forms.TextBox
    Private WithEvents tbRevTextPrefix As System.Windows.Forms.TextBox
    Private WithEvents Label18 As System.Windows.Forms.Label
    Private WithEvents Label43 As System.Windows.Forms.Label
    Private WithEvents cbUseDateinamenAssi As System.Windows.Forms.CheckBox
    Private WithEvents rbOlderRevisionsShowNormal As System.Windows.Forms.RadioButton
    Private WithEvents rbOlderRevisionsShowDimmed As System.Windows.Forms.RadioButton
    Private WithEvents rbOlderRevisionsHide As System.Windows.Forms.RadioButton
    Private WithEvents Label44 As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal held within Minimum and Maximum, so code that needs a
    ''' whole-number length must convert it.
    ''' </summary>
    Private WithEvents NUPDTextLength As System.Windows.Forms.NumericUpDown
    Private WithEvents ButtonImportUserXLS As System.Windows.Forms.Button
    Private WithEvents cbPflichtfeld As System.Windows.Forms.CheckBox
#End Region

End Class
