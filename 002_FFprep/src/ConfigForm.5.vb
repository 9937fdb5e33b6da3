Imports System.Data.SqlClient
Imports FastFinderCommons
Imports FastFinderCommons.Configuration
''' <summary>In dieser Form werden alle Benutzereinstellungen unterteilt nach Kategorien vorgenommen.</summary>
Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbb2 As FastFinderCommons.StatusLabel
    Friend WithEvents lbb3 As FastFinderCommons.StatusLabel
    Friend WithEvents lbb4 As FastFinderCommons.StatusLabel
    Friend WithEvents lbb5 As FastFinderCommons.StatusLabel
    Friend WithEvents lbb6 As FastFinderCommons.StatusLabel

    ''' <summary>
    ''' Working copy of the configuration. It is written back only when the dialog closes with OK.
    ''' </summary>
    Private WithEvents TempConfig As New ConfigClass()
    ''' <summary>
    ''' Login names whose database login and rights must be adjusted after OK. Each is handled by
    ''' what TempConfig holds for it at that point.
    ''' </summary>
    Private UpdateDatabaseUsers As New ArrayList()
    Private DuringInit As Boolean = True
    Private DuringSet As Boolean = False

    Public Sub New()
        MyBase.New()
        ' InitializeComponent runs after this line, so a border style set in the designer would
        ' replace this one.
        FormBorderStyle = FormBorderStyle.Sizable

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Bold version of the list font, so it keeps the designer's face and size for the list.
        DefaultUserFont = New Font(ListView1.Font, System.Drawing.FontStyle.Bold)

        With ComboBoxGroup
            .Items.Clear()
            For Each Status As UserGroup In [Enum].GetValues(GetType(UserGroup))
                ' Items.Add returns the new index, and it is cast to UserGroup. Enum.GetValues
                ' yields the values sorted ascending, so the assert holds only while UserGroup
                ' runs 0, 1, 2 … with no gaps. Only then does a combo index equal its group value.
                Dim res As UserGroup = .Items.Add(UserGroupDescription(Status))
                Debug.Assert(res = Status)
            Next
        End With

        ' Every page is docked to fill the panel, so all pages share the same area and only one
        ' can be seen at a time.
        For Each ctl As Control In PanelPages.Controls
            ctl.Dock = DockStyle.Fill
        Next
    End Sub

    ''' <summary>
    ''' Builds the six viewer status labels in code. lbb1 to lbb6 carry status 0 to 5, and each
    ''' ImageIndex equals its status. Rows are 24 pixels apart: y = 24 + 24 * status, so status 5
    ''' sits at 144.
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
    ''' Loads the configuration, shows the dialog modally and, on OK, first adjusts database users
    ''' and then saves. DLM is held only for the duration of this call.
    ''' </summary>
    Public Sub Execute(ByVal DLM As DLM)
        BetrachterStatusLabels()
        Me.DLM = DLM
        Height = 525
        Try
            ' The connection is closed even when loading fails, so it is not held open while the
            ' modal dialog waits.
            TempConfig.Load(DLM.sqlConnection, Nothing)
        Finally
            DLM.sqlConnection.Close()
        End Try

        ' All eighteen labels read the unsaved TempConfig, not the stored configuration.
        For Each StatusLabel As StatusLabel In New StatusLabel() {AnwenderStatus0Perm.StatusLabel2, AnwenderStatus1Perm.StatusLabel2, AnwenderStatus2Perm.StatusLabel2, AnwenderStatus3Perm.StatusLabel2, AnwenderStatus4Perm.StatusLabel2, AnwenderStatus5Perm.StatusLabel2, PrueferStatus0Perm.StatusLabel2, PrueferStatus1Perm.StatusLabel2, PrueferStatus2Perm.StatusLabel2, PrueferStatus3Perm.StatusLabel2, PrueferStatus4Perm.StatusLabel2, PrueferStatus5Perm.StatusLabel2, lbb1, lbb2, lbb3, lbb4, lbb5, lbb6}
            StatusLabel.Config = TempConfig
        Next

        ' OK starts disabled, so an untouched dialog cannot be confirmed with this button.
        BtnOK.Enabled = False

        ' Stays True while the controls are filled from TempConfig, and goes False only after
        ' every binding below is set.
        DuringInit = True
        With ListView1
            .BeginUpdate()

            .Items.Clear()
            ' The four group rows always come first, in this fixed order, ahead of any user rows.
            SetDefaultUserItem(.Items.Add(""), UserGroup.Admin)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Edit)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Guest)
            SetDefaultUserItem(.Items.Add(""), UserGroup.Inactive)
            Dim sorted As New ArrayList(TempConfig.LoadedUsers())
            For Each UserName As String In sorted
                ' The global user gets no row. Other users are listed only if they have a group
                ' set.
                If UserName <> ConfigClass.GlobalUser Then
                    If TempConfig.IsSet(ConfigItem.UserGroup, UserName) Then
                        SetUserItem(.Items.Add(""), UserName)
                    End If
                End If
            Next
            ' A width of -1 sizes each column to its longest entry, so it must follow adding the
            ' items.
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

        ' The three buttons share one item: 0 hides older revisions, 1 shows them dimmed, 2 shows
        ' them normally.
        AssignRadioButton(rbOlderRevisionsHide, ConfigItem.RevisionShowOldRevisions, 0)
        AssignRadioButton(rbOlderRevisionsShowDimmed, ConfigItem.RevisionShowOldRevisions, 1)
        AssignRadioButton(rbOlderRevisionsShowNormal, ConfigItem.RevisionShowOldRevisions, 2)

        DuringInit = False

        ' Cleared right before showing, so only changes made in this session are applied.
        UpdateDatabaseUsers.Clear()
        If ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' With no user changes, the server is never contacted and only the configuration is
            ' saved.
            If UpdateDatabaseUsers.Count > 0 Then
                Cursor = Cursors.WaitCursor
                Try
                    Dim SQLServer As SQLDMO.SQLServer = New SQLDMO.SQLServerClass
                    With SQLServer
                        ' Connects with the Windows account of the person running the dialog. That
                        ' account needs rights to change logins and database users.
                        .LoginSecure = True
                        .Connect(DLM.ServerName(False))
                        Dim DB As SQLDMO._Database = .Databases.Item(FastFinderCommons.DLM.DatabaseName)
                        For Each LoginName As String In UpdateDatabaseUsers
                            Dim Userdomain As String = Environment.UserDomainName
                            ' A user who still has a group gets rights for that group. A user with
                            ' no group set is removed from the database.
                            If TempConfig.IsSet(ConfigItem.UserGroup, LoginName) Then
                                UpdateDBUser(SQLServer, DB, LoginName, CType(TempConfig.AsInteger(ConfigItem.UserGroup, LoginName), UserGroup))
                            Else
                                RemoveDBUser(SQLServer, DB, LoginName)
                            End If
                        Next
                    End With
                Catch ex As Exception
                    Utils.ExceptionBox("Fehler beim Anpassen der Benutzerberechtigungen.", ex)
                Finally
                    Cursor = Cursors.Default
                End Try
            End If

            ' Runs only on OK. Cancelling discards every change made in TempConfig.
            TempConfig.Save(DLM)
        End If
        ' Drops the reference, so the form keeps no hold on DLM between calls.
        Me.DLM = Nothing
    End Sub


    Private Sub Temp()
    End Sub
End Class
