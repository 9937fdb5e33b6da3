' Keeps the user and permission editors of the configuration form in step with TempConfig, the
' working copy of the configuration that the form edits. Each permission control's change handler
' rebuilds the whole permission object for the user named in TextBoxUsername and writes it back.
' This only happens while DuringSet is False, so filling the controls from code does not write
' anything. TempConfig's change events enable the OK button and collect the names of users whose
' User entry changed. Adding and removing users goes through ListView1 and TempConfig together,
' and the general tab's buttons fill path text boxes from one shared folder dialog.
Option Strict On

Imports Microsoft.Win32
Imports FastFinderCommons.Configuration

Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form


#Region "Benutzer Tab"
#End Region


#Region "Allgemein-Tab"

#End Region


#Region "Anwender-Tab"

#End Region


#Region "Lizenz-Tab"

#End Region


#Region "Benutzer-Tab"
    Private Sub CBStandardBeibehalten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBStandardBeibehalten.CheckedChanged
        Dim which As ConfigItem
        Dim Username As String

        Username = TextBoxUsername.Text

        ' Maps the group index to its configuration item: 0 is Viewer, 1 is Anwender, 2 is Pruefer
        ' and 3 is none. Each branch first saves the current control state, but only if the user
        ' already has an own entry. The index must lie in 0 to 255 for CByte, so an unselected
        ' combo box with index -1 does not convert.
        Select Case CByte(ComboBoxGroup.SelectedIndex)
            Case 1
                which = ConfigItem.Anwender
                SetAnwenderPermissions()
            Case 2
                which = ConfigItem.Pruefer
                SetPrueferPermissions()
            Case 0
                which = ConfigItem.Viewer
                SetViewerPermissions()
            Case 3
                ' Nothing for an enum is its zero value, so the check below skips all work for
                ' group 3.
                which = Nothing
        End Select

        If which <> 0 Then
            ' Acts only when the checkbox and the stored state disagree. If "keep default" is
            ' checked and the user still has an own entry, that entry is removed. If it is
            ' unchecked and no own entry exists, one is created. When both already agree, for
            ' example after the form filled the box itself, nothing changes.
            If TempConfig.IsSet(which, Username) = CBStandardBeibehalten.Checked Then
                If CBStandardBeibehalten.Checked Then
                    TempConfig.Unset(which, Username)
                Else
                    ' Seeds a new own entry from the global user's setting when one exists,
                    ' otherwise from the built-in default. Example: the box is unchecked for a
                    ' user under group index 1, and the global user has Anwender permissions.
                    ' Those permissions are copied to the user rather than the default. The global
                    ' user itself always gets the default.
                    If Username <> ConfigClass.GlobalUser AndAlso TempConfig.IsSet(which, ConfigClass.GlobalUser) Then
                        TempConfig.AsObject(which, Username) = TempConfig.AsObject(which, ConfigClass.GlobalUser)
                    Else
                        TempConfig.AsObject(which, Username) = ConfigClass.DefaultValue(which)
                    End If
                End If

                ' Re-runs the selection handler so the controls show the entry that now applies.
                ListView1_SelectedIndexChanged(ListView1, Nothing)
            End If
        End If

    End Sub

#Region "Anwender"

    ''' <summary>
    ''' Reads the permission object, overwrites every field from the six status controls and four
    ''' checkboxes, and stores it back through the AsObject setter. Each call therefore writes the
    ''' full current control state, not just the control that changed. Without an own entry for the
    ''' user, the debug assertion fires and nothing is written.
    ''' </summary>
    Private Sub SetAnwenderPermissions()
        If Not DuringSet Then
            Dim username As String = Me.TextBoxUsername.Text
            If TempConfig.IsSet(ConfigItem.Anwender, username) Then
                Dim perms As AnwenderPermissions = CType(TempConfig.AsObject(ConfigItem.Anwender, username), AnwenderPermissions)
                perms.MayDeleteStatus(0) = AnwenderStatus0Perm.Permission
                perms.MayDeleteStatus(1) = AnwenderStatus1Perm.Permission
                perms.MayDeleteStatus(2) = AnwenderStatus2Perm.Permission
                perms.MayDeleteStatus(3) = AnwenderStatus3Perm.Permission
                perms.MayDeleteStatus(4) = AnwenderStatus4Perm.Permission
                perms.MayDeleteStatus(5) = AnwenderStatus5Perm.Permission
                perms.MayKatAll = CBAnwKatALL.Checked
                perms.MayKat = CBAnwMayKat.Checked
                perms.UndoFreigabeAll = CBAnwMayUndoFreigabeAll.Checked
                perms.UndoFreigabe = CBAnwMayUndoFreigabe.Checked

                TempConfig.AsObject(ConfigItem.Anwender, username) = perms
            Else
                Debug.Assert(False)
            End If
        End If
    End Sub

    Private Sub AnwenderStatus0Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus0Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    Private Sub AnwenderStatus1Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus1Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    Private Sub AnwenderStatus2Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus2Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    Private Sub AnwenderStatus3Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus3Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    Private Sub AnwenderStatus4Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus4Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    Private Sub AnwenderStatus5Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles AnwenderStatus5Perm.PermissionChanged
        SetAnwenderPermissions()
    End Sub

    ''' <summary>
    ''' Keeps the rule that "all categories" implies "categories". Changing the partner box raises
    ''' that box's own handler, so SetAnwenderPermissions may run twice. This is harmless because it
    ''' rewrites everything each time.
    ''' </summary>
    Private Sub CBAnwMayKat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBAnwMayKat.CheckedChanged
        If Not CBAnwMayKat.Checked Then
            CBAnwKatALL.Checked = False
        End If
        SetAnwenderPermissions()
    End Sub

    ''' <summary>
    ''' The reverse side of the same rule: checking "all" also checks the single-category
    ''' permission.
    ''' </summary>
    Private Sub CBAnwKatALL_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBAnwKatALL.CheckedChanged
        If CBAnwKatALL.Checked Then
            CBAnwMayKat.Checked = True
        End If
        SetAnwenderPermissions()

    End Sub

    ''' <summary>
    ''' Keeps the rule that undoing all releases implies undoing one's own releases, mirroring the
    ''' category pair above.
    ''' </summary>
    Private Sub CBAnwMayUndoFreigabe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBAnwMayUndoFreigabe.CheckedChanged
        If Not CBAnwMayUndoFreigabe.Checked Then
            CBAnwMayUndoFreigabeAll.Checked = False
        End If
        SetAnwenderPermissions()
    End Sub

    Private Sub CBAnwMayUndoFreigabeAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBAnwMayUndoFreigabeAll.CheckedChanged
        If CBAnwMayUndoFreigabeAll.Checked Then
            CBAnwMayUndoFreigabe.Checked = True
        End If
        SetAnwenderPermissions()
    End Sub

#End Region

#Region "Prüfer"

    ''' <summary>
    ''' Works like the Anwender version, but has only two flags and no "all" variants, so these
    ''' checkboxes need no linking. The status controls are the same AnwenderStatusPerm type.
    ''' </summary>
    Private Sub SetPrueferPermissions()
        If Not DuringSet Then
            Dim username As String = TextBoxUsername.Text
            If TempConfig.IsSet(ConfigItem.Pruefer, username) Then
                Dim perms As PrueferPermissions = CType(TempConfig.AsObject(ConfigItem.Pruefer, username), PrueferPermissions)
                perms.MayDeleteStatus(0) = PrueferStatus0Perm.Permission
                perms.MayDeleteStatus(1) = PrueferStatus1Perm.Permission
                perms.MayDeleteStatus(2) = PrueferStatus2Perm.Permission
                perms.MayDeleteStatus(3) = PrueferStatus3Perm.Permission
                perms.MayDeleteStatus(4) = PrueferStatus4Perm.Permission
                perms.MayDeleteStatus(5) = PrueferStatus5Perm.Permission
                perms.MayKat = CBPruefMayKat.Checked
                perms.MayUndoFreigabe = CBPruefMayUndoFreigabe.Checked
                TempConfig.AsObject(ConfigItem.Pruefer, username) = perms
            Else
                Debug.Assert(False)
            End If
        End If
    End Sub


    Private Sub PrueferStatus5Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus5Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub PrueferStatus4Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus4Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub PrueferStatus3Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus3Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub PrueferStatus2Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus2Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub PrueferStatus1Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus1Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub PrueferStatus0Perm_PermissionChanged(ByVal Sender As FFprep.AnwenderStatusPerm) Handles PrueferStatus0Perm.PermissionChanged
        SetPrueferPermissions()
    End Sub

    Private Sub CBPruefMayKat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPruefMayKat.CheckedChanged
        SetPrueferPermissions()
    End Sub

    Private Sub CBPruefMayUndoFreigabe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBPruefMayUndoFreigabe.CheckedChanged
        SetPrueferPermissions()
    End Sub
#End Region

#Region "Viewer"

    ''' <summary>
    ''' The checkboxes are numbered from 1 while the array is indexed from 0, so
    ''' CheckBoxViewerStatus1 sets MayViewStatus(0) and CheckBoxViewerStatus6 sets MayViewStatus(5).
    ''' </summary>
    Private Sub SetViewerPermissions()
        If Not DuringSet Then
            Dim username As String = TextBoxUsername.Text
            If TempConfig.IsSet(ConfigItem.Viewer, username) Then
                Dim perms As ViewerPermissions = CType(TempConfig.AsObject(ConfigItem.Viewer, username), ViewerPermissions)
                perms.MayViewStatus(0) = CheckBoxViewerStatus1.Checked
                perms.MayViewStatus(1) = CheckBoxViewerStatus2.Checked
                perms.MayViewStatus(2) = CheckBoxViewerStatus3.Checked
                perms.MayViewStatus(3) = CheckBoxViewerStatus4.Checked
                perms.MayViewStatus(4) = CheckBoxViewerStatus5.Checked
                perms.MayViewStatus(5) = CheckBoxViewerStatus6.Checked
                TempConfig.AsObject(ConfigItem.Viewer, username) = perms
            Else
                Debug.Assert(False)
            End If
        End If
    End Sub


    Private Sub CheckBoxViewerStatus1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus1.CheckedChanged
        SetViewerPermissions()
    End Sub

    Private Sub CheckBoxViewerStatus2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus2.CheckedChanged
        SetViewerPermissions()
    End Sub

    Private Sub CheckBoxViewerStatus3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus3.CheckedChanged
        SetViewerPermissions()
    End Sub

    Private Sub CheckBoxViewerStatus4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus4.CheckedChanged
        SetViewerPermissions()
    End Sub

    Private Sub CheckBoxViewerStatus5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus5.CheckedChanged
        SetViewerPermissions()
    End Sub

    Private Sub CheckBoxViewerStatus6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxViewerStatus6.CheckedChanged
        SetViewerPermissions()
    End Sub
#End Region


    ''' <summary>
    ''' Stores the alias for the user in TextBoxUsername, skipping form-driven fills and an empty
    ''' user name. An empty name would write the value to the "" entry, which elsewhere holds global
    ''' settings such as DatabaseServer.
    ''' </summary>
    Private Sub TextBoxAlias_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxAlias.TextChanged
        If Not Me.DuringSet Then
            Dim username As String = TextBoxUsername.Text
            If Not username = "" Then
                TempConfig.AsString(ConfigItem.[Alias], username) = Me.TextBoxAlias.Text
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as the alias handler, for the e-mail address.
    ''' </summary>
    Private Sub TBEMail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBEMail.TextChanged
        If Not Me.DuringSet Then
            Dim username As String = TextBoxUsername.Text
            If Not username = "" Then
                TempConfig.AsString(ConfigItem.EMail, username) = Me.TBEMail.Text
            End If
        End If
    End Sub


    Private Sub BtnHinzufuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHinzufuegen.Click
        Dim NewUserName As String
        Dim Server As String
        ' The licence file name is derived from the database server stored under the "" user. A
        ' failed load leaves CurrentLicence as Nothing.
        Server = TempConfig.AsString(ConfigItem.DatabaseServer, "")
        If FastFinderCommons.Licence.CurrentLicence Is Nothing Then
            Try
                FastFinderCommons.Licence.CurrentLicence = New FastFinderCommons.Licence(FastFinderCommons.Licence.GetFilename(Server))
            Catch ex As Exception
                FastFinderCommons.Licence.CurrentLicence = Nothing
            End Try
        End If
        Dim AnzahlUser As Integer
        Dim AnzahlViewer As Integer
        ' If no licence is loaded, the member access throws and the catch sets -1. Each count
        ' falls back to -1 separately, which turns off the limit check below.
        Try
            AnzahlUser = FastFinderCommons.Licence.CurrentLicence.AnzahlUser()
        Catch ex As Exception
            AnzahlUser = -1
        End Try
        Try
            AnzahlViewer = FastFinderCommons.Licence.CurrentLicence.AnzahlViewer
        Catch ex As Exception
            AnzahlViewer = -1
        End Try

        Dim UF As New AddUserForm
        UF.ServerName = DLM.ServerName(False)
        Dim CurrentDomain As String
        CurrentDomain = DLM.ServerName(False)

        ' Collects the distinct domain prefixes, the text before the last backslash, from all
        ' loaded user names. The suggested domain becomes the prefix of the last such user in list
        ' order. Without any qualified name it stays at the server name from DLM.
        Dim users As New ArrayList(CType(TempConfig.LoadedUsers(), ICollection))

        Dim Domains As New ArrayList()
        Dim spl As Integer
        Dim Domain As String
        For Each User As String In users
            spl = User.LastIndexOf("\")
            If spl >= 0 Then
                Domain = User.Substring(0, spl)
                If Not Domains.Contains(Domain) Then
                    Domains.Add(Domain)
                End If
                CurrentDomain = Domain
            End If
        Next
        UF.Domains = Domains
        UF.UserName = CurrentDomain & "\"

        ' Both licence counts must be positive for the limit to apply. Example: 5 users plus 3
        ' viewers give 8, so a list of 12 rows (12 minus 4 is 8) blocks adding, while 11 rows
        ' still allow it.
        If (AnzahlUser > 0) And (AnzahlViewer > 0) Then
            If ListView1.Items.Count - 4 >= AnzahlUser + AnzahlViewer Then
                MsgBox("Es können keine weiteren Benutzer angelegt werden. Bitte die Lizenz erweitern.", MsgBoxStyle.Exclamation, "Lizenzprüfung")
                Exit Sub
            End If
        End If
        Dim selectedItem As ListViewItem
        If UF.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            NewUserName = UF.UserName
            ' A name counts as a duplicate only if it is among the loaded users and also has a
            ' User entry.
            If users.Contains(NewUserName) AndAlso TempConfig.IsSet(ConfigItem.User, NewUserName) Then
                MsgBox(String.Format("Es existiert bereits ein Benutzer mit dem Name '{0}'.", NewUserName), MsgBoxStyle.Critical, "Benutzer bereits vorhanden")
            Else
                ' The new user starts with the default User value, which the copy branch may then
                ' overwrite.
                TempConfig.AsObject(ConfigItem.User, NewUserName) = ConfigClass.DefaultValue(ConfigItem.User)
                ' In copy mode there must be a selected row. Rows tagged -1 are individual users,
                ' and other rows carry a UserGroup in their Tag.
                If BtnHinzufuegen.Text.Equals("Kopieren") Then
                    selectedItem = ListView1.SelectedItems(0)
                    If CInt(selectedItem.Tag) = -1 Then
                        Dim username As String = selectedItem.Text
                        'handle String configitems, though they have userGroup  !tag 
                        For Each item As ConfigItem In [Enum].GetValues(GetType(ConfigItem))
                            If TempConfig.IsSet(item, username) Then
                                If Not item = ConfigItem.EMail And Not item = ConfigItem.[Alias] And Not item = ConfigItem.Kuerzel Then
                                    TempConfig.AsObject(item, NewUserName) = TempConfig.AsObject(item, username)
                                End If
                            End If
                        Next
                    Else
                        ' Copying from a group row only assigns that group as the new user's User
                        ' value.
                        TempConfig.AsObject(ConfigItem.User, NewUserName) = CType(selectedItem.Tag, UserGroup)
                    End If
                End If

                ' The row is added, filled by SetUserItem and selected, which lets the selection
                ' handler load the new user into the controls.
                selectedItem = ListView1.Items.Add(NewUserName)
                SetUserItem(selectedItem, NewUserName)
                selectedItem.Selected = True
            End If
        End If

    End Sub

    Private Sub BtnEntfernen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEntfernen.Click
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            ' Only individual user rows (Tag -1) can be deleted; group rows are left alone. After
            ' confirmation, every configuration item set for that name is removed before the row
            ' goes away.
            If CInt(Item.Tag) = -1 Then
                Dim ergebnis As MsgBoxResult = MsgBox(String.Format("Benutzer '{0}' unwiederruflich löschen?", Item.Text), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Bestätigen")
                If ergebnis = MsgBoxResult.Yes Then
                    Dim which() As ConfigItem
                    which = CType([Enum].GetValues(GetType(ConfigItem)), ConfigItem())
                    For i As Integer = 0 To which.Length - 1
                        If TempConfig.IsSet(which(i), Item.Text) Then
                            TempConfig.Unset(which(i), Item.Text)
                        End If
                    Next
                    ListView1.Items.Remove(Item)
                End If
            End If
        End If

    End Sub

    Private Sub TempConfig_ValueChanged(ByVal Sender As FastFinderCommons.Configuration.ConfigClass, ByVal which As FastFinderCommons.Configuration.ConfigItem) Handles TempConfig.ValueChanged
        ' Any change to TempConfig enables OK.
        Me.BtnOK.Enabled = True
    End Sub

    Private Sub TempConfig_ValueChangedEx(ByVal Sender As FastFinderCommons.Configuration.ConfigClass, ByVal which As FastFinderCommons.Configuration.ConfigItem, ByVal UserName As String, ByVal NewValue As Object) Handles TempConfig.ValueChangedEx
        ' Records each user name at most once when its User entry changes, whether by adding,
        ' copying or editing.
        If which = ConfigItem.User Then
            If Not UpdateDatabaseUsers.Contains(UserName) Then
                UpdateDatabaseUsers.Add(UserName)
            End If
        End If
    End Sub

#End Region

#Region "Allgemein"

    Private Sub BtnWatchFolderSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnWatchFolderSelect.Click
        ' FolderBrowserDialog1 is shared by all path buttons. When the text box is empty, the
        ' dialog therefore opens at whatever path it last held. The text box changes only on OK.
        With FolderBrowserDialog1
            If TextBoxWatchFolder.Text <> "" Then
                .SelectedPath = TextBoxWatchFolder.Text
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxWatchFolder.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub BtnLizenzpfad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLizenzpfad.Click
        With FolderBrowserDialog1
            If Me.TBLizenzpfad.Text <> "" Then
                .SelectedPath = TBLizenzpfad.Text
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TBLizenzpfad.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub ShowPassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPassword.CheckedChanged
        ' Unmasks the SMTP password while the checkbox is checked.
        smtpPasswort.UseSystemPasswordChar = Not ShowPassword.Checked
    End Sub

    ''' <summary>
    ''' Same browse pattern as the watch folder, for the first special table path; the next two
    ''' buttons repeat it for paths 2 and 3.
    ''' </summary>
    Private Sub BtnSondertabelle1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSondertabelle1.Click
        With FolderBrowserDialog1
            If Me.TextBoxSpecial1Path.Text <> "" Then
                .SelectedPath = TextBoxSpecial1Path.Text
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxSpecial1Path.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub BtnSondertabelle2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSondertabelle2.Click
        With FolderBrowserDialog1
            If Me.TextBoxSpecial2Path.Text <> "" Then
                .SelectedPath = TextBoxSpecial2Path.Text
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxSpecial2Path.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub BtnSondertabelle3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSondertabelle3.Click
        With FolderBrowserDialog1
            If Me.TextBoxSpecial3Path.Text <> "" Then
                .SelectedPath = TextBoxSpecial3Path.Text
            End If
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxSpecial3Path.Text = .SelectedPath
            End If
        End With
    End Sub

#End Region

End Class
