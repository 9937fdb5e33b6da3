' Lets an administrator edit a working copy of the stored configuration and then write it back.
' Execute loads TempConfig from the database, fills the user list and binds the global settings to
' their controls, then shows the form modally. Each binding stores its ConfigItem in the control's
' Tag, and one shared handler per control type writes changes back for GlobalUser; DuringInit
' keeps these handlers from writing while the initial values are set. Selecting a user row
' refreshes the detail panel and checks the row counts against the licence limits. On OK, each
' login queued in UpdateDatabaseUsers is reconciled with SQL Server through SQL-DMO, and then the
' configuration is saved.
Option Explicit On
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing.Color
Imports FFCommons.Utilities
Imports FFCommons.StartVariables
Imports FFCommons.Dateioperationen
Imports FFCommons.ConstStrings
Imports FFCommons.NamespaceNames
Imports rmDbs
Imports System.Data.SqlClient
Imports SortOrder = System.Windows.Forms.SortOrder
Imports FastFinderCommons.Utils
Imports SldWorks = SolidEdgeFramework
Imports SqlWorks = SQLDMO

''' <summary>In dieser Form werden alle Benutzereinstellungen unterteilt nach Kategorien vorgenommen.</summary>
Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxDateinamensAssistet As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents ShowPassword As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Bold version of the list font, built in the constructor once ListView1 exists;
    ''' SetDefaultUserItem uses it to mark the four "Standard" rows.
    ''' </summary>
    Private DefaultUserFont As Font


    ''' <summary>
    ''' Created at run time by BetrachterStatusLabels, one label for each status 0 to 5. Their
    ''' Config is set to TempConfig in Execute once loading has finished.
    ''' </summary>
    Friend WithEvents lbb1, lbb2, lbb3, lbb4, lbb5, lbb6 As StatusLabel
    ''' <summary>
    ''' Held only while Execute runs; Execute sets it back to Nothing before returning.
    ''' </summary>
    Private DLM As FastFinderCommons.DLM


    Private Shared __ENCList As New ArrayList

#Region "Vom Windwos-Formularspracheditor generierter Code "

    ''' <summary>
    ''' Disposes the designer's component container only when called with disposing True, and then
    ''' always lets the base form release its own resources.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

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
    ''' The viewer check boxes are offset by one: CheckBoxViewerStatusN shows MayViewStatus(N-1), so
    ''' boxes 1 to 6 cover statuses 0 to 5.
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
    ''' TextBoxStatus0 to TextBoxStatus5 are bound in Execute to Status0Text to Status5Text, so each
    ''' status description is edited directly in the global configuration.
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



#Region "Eigene Klassen und zugehörige Member"
    Private WithEvents Label16 As System.Windows.Forms.Label
    Private WithEvents TextBoxBenennung2 As System.Windows.Forms.TextBox
    Private WithEvents Label17 As System.Windows.Forms.Label
    Private WithEvents TextBoxBenennung3 As System.Windows.Forms.TextBox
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
    ''' Bound in Execute to the global KeywordsList; MaterialList below is bound to the global
    ''' MaterialList. In both, every change replaces the whole stored array.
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
    ''' There are six of these for each group, one per status 0 to 5. ListView1_SelectedIndexChanged
    ''' sets their Permission from MayDeleteStatus(n), and Execute gives each StatusLabel2 the
    ''' working configuration.
    ''' </summary>
    Private WithEvents AnwenderStatus0Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus1Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus5Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus4Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus3Perm As AnwenderStatusPerm
    Private WithEvents AnwenderStatus2Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus5Perm As AnwenderStatusPerm
    Private WithEvents PrueferStatus4Perm As AnwenderStatusPerm
#End Region



#Region " Windows Form Designer generated code "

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
    ''' <summary>
    ''' These three buttons share RevisionShowOldRevisions and stand for 0 (hide), 1 (dimmed) and 2
    ''' (normal); see AssignRadioButton.
    ''' </summary>
    Private WithEvents rbOlderRevisionsShowNormal As System.Windows.Forms.RadioButton
    Private WithEvents rbOlderRevisionsShowDimmed As System.Windows.Forms.RadioButton
    Private WithEvents rbOlderRevisionsHide As System.Windows.Forms.RadioButton
    Private WithEvents Label44 As System.Windows.Forms.Label
    Private WithEvents NUPDTextLength As System.Windows.Forms.NumericUpDown
    Private WithEvents ButtonImportUserXLS As System.Windows.Forms.Button
    Private WithEvents cbPflichtfeld As System.Windows.Forms.CheckBox
#End Region



    ''' <summary>
    ''' Working copy of the whole configuration. Every control edit goes here, and nothing reaches
    ''' the database until TempConfig.Save runs after the dialog closes with OK.
    ''' </summary>
    Private WithEvents TempConfig As New ConfigClass()
    ''' <summary>
    ''' Login names whose SQL Server access must be brought in line after OK. A name with a
    ''' UserGroup setting is updated; a name without one is removed. Execute clears the list before
    ''' showing the form.
    ''' </summary>
    Private UpdateDatabaseUsers As New ArrayList()
    ''' <summary>
    ''' Starts as True, so control events raised while the form is built and bound are not written
    ''' back. Execute sets it to False only after every Assign call has run.
    ''' </summary>
    Private DuringInit As Boolean = True
    ''' <summary>
    ''' Set to True for the length of ListView1_SelectedIndexChanged, while the detail panel is
    ''' loaded from the selected row.
    ''' </summary>
    Private DuringSet As Boolean = False

    Public Sub New()
        MyBase.New()
        ' Set before InitializeComponent, so a border style assigned there would take precedence.
        FormBorderStyle = FormBorderStyle.Sizable

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Must come after InitializeComponent, because ListView1 is only created there.
        DefaultUserFont = New Font(ListView1.Font, System.Drawing.FontStyle.Bold)

        ' The combo entries are added in enum value order, and ListView1_SelectedIndexChanged and
        ' ComboBoxGroup_SelectedIndexChanged later treat SelectedIndex directly as a UserGroup.
        ' Distinct drops enum names that share a value. The Assert checks that the index returned
        ' by Add equals the group value, which holds only while the values run 0, 1, 2… with no
        ' gap. For example, a value of 5 following 3 would assert in debug builds.
        With ComboBoxGroup
            .Items.Clear()
            For Each Status As UserGroup In [Enum].GetValues(GetType(UserGroup)).Cast(Of UserGroup)().Distinct()
                Dim res As UserGroup = .Items.Add(UserGroupDescription(Status))
                Debug.Assert(res = Status)
            Next
        End With

        ' Every control placed directly in PanelPages is docked to fill it, so they overlap fully
        ' and the one brought to the front is the one seen.
        For Each ctl As Control In PanelPages.Controls
            ctl.Dock = DockStyle.Fill
        Next
    End Sub

    ''' <summary>
    ''' Builds the six viewer status labels in GroupBoxBenutzerBetrachterOptionen, 24 pixels apart
    ''' from y=24 to y=144. For each label, ImageIndex, Status and the number in its text are all
    ''' the same value, from 0 to 5. Config stays Nothing here and is filled in by Execute after the
    ''' configuration has loaded. Each call adds a new set of six labels to the group box.
    ''' </summary>
    Private Sub BetrachterStatusLabels()
        Me.lbb6 = New FastFinderCommons.StatusLabel
        Me.lbb5 = New FastFinderCommons.StatusLabel
        Me.lbb4 = New FastFinderCommons.StatusLabel
        Me.lbb3 = New FastFinderCommons.StatusLabel
        Me.lbb2 = New FastFinderCommons.StatusLabel
        Me.lbb1 = New FastFinderCommons.StatusLabel
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb6)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb5)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb4)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb3)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb2)
        Me.GroupBoxBenutzerBetrachterOptionen.Controls.Add(Me.lbb1)
        '
        'lbb6
        '
        Me.lbb6.Config = Nothing
        Me.lbb6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb6.ImageIndex = 5
        Me.lbb6.Location = New System.Drawing.Point(40, 144)
        Me.lbb6.Name = "lbb6"
        Me.lbb6.Size = New System.Drawing.Size(150, 22)
        Me.lbb6.Status = 5
        Me.lbb6.TabIndex = 20
        ' The leading spaces push the caption to the right of the image, which is aligned
        ' MiddleLeft.
        Me.lbb6.Text = "       Status 5"
        Me.lbb6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb6.TextDistance = 7
        Me.lbb6.UseDescription = True
        '
        'lbb5
        '
        Me.lbb5.Config = Nothing
        Me.lbb5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb5.ImageIndex = 4
        Me.lbb5.Location = New System.Drawing.Point(40, 120)
        Me.lbb5.Name = "lbb5"
        Me.lbb5.Size = New System.Drawing.Size(150, 22)
        Me.lbb5.Status = 4
        Me.lbb5.TabIndex = 19
        Me.lbb5.Text = "       Status 4"
        Me.lbb5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb5.TextDistance = 7
        Me.lbb5.UseDescription = True
        '
        'lbb4
        '
        Me.lbb4.Config = Nothing
        Me.lbb4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb4.ImageIndex = 3
        Me.lbb4.Location = New System.Drawing.Point(40, 96)
        Me.lbb4.Name = "lbb4"
        Me.lbb4.Size = New System.Drawing.Size(150, 22)
        Me.lbb4.Status = 3
        Me.lbb4.TabIndex = 18
        Me.lbb4.Text = "       Status 3"
        Me.lbb4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb4.TextDistance = 7
        Me.lbb4.UseDescription = True
        '
        'lbb3
        '
        Me.lbb3.Config = Nothing
        Me.lbb3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb3.ImageIndex = 2
        Me.lbb3.Location = New System.Drawing.Point(40, 72)
        Me.lbb3.Name = "lbb3"
        Me.lbb3.Size = New System.Drawing.Size(150, 22)
        Me.lbb3.Status = 2
        Me.lbb3.TabIndex = 17
        Me.lbb3.Text = "       Status 2"
        Me.lbb3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb3.TextDistance = 7
        Me.lbb3.UseDescription = True
        '
        'lbb2
        '
        Me.lbb2.Config = Nothing
        Me.lbb2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb2.ImageIndex = 1
        Me.lbb2.Location = New System.Drawing.Point(40, 48)
        Me.lbb2.Name = "lbb2"
        Me.lbb2.Size = New System.Drawing.Size(150, 22)
        Me.lbb2.Status = 1
        Me.lbb2.TabIndex = 16
        Me.lbb2.Text = "       Status 1"
        Me.lbb2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb2.TextDistance = 7
        Me.lbb2.UseDescription = True
        '
        'lbb1
        '
        Me.lbb1.Config = Nothing
        Me.lbb1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb1.ImageIndex = 0
        Me.lbb1.Location = New System.Drawing.Point(40, 24)
        Me.lbb1.Name = "lbb1"
        Me.lbb1.Size = New System.Drawing.Size(150, 22)
        Me.lbb1.Status = 0
        Me.lbb1.TabIndex = 15
        Me.lbb1.Text = "       Status 0"
        Me.lbb1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbb1.TextDistance = 7
        Me.lbb1.UseDescription = True
    End Sub

    ''' <summary>
    ''' Main entry point for the form. It returns only after the modal dialog has closed and, on OK,
    ''' after database users have been reconciled and the configuration saved.
    ''' </summary>
    Public Sub Execute(ByVal DLM As DLM)
        BetrachterStatusLabels()
        Me.DLM = DLM
        ' The height is set again on every call, whatever size the user left the form at last
        ' time.
        Height = 525
        ' The connection is closed in Finally even if Load throws. The exception still reaches the
        ' caller, and then the dialog is never shown.
        Try
            TempConfig.Load(DLM.sqlConnection, Nothing)
        Finally
            DLM.sqlConnection.Close()
        End Try

        ' Covers all 18 status labels: the 12 inside the permission controls and the six viewer
        ' labels just created. They receive the working copy only after it has loaded.
        For Each StatusLabel As StatusLabel In New StatusLabel() {AnwenderStatus0Perm.StatusLabel2, AnwenderStatus1Perm.StatusLabel2, AnwenderStatus2Perm.StatusLabel2, AnwenderStatus3Perm.StatusLabel2, AnwenderStatus4Perm.StatusLabel2, AnwenderStatus5Perm.StatusLabel2, PrueferStatus0Perm.StatusLabel2, PrueferStatus1Perm.StatusLabel2, PrueferStatus2Perm.StatusLabel2, PrueferStatus3Perm.StatusLabel2, PrueferStatus4Perm.StatusLabel2, PrueferStatus5Perm.StatusLabel2, lbb1, lbb2, lbb3, lbb4, lbb5, lbb6}
            StatusLabel.Config = TempConfig
        Next

        ' OK starts disabled. The licence check in ListView1_SelectedIndexChanged can also disable
        ' it, but never enables it.
        BtnOK.Enabled = False

        ' Set again here because Execute can run after an earlier call left the flag False; adding
        ' list rows and binding controls must not write to TempConfig.
        DuringInit = True
        With ListView1
            ' BeginUpdate and EndUpdate suppress redrawing while all the rows are rebuilt.
            .BeginUpdate()

            .Items.Clear()
            ' The four default rows come first, each tagged with its group. Individual users are
            ' tagged -1 by SetUserItem, and later code uses the tag to tell the two kinds apart.
            SetDefaultUserItem(.Items.Add(""), UserGroup.Admin)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Edit)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Guest)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Inactive)
            ' Only users with a UserGroup setting get a row, and GlobalUser never does, because
            ' its values are shown through the "Standard" rows.
            Dim sorted As New ArrayList(TempConfig.LoadedUsers())
            For Each UserName As String In sorted
                If UserName <> ConfigClass.GlobalUser Then
                    If TempConfig.IsSet(ConfigItem.UserGroup, UserName) Then
                        SetUserItem(.Items.Add(""), UserName)
                    End If
                End If
            Next
            ' A width of -1 sizes each column to its widest item.
            ColumnHeader1.Width = -1
            ColumnHeader2.Width = -1
            .EndUpdate()
        End With

        '
        ' Bindings
        '
        AssignTextBox(TextBoxStatus0, ConfigItem.Status0Text)
        AssignTextBox(TextBoxStatus1, ConfigItem.Status1Text)
        AssignTextBox(TextBoxStatus2, ConfigItem.Status2Text)
        AssignTextBox(TextBoxStatus3, ConfigItem.Status3Text)
        AssignTextBox(TextBoxStatus4, ConfigItem.Status4Text)
        AssignTextBox(TextBoxStatus5, ConfigItem.Status5Text)
        AssignTextBox(TextBoxDokuBez, ConfigItem.DocumentDescriptionAlias)
        AssignTextBox(TextBoxArtikelNr, ConfigItem.PartNumberAlias)
        AssignTextBox(TextBoxBenennung1, ConfigItem.GroupNameAlias)
        AssignTextBox(TextBoxBenennung2, ConfigItem.DescriptionAlias)
        AssignTextBox(TextBoxBenennung3, ConfigItem.VendorPartNumberAlias)
        AssignTextBox(TextBoxProjekt, ConfigItem.ProjectAlias)
        AssignTextBox(TextBoxThema, ConfigItem.SubjectAlias)
        AssignTextBox(TextBoxTitel, ConfigItem.TitleAlias)
        AssignTextBox(TextBoxManager, ConfigItem.ManagerAlias)
        AssignTextBox(TextBoxFirma, ConfigItem.CompanyAlias)
        AssignTextBox(TextBoxKommentar, ConfigItem.CommentsAlias)
        AssignTextBox(TextBoxKategorie, ConfigItem.CategoryAlias)
        AssignTextBox(TextBoxMaterial, ConfigItem.MaterialAlias)

        AssignCheckBox(CheckBoxSpecial1, ConfigItem.Special1Active)
        AssignTextBox(TextBoxSpecial1Name, ConfigItem.Special1Name)
        AssignTextBox(TextBoxSpecial1Path, ConfigItem.Special1Path)
        AssignCheckBox(CheckBoxSpecial2, ConfigItem.Special2Active)
        AssignTextBox(TextBoxSpecial2Name, ConfigItem.Special2Name)
        AssignTextBox(TextBoxSpecial2Path, ConfigItem.Special2Path)
        AssignCheckBox(CheckBoxSpecial3, ConfigItem.Special3Active)
        AssignTextBox(TextBoxSpecial3Name, ConfigItem.Special3Name)
        AssignTextBox(TextBoxSpecial3Path, ConfigItem.Special3Path)
        AssignStringList(SchluesselwoerterList, ConfigItem.KeywordsList)
        AssignStringList(MaterialList, ConfigItem.MaterialList)

        AssignTextBox(TextBoxWatchFolder, ConfigItem.WatchFolder)
        AssignTextBox(TBLizenzpfad, ConfigItem.CheckInLogfilePath)

        AssignCheckBox(cbDraftAutomatischAktualisieren, ConfigItem.ChangeStatus2DraftToStatus3Released)

        AssignCheckBox(cbPflichtfeld, ConfigItem.ChangeRequestRequired)

        AssignCheckBox(cbDateinamenAssiUeberAlleTypen, ConfigItem.FilenameAssistantApplyToAllTypes)
        AssignCheckBox(cbUseDateinamenAssi, ConfigItem.ShowFilenameAssistant)

        AssignTextBox(EmailAbsender, ConfigItem.SMTPSenderAdress)
        AssignTextBox(smtpServer, ConfigItem.SMTPServer)
        AssignTextBox(smtpUser, ConfigItem.SMTPUser)
        AssignTextBox(smtpPasswort, ConfigItem.SMTPPassword)

        AssignCheckBox(cbNeueRevision, ConfigItem.RevisionEnable)
        AssignCheckBox(cbUseBenRev, ConfigItem.RevisionUseRevision)
        AssignTextBox(tbRevBezPrefix, ConfigItem.RevisionDescriptionPrefix)
        AssignTextBox(tbRevBezPostfix, ConfigItem.RevisionDescriptionPostfix)
        AssignTextBox(tbRevDatumPrefix, ConfigItem.RevisionDatePrefix)
        AssignTextBox(tbRevDatumPostfix, ConfigItem.RevisionDatePostfix)
        AssignTextBox(tbRevNamePrefix, ConfigItem.RevisionNamePrefix)
        AssignTextBox(tbRevNamePostfix, ConfigItem.RevisionNamePostfix)
        AssignTextBox(tbRevTextPrefix, ConfigItem.RevisionTextPrefix)
        AssignTextBox(tbRevTextPostfix, ConfigItem.RevisionTextPostfix)
        AssignNumericalUpDown(NUPDTextLength, ConfigItem.RevisionTextBoxMaximum)

        ' Exactly one of these three buttons is checked when the stored value is 0, 1 or 2. For
        ' example, a stored 1 checks only rbOlderRevisionsShowDimmed; any other value leaves all
        ' three unchecked.
        AssignRadioButton(rbOlderRevisionsHide, ConfigItem.RevisionShowOldRevisions, 0)
        AssignRadioButton(rbOlderRevisionsShowDimmed, ConfigItem.RevisionShowOldRevisions, 1)
        AssignRadioButton(rbOlderRevisionsShowNormal, ConfigItem.RevisionShowOldRevisions, 2)

        ' From here on, every control change is written straight into TempConfig.
        DuringInit = False

        ' Cleared so that names queued during an earlier call are not processed again.
        UpdateDatabaseUsers.Clear()
        ' Only OK persists anything. After any other result, the edits stay in TempConfig and are
        ' replaced by the next Load.
        If ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If UpdateDatabaseUsers.Count > 0 Then
                Cursor = Cursors.WaitCursor
                Try
                    ' Connects with Windows authentication (LoginSecure) to the server returned by
                    ' DLM.ServerName(False), then opens the database named by DLM.DatabaseName.
                    Dim SQLServer As SQLDMO.SQLServer = New SQLDMO.SQLServerClass
                    With SQLServer
                        .LoginSecure = True
                        .Connect(DLM.ServerName(False))
                        Dim DB As SQLDMO._Database = .Databases.Item(FastFinderCommons.DLM.DatabaseName)
                        For Each LoginName As String In UpdateDatabaseUsers
                            Dim Userdomain As String = Environment.UserDomainName
                            ' The UserGroup setting decides the action: a user who still has a
                            ' group gets logins and roles updated for that group; a user without
                            ' one is removed from the database and the server.
                            If TempConfig.IsSet(ConfigItem.UserGroup, LoginName) Then
                                UpdateDBUser(SQLServer, DB, LoginName, CType(TempConfig.AsInteger(ConfigItem.UserGroup, LoginName), UserGroup))
                            Else
                                RemoveDBUser(SQLServer, DB, LoginName)
                            End If
                        Next
                    End With
                Catch ex As Exception
                    ' An exception here stops processing of the remaining queued names, but the
                    ' configuration is still saved below, because Save lies outside this Try.
                    Utils.ExceptionBox("Fehler beim Anpassen der Benutzerberechtigungen.", ex)
                Finally
                    Cursor = Cursors.Default
                End Try
            End If

            ' Runs after the database changes, and also when some of those changes failed or were
            ' cancelled in a confirmation box.
            TempConfig.Save(DLM)
        End If
        Me.DLM = Nothing
    End Sub


    Private Sub Temp()
    End Sub

#Region " DB Server Add / Remove "
    ''' <summary>
    ''' Makes sure UserName has a Windows login on the server and a user in DB, then sets server
    ''' role sysadmin and the database roles to match Group. ApartAction records the current step,
    ''' so the outer Catch can report where a failure happened. The method returns early, without
    ''' changing any role, for an existing dbo or sa user moved out of SystemAdmins, and when the
    ''' administrator cancels removing themselves.
    ''' </summary>
    Private Sub UpdateDBUser(ByVal Server As SQLDMO.SQLServer, ByVal DB As SQLDMO._Database, ByVal UserName As String, ByVal Group As FastFinderCommons.Configuration.UserGroup)

        Dim ApartAction As String = "GlobalUpdateDBUser"
        Try
            ApartAction = "Sicherheit/Benutzernamen"
            ' ermittle ob der Login namens UserName beim OBDC Server existiert
            Dim UserExists As Boolean = False

            Dim i As Integer
            ' SQL-DMO collections are indexed from 1 to Count. Login names are compared without
            ' regard to case.
            For i = 1 To Server.Logins.Count
                If Server.Logins.Item(i).Name.ToLower() = UserName.ToLower() Then
                    UserExists = True
                    Exit For
                End If
            Next

            ' Creates a Windows (NT) login for the name. A failure is ignored, so the method still
            ' goes on to the database user step.
            If Not UserExists Then
                Try
                    Dim login As New SQLDMO.LoginClass
                    login.Name = UserName
                    login.Database = "master"   ' for SQL 7.0
                    login.Type = SQLDMO.SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser
                    Server.Logins.Add(login)
                Catch ex As Exception
                End Try
            End If


            ApartAction = "Eventuell DB - Benutzer hinzufügen"
            ' exisitiert der User in dieser Datenbank?
            Dim User As SQLDMO._User = Nothing
            ' A database user matches when either its Login or its Name equals UserName, ignoring
            ' case. In Visual Basic, a String compared with Nothing is also equal to "", so users
            ' with an empty login or name are passed over before ToLower is called.
            For i = 1 To DB.Users.Count
                If DB.Users.Item(i).Login <> Nothing Then
                    If DB.Users.Item(i).Login.ToLower() = UserName.ToLower() Then
                        User = DB.Users.Item(i)
                        Exit For
                    End If
                End If
                If DB.Users.Item(i).Name <> Nothing Then
                    If DB.Users.Item(i).Name.ToLower() = UserName.ToLower() Then
                        User = DB.Users.Item(i)
                        Exit For
                    End If
                End If
            Next

            ' No match was found, so a database user is created with the same login and name. A
            ' failure to add it is reported, but the role steps below still run for this object.
            If User Is Nothing Then
                ApartAction = "kein User"
                ' falls nicht einfach hinzufügen
                User = New SQLDMO.UserClass

                User.Login = UserName
                User.Name = UserName
                Try
                    DB.Users.Add(User)
                Catch ex As Exception
                    ExceptionBox("DB.User.Add", ex)
                End Try
            Else
                ApartAction = "user vorhanden"
                ' dbo and sa keep full database access whatever their role membership is. When
                ' either is moved to a group other than SystemAdmins, the administrator is warned
                ' and no role is changed, while the new group still goes into the saved
                ' configuration.
                If Group <> FastFinderCommons.Configuration.UserGroup.SystemAdmins Then
                    Dim _reason As String = ""
                    ' This is a single-line If with a continued Else If: dbo and sa each get their
                    ' own reason, and every other name leaves _reason empty, so no warning
                    ' appears.
                    If User.Name = "dbo" Then _reason = ", da dieser Benutzer der Besitzer der Datenbank ist" _
                    Else If User.Name = "sa" Then _reason = ", da dieser Benutzer Systemadministrator ist"

                    If _reason <> "" Then
                        MsgBox(String.Format("Der Datenbank-Zugriff des Benutzers {0} kann nicht eingeschränkt werden{1}. Die FastFinder-Benutzergruppe wird zwar geändert, jedoch können unerlaubte Zugriffe dieses Benutzers nicht vollständig verhindert werden.", UserName, _reason), MsgBoxStyle.Exclamation)
                        Return
                    End If
                End If
            End If

            ApartAction = "Sicherheitsabfrage"
            ' Demoting a login whose name ends with the current Windows user name, compared
            ' without regard to case, needs confirmation. For example, "DOM\abc" matches the user
            ' "abc". Cancel leaves every role as it is.
            If Group <> FastFinderCommons.Configuration.UserGroup.SystemAdmins Then
                ' Wichtiger Check, denn sonst kann der folgende Code dazu führen, dass kein Mitglied der DB_Owner Groper in der DB mehr existiert
                If UserName.ToLower().EndsWith(System.Environment.UserName.ToLower()) Then
                    If MsgBox("Wollen Sie sich selber aus der Gruppe der Administratoren entfernen ?", MsgBoxStyle.OkCancel, "Achtung Vorsicht") = MsgBoxResult.Ok Then
                    Else
                        Return
                    End If
                End If
            End If

            ' Und nun das Sizzle
            ApartAction = "Server Rolle sysAdmin löschen oder setzen"

            Try
                ' Adds the login to the server role sysadmin for SystemAdmins and drops it from
                ' that role for every other group. Errors, such as dropping a login that is not a
                ' member, are ignored.
                Dim UserGroup As String = "sysadmin"
                If Group = FastFinderCommons.Configuration.UserGroup.SystemAdmins Then
                    Server.ServerRoles.Item(UserGroup).AddMember(User.Login)
                Else
                    Server.ServerRoles.Item(UserGroup).DropMember(User.Login)
                End If
            Catch ex As Exception
            End Try

            ApartAction = "DB Rollen setzen"
            Try
                Dim UserGroup As String
                ' Goes through each distinct group value. Four groups map to database roles, and
                ' any other group is skipped. The user is added to the role for Group and dropped
                ' from the other three. For example, Group = Prüfer adds the user to
                ' DLM_SldEdgePruefer and drops it from DLM_SldEdgeUsers, DLM_SldEdgeViewers and
                ' db_owner.
                For Each v As Byte In System.Enum.GetValues(GetType(FastFinderCommons.Configuration.UserGroup)).Cast(Of FastFinderCommons.Configuration.UserGroup)().Distinct()
                    Select Case CType(v, FastFinderCommons.Configuration.UserGroup)
                        Case FastFinderCommons.Configuration.UserGroup.Anwender
                            UserGroup = "DLM_SldEdgeUsers"
                        Case FastFinderCommons.Configuration.UserGroup.Prüfer
                            UserGroup = "DLM_SldEdgePruefer"
                        Case FastFinderCommons.Configuration.UserGroup.Viewer
                            UserGroup = "DLM_SldEdgeViewers"
                        Case FastFinderCommons.Configuration.UserGroup.SystemAdmins
                            UserGroup = "db_owner"
                        Case Else
                            Continue For
                    End Select

                    ' Errors from dropping a membership are ignored one role at a time, but an
                    ' error from adding one leaves the loop and is reported below, so roles later
                    ' in the enum order are then not cleaned up.
                    If v = Group Then
                        If User.Name <> "dbo" Then
                            ' nur als Mitglied einer DB Gruppe kann er ja sowieso nicht, zugefügt werden.
                            DB.DatabaseRoles.Item(UserGroup).AddMember(User.Name)
                        End If
                    Else
                        Try
                            DB.DatabaseRoles.Item(UserGroup).DropMember(User.Name)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Catch ex As Exception
                ExceptionBox("Ändern der Datenbank-Rollen fehlgeschlagen. Meldung: ", ex)
            End Try

        Catch ex As Exception
            ' Reports the step stored in ApartAction, for example "Sicherheitsabfrage", as the
            ' caption for the error.
            ExceptionBox(ApartAction, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the access that UpdateDBUser grants, in this order: the database user, the server
    ''' role sysadmin, then the server login. The administrator must confirm when the name ends with
    ''' their own Windows user name.
    ''' </summary>
    Private Sub RemoveDBUser(ByVal Server As SQLDMO.SQLServer, ByVal DB As SQLDMO._Database, ByVal UserName As String)

        If UserName.ToLower().EndsWith(System.Environment.UserName.ToLower()) Then
            If MsgBox("Wollen Sie sich selber entfernen ?", MsgBoxStyle.OkCancel, "Achtung Vorsicht") = MsgBoxResult.Ok Then
            Else
                Return
            End If
        End If

        Dim i As Integer
        Try
            ' The database user is matched on Login exactly, with case, while the server login
            ' below is matched without case. Only the first match is removed. When no user
            ' matches, the method still goes on to drop the role and the login.
            For i = 1 To DB.Users.Count
                If DB.Users.Item(i).Login = UserName Then
                    DB.Users.Item(i).Remove() ' wozu die Kollektion updaten lassen. sparen wir uns
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' When removing the database user fails, the method stops here, so the server login
            ' and role membership stay in place.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler beim Entfernen des Benutzers")
            Return
        End Try

        Try
            Dim UserGroup As String = "sysadmin"
            ' The login may not be a member of sysadmin, so an error from dropping it is ignored.
            Server.ServerRoles.Item(UserGroup).DropMember(UserName)
        Catch ex As Exception
        End Try

        ' This loop has no Catch of its own; a failure here goes up to the Try in Execute and
        ' stops the remaining queued names.
        For i = 1 To Server.Logins.Count

            If Server.Logins.Item(i).Name.ToLower() = UserName.ToLower() Then
                Server.Logins.Item(i).Remove()
                Exit For
            End If
        Next

    End Sub
#End Region

#Region " Basic String/Item/Boolean Assignments "
    ''' <summary>
    ''' Shows the stored global array in the list editor and keeps the ConfigItem in Tag, so
    ''' StringList_Changed knows where to write.
    ''' </summary>
    Private Sub AssignStringList(ByVal List As StringListEditControl, ByVal CI As ConfigItem)
        List.Items = TempConfig.AsObject(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        List.Tag = CI

        AddHandler List.ItemsChanged, AddressOf StringList_Changed
    End Sub

    Private Sub StringList_Changed(ByVal Sender As StringListEditControl)
        If DuringInit Then Return
        Dim sl As New ArrayList(Sender.Items)

        ' ArrayList.ToArray(GetType(String)) builds a String() array; it throws if any item is not
        ' a String. The whole list is stored again on every change.
        TempConfig.AsObject(Sender.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = sl.ToArray(GetType(String))
    End Sub

    ''' <summary>
    ''' Loads the global value into the box, then hooks TextChanged. Because the handler is added
    ''' after Text is set, the initial load raises no write of its own.
    ''' </summary>
    Private Sub AssignTextBox(ByVal TextBox As System.Windows.Forms.TextBox, ByVal CI As ConfigItem)
        TextBox.Text = TempConfig.AsString(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        TextBox.Tag = CI
        AddHandler TextBox.TextChanged, AddressOf TextBox_Changed
    End Sub

    Private Sub TextBox_Changed(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Not DuringInit Then
            Dim tb As System.Windows.Forms.TextBox = Sender
            ' Every keystroke writes the full text back to the ConfigItem held in Tag, for
            ' GlobalUser.
            TempConfig.AsString(tb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = tb.Text
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as AssignTextBox, for a Boolean ConfigItem.
    ''' </summary>
    Private Sub AssignCheckBox(ByVal CheckBox As System.Windows.Forms.CheckBox, ByVal CI As ConfigItem)
        CheckBox.Checked = TempConfig.AsBoolean(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        CheckBox.Tag = CI
        AddHandler CheckBox.CheckedChanged, AddressOf CheckBox_Changed
    End Sub

    Private Sub CheckBox_Changed(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim cb As CheckBox = Sender
            TempConfig.AsBoolean(cb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = cb.Checked
        End If
    End Sub

    ''' <summary>
    ''' Selects the stored value when the list already contains it. Otherwise a DropDownList, which
    ''' cannot show free text, gets the value appended and selected, and any other style shows the
    ''' value as its text. For example, a stored "X" missing from a DropDownList becomes a new last
    ''' item and is selected. Both TextChanged and SelectedIndexChanged write back.
    ''' </summary>
    Private Sub AssignComboBox(ByVal ComboBox As System.Windows.Forms.ComboBox, ByVal CI As ConfigItem)
        Dim val As String = TempConfig.AsString(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        If ComboBox.Items.Contains(val) Then
            ComboBox.SelectedIndex = ComboBox.Items.IndexOf(val)
        Else
            If ComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
                ComboBox.SelectedIndex = ComboBox.Items.Add(val)
            Else : ComboBox.Text = val
            End If
        End If
        ComboBox.Tag = CI
        AddHandler ComboBox.TextChanged, AddressOf ComboBox_TextChanged
        AddHandler ComboBox.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
    End Sub

    Private Sub ComboBox_TextChanged(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim cb As ComboBox = Sender
            TempConfig.AsString(cb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = cb.Text
        End If
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim cb As ComboBox = Sender
            ' Stores the selected item itself, not the displayed text.
            TempConfig.AsString(cb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = cb.Items(cb.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' The Tag pairs the ConfigItem with the integer this button stands for, so all buttons in a
    ''' group share one ConfigItem and differ only in value.
    ''' </summary>
    Private Sub AssignRadioButton(ByVal RadioButton As System.Windows.Forms.RadioButton, ByVal CI As ConfigItem, ByVal value As Integer)
        RadioButton.Checked = (TempConfig.AsInteger(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = value)
        RadioButton.Tag = New DictionaryEntry(CI, value)
        AddHandler RadioButton.CheckedChanged, AddressOf RadioButton_Changed
    End Sub

    ''' <summary>
    ''' Writes the button's own value without testing rb.Checked. CheckedChanged fires both for the
    ''' button being cleared and for the one being checked, so each one's value is written.
    ''' </summary>
    Private Sub RadioButton_Changed(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim rb As RadioButton = Sender
            Dim v As DictionaryEntry = rb.Tag
            TempConfig.AsInteger(v.Key, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = v.Value
        End If
    End Sub

    ''' <summary>
    ''' Setting Value throws when the stored integer lies outside the control's Minimum to Maximum
    ''' range, so the stored value must fit that range.
    ''' </summary>
    Private Sub AssignNumericalUpDown(ByVal NumericUpDown As System.Windows.Forms.NumericUpDown, ByVal CI As ConfigItem)
        NumericUpDown.Value = TempConfig.AsInteger(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        NumericUpDown.Tag = CI
        AddHandler NumericUpDown.ValueChanged, AddressOf NumericalUpDown_Changed
    End Sub

    Private Sub NumericalUpDown_Changed(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim ud As NumericUpDown = Sender
            ' The control's Decimal value is turned into the integer that is stored.
            TempConfig.AsInteger(ud.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = Convert.ToInt32(ud.Value)
        End If
    End Sub
#End Region

#Region "Benutzer-Registerkarten"

    ''' <summary>
    ''' Shapes a row for an individual user: the first column is the name, the second is the
    ''' description of the stored User_Gruppe byte, and Tag is -1. ListView1_SelectedIndexChanged
    ''' calls it again to refresh the row after a group change.
    ''' </summary>
    Private Sub SetUserItem(ByVal Item As ListViewItem, ByVal UserName As String)
        Dim Group As FastFinderCommons.Configuration.UserGroup = CType(TempConfig.AsObject(ConfigItem.User_Gruppe, UserName), Byte)
        Item.SubItems.Clear()
        Item.Text = UserName
        Item.SubItems.Add(FastFinderCommons.Configuration.UserGroupDescription(Group))
        Item.Tag = -1
    End Sub

    ''' <summary>
    ''' Shapes one of the four "Standard" rows. Tag holds the group itself, which must never be -1,
    ''' so these rows stay distinct from user rows. UseItemStyleForSubItems is False, so the bold
    ''' font applies only to the first column.
    ''' </summary>
    Private Sub SetDefaultUserItem(ByVal Item As ListViewItem, ByVal Group As FastFinderCommons.Configuration.UserGroup)
        Dim sGroup As String = FastFinderCommons.Configuration.UserGroupDescription(Group)
        Item.UseItemStyleForSubItems = False
        Item.SubItems.Clear()
        Item.Text = String.Format("Standard {0}", sGroup)
        Item.SubItems.Add(sGroup)
        Item.Font = DefaultUserFont
        Item.Tag = Group
    End Sub

    ''' <summary>
    ''' Each click switches between ascending and descending order. The ListView always sorts by
    ''' item text, which is the first column, whichever column was clicked.
    ''' </summary>
    Private Sub ColumnClick(ByVal o As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If ListView1.Sorting <> SortOrder.Ascending Then
            ListView1.Sorting = SortOrder.Ascending
        Else
            ListView1.Sorting = SortOrder.Descending
        End If
    End Sub

    ''' <summary>
    ''' Loads the detail panel for the selected row. User rows (Tag -1) read group, e-mail and alias
    ''' from that user's settings and can be edited. Default rows use GlobalUser and the group in
    ''' Tag, and their user fields are disabled. After that, the group's permission panel is filled
    ''' and the row counts are checked against the licence.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged

        DuringSet = True
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            Dim UserName As String
            Dim Email As String
            Dim [Alias] As String
            Dim Gruppe As FastFinderCommons.Configuration.UserGroup
            If CInt(Item.Tag) = -1 Then
                UserName = Item.Text
                Gruppe = CType(TempConfig.AsObject(ConfigItem.User_Gruppe, UserName), Byte)
                ' Setting SelectedIndex raises ComboBoxGroup_SelectedIndexChanged. That handler
                ' writes only when the group differs from the stored one, so this refresh does not
                ' call itself again.
                ComboBoxGroup.SelectedIndex = Gruppe
                ComboBoxGroup.Enabled = True

                Email = TempConfig.AsString(ConfigItem.User_Email, UserName)
                TBEMail.Text = Email
                TBEMail.Enabled = True

                [Alias] = TempConfig.AsString(ConfigItem.User_Alias, UserName)
                TextBoxAlias.Text = [Alias]
                TextBoxAlias.Enabled = True

                BtnEntfernen.Enabled = True
                BtnHinzufuegen.Text = "Kopieren"
                ' Rewrites the row so its group column matches the stored group after a change
                ' from the combo box.
                SetUserItem(Item, UserName)
            Else
                UserName = FastFinderCommons.Configuration.ConfigClass.GlobalUser
                Gruppe = CType(Item.Tag, FastFinderCommons.Configuration.UserGroup)
                ComboBoxGroup.SelectedIndex = Gruppe
                ComboBoxGroup.Enabled = False
                TBEMail.Enabled = False
                Email = ""
                TBEMail.Text = Email
                TextBoxAlias.Enabled = False
                [Alias] = ""
                TextBoxAlias.Text = [Alias]
                BtnEntfernen.Enabled = False
                BtnHinzufuegen.Text = "Kopieren"
            End If
            TextBoxUsername.Text = UserName

            ' For Anwender, Prüfer and Viewer, a user with their own permission set gets it with
            ' the panel enabled. Otherwise the GlobalUser set is shown with the panel disabled and
            ' CBStandardBeibehalten ticked. For the default rows, UserName is already GlobalUser,
            ' so both branches read the same values. Any group not listed here leaves the panel as
            ' it was.
            Select Case Gruppe
                Case FastFinderCommons.Configuration.UserGroup.Anwender
                    Dim perm As FastFinderCommons.Configuration.AnwenderPermissions
                    If TempConfig.IsSet(ConfigItem.User_Permissions_Anwender, UserName) Then
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Anwender, UserName)
                        CBStandardBeibehalten.Checked = False
                        GroupBoxAnwender.Enabled = True
                    Else
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Anwender, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
                        CBStandardBeibehalten.Checked = True
                        GroupBoxAnwender.Enabled = False
                    End If
                    ' MayDeleteStatus indices 0 to 5 match the AnwenderStatus0Perm to
                    ' AnwenderStatus5Perm controls one to one.
                    AnwenderStatus0Perm.Permission = perm.MayDeleteStatus(0)
                    AnwenderStatus1Perm.Permission = perm.MayDeleteStatus(1)
                    AnwenderStatus2Perm.Permission = perm.MayDeleteStatus(2)
                    AnwenderStatus3Perm.Permission = perm.MayDeleteStatus(3)
                    AnwenderStatus4Perm.Permission = perm.MayDeleteStatus(4)
                    AnwenderStatus5Perm.Permission = perm.MayDeleteStatus(5)
                    CBAnwMayKat.Checked = perm.MayKat
                    CBAnwMayUndoFreigabe.Checked = perm.UndoFreigabe
                    CBAnwKatALL.Checked = perm.MayKatAll
                    CBAnwMayUndoFreigabeAll.Checked = perm.UndoFreigabeAll
                    GroupBoxAnwender.BringToFront()
                Case FastFinderCommons.Configuration.UserGroup.Prüfer
                    Dim perm As FastFinderCommons.Configuration.PrueferPermissions
                    If TempConfig.IsSet(ConfigItem.User_Permissions_Pruefer, UserName) Then
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Pruefer, UserName)
                        CBStandardBeibehalten.Checked = False
                        GroupBoxPruefer.Enabled = True
                    Else
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Pruefer, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
                        CBStandardBeibehalten.Checked = True
                        GroupBoxPruefer.Enabled = False
                    End If

                    PrueferStatus0Perm.Permission = perm.MayDeleteStatus(0)
                    PrueferStatus1Perm.Permission = perm.MayDeleteStatus(1)
                    PrueferStatus2Perm.Permission = perm.MayDeleteStatus(2)
                    PrueferStatus3Perm.Permission = perm.MayDeleteStatus(3)
                    PrueferStatus4Perm.Permission = perm.MayDeleteStatus(4)
                    PrueferStatus5Perm.Permission = perm.MayDeleteStatus(5)
                    CBPruefMayKat.Checked = perm.MayKat
                    CBPruefMayUndoFreigabe.Checked = perm.MayUndoFreigabe
                    GroupBoxPruefer.BringToFront()
                ' SystemAdmins have no permission object; their panel is only brought to the
                ' front.
                Case FastFinderCommons.Configuration.UserGroup.SystemAdmins
                    CBStandardBeibehalten.Checked = True
                    GroupBoxSysAdmin.BringToFront()
                Case FastFinderCommons.Configuration.UserGroup.Viewer
                    Dim perm As FastFinderCommons.Configuration.ViewerPermissions
                    If TempConfig.IsSet(ConfigItem.User_Permissions_Viewer, UserName) Then
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Viewer, UserName)
                        CBStandardBeibehalten.Checked = False
                        GroupBoxViewer.Enabled = True
                    Else
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Viewer, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
                        CBStandardBeibehalten.Checked = True
                        GroupBoxViewer.Enabled = False
                    End If
                    CheckBoxViewerStatus1.Checked = perm.MayViewStatus(0)
                    CheckBoxViewerStatus2.Checked = perm.MayViewStatus(1)
                    CheckBoxViewerStatus3.Checked = perm.MayViewStatus(2)
                    CheckBoxViewerStatus4.Checked = perm.MayViewStatus(3)
                    CheckBoxViewerStatus5.Checked = perm.MayViewStatus(4)
                    CheckBoxViewerStatus6.Checked = perm.MayViewStatus(5)
                    GroupBoxViewer.BringToFront()
            End Select
            LabelNoSelection.Visible = False
            Me.PanelSelection.Visible = True
        Else
            BtnEntfernen.Enabled = False
            BtnHinzufuegen.Text = "Hinzufügen"
            Me.PanelSelection.Visible = False
            Me.LabelNoSelection.Visible = True
        End If
        ' The start values cancel out the default rows. Assume three default rows have
        ' descriptions other than "Betrachter" and one has "Betrachter". Then 4 default rows plus
        ' 5 users plus 2 viewers (11 rows) give AppAUser = -3 + 8 = 5 and AppAViewer = -1 + 3 = 2.
        ' Rows are counted by their description text, not by their Tag.
        Dim AppAUser As Integer = -3
        Dim AppAViewer As Integer = -1
        For i As Integer = 0 To ListView1.Items.Count - 1
            If ListView1.Items(i).SubItems(1).Text = "Betrachter" Then
                AppAViewer += 1
            Else : AppAUser += 1
            End If
        Next
        ' Adding is enabled again on every selection, and the licence check below can disable it
        ' again; OK is never enabled here.
        BtnHinzufuegen.Enabled = True
        Dim appinstalldir As String = TempConfig.AsString(ConfigItem.App_InstallVerzeichnis, "")
        ' The licence is loaded once and then kept in the shared CurrentLicence. If loading fails,
        ' the value stays Nothing and both limit checks are skipped.
        If Licence.CurrentLicence Is Nothing Then
            Try
                Licence.CurrentLicence = New Licence(Licence.GetFilename(appinstalldir))
            Catch ex As Exception
                Licence.CurrentLicence = Nothing
            End Try
        End If
        If Not Licence.CurrentLicence Is Nothing Then
            ' A limit is enforced only when it is greater than 0. For example, with AnzahlUser = 5
            ' and 6 counted users, Add and OK are disabled and the message appears, and it appears
            ' again on each later selection while the count stays over the limit.
            If Licence.CurrentLicence.AnzahlUser < AppAUser Then
                If Licence.CurrentLicence.AnzahlUser > 0 Then
                    BtnHinzufuegen.Enabled = False
                    BtnOK.Enabled = False
                    MsgBox("Anzahl Benutzer überschritten. (Lizenz)", MsgBoxStyle.Information, "Lizenzprüfung")
                End If
            End If
            If Licence.CurrentLicence.AnzahlViewer < AppAViewer Then
                If Licence.CurrentLicence.AnzahlViewer > 0 Then
                    BtnHinzufuegen.Enabled = False
                    BtnOK.Enabled = False
                    MsgBox("Anzahl Betrachter überschritten. (Lizenz)", MsgBoxStyle.Information, "Lizenzprüfung")
                End If
            End If
        End If
        DuringSet = False
    End Sub

    ''' <summary>
    ''' Applies a new group to the selected individual user only, since default rows have no
    ''' per-user group. The combo index is taken as the UserGroup value, as the constructor's Assert
    ''' requires. When the group really changes, it is stored and the selection handler runs again
    ''' to reload the permission panel and the row text.
    ''' </summary>
    Private Sub ComboBoxGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroup.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            If CInt(Item.Tag) = -1 Then
                Dim UserName As String = Item.Text
                Dim Group As FastFinderCommons.Configuration.UserGroup = ComboBoxGroup.SelectedIndex()

                If CType(TempConfig.AsObject(ConfigItem.User_Gruppe, UserName), Byte) <> Group Then
                    TempConfig.AsObject(ConfigItem.User_Gruppe, UserName) = Group
                    ListView1_SelectedIndexChanged(ListView1, Nothing)
                End If
            End If
        End If
    End Sub
#End Region

End Class
