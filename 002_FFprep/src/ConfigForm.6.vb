Option Explicit On 

Imports FastFinderCommons.Utils
Imports FastFinderCommons.Configuration
Imports SldWorks = SolidEdgeFramework
Imports SqlWorks = SQLDMO
Imports FastFinderCommons
Imports System.Windows.Forms

Partial Public Class ConfigForm
    Inherits System.Windows.Forms.Form

#Region " DB Server Add / Remove "
    Private Sub UpdateDBUser(ByVal Server As SQLDMO.SQLServer, ByVal DB As SQLDMO._Database, ByVal UserName As String, ByVal Group As FastFinderCommons.Configuration.UserGroup)

        Dim ApartAction As String = "GlobalUpdateDBUser"
        Try
            ApartAction = "Sicherheit/Benutzernamen"
            ' ermittle ob der Login namens UserName beim OBDC Server existiert
            Dim UserExists As Boolean = False

            Dim i As Integer
            For i = 1 To Server.Logins.Count
                If Server.Logins.Item(i).Name.ToLower() = UserName.ToLower() Then
                    UserExists = True
                    Exit For
                End If
            Next

            If Not UserExists Then
                ' A failed login creation is ignored, and the method carries on with the database
                ' user and role steps.
                Try
                    Dim login As New SQLDMO.LoginClass
                    login.Name = UserName
                    ' The login's default database is set to master.
                    login.Database = "master"   ' for SQL 7.0
                    login.Type = SQLDMO.SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser
                    Server.Logins.Add(login)
                Catch ex As Exception
                End Try
            End If


            ApartAction = "Eventuell DB - Benutzer hinzufügen"
            ' exisitiert der User in dieser Datenbank?
            Dim User As SQLDMO._User = Nothing
            ' A database user counts as a match when either its Login or its Name equals UserName,
            ' ignoring case. Users without a Login are skipped for the first test.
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

            ' If Add fails, User keeps the Login and Name set here, so the role steps below still
            ' run against UserName.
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
                If Group <> FastFinderCommons.Configuration.UserGroup.SystemAdmins Then
                    Dim _reason As String = ""
                    ' For an existing dbo or sa user the method returns here, so no server or
                    ' database role is changed for them.
                    If User.Name = "dbo" Then _reason = ", da dieser Benutzer der Besitzer der Datenbank ist" _
                    Else If User.Name = "sa" Then _reason = ", da dieser Benutzer Systemadministrator ist"

                    If _reason <> "" Then
                        MsgBox(String.Format("Der Datenbank-Zugriff des Benutzers {0} kann nicht eingeschränkt werden{1}. Die FastFinder-Benutzergruppe wird zwar geändert, jedoch können unerlaubte Zugriffe dieses Benutzers nicht vollständig verhindert werden.", UserName, _reason), MsgBoxStyle.Exclamation)
                        Return
                    End If
                End If
            End If

            ' This prompt comes after the login and database user may already have been created.
            ' Cancelling skips only the server and database role changes.
            ApartAction = "Sicherheitsabfrage"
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

            ' Membership in sysadmin follows the group both ways. A failure, such as dropping a
            ' non-member, is ignored.
            Try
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
                ' Enum values go through Byte, and groups without a role name are skipped.
                For Each v As Byte In System.Enum.GetValues(GetType(FastFinderCommons.Configuration.UserGroup))
                    Select Case CType(v, FastFinderCommons.Configuration.UserGroup)
                        Case FastFinderCommons.Configuration.UserGroup.Anwender
                            UserGroup = "GARRIVAN_SldEdgeUsers"
                        Case FastFinderCommons.Configuration.UserGroup.Prüfer
                            UserGroup = "GARRIVAN_SldEdgePruefer"
                        Case FastFinderCommons.Configuration.UserGroup.Viewer
                            UserGroup = "GARRIVAN_SldEdgeViewers"
                        Case FastFinderCommons.Configuration.UserGroup.SystemAdmins
                            UserGroup = "db_owner"
                        Case Else
                            Continue For
                    End Select

                    ' The target group's role is added and every other mapped role is dropped, so
                    ' the user ends up in exactly one of these four roles. Drop failures are
                    ' ignored one by one, for example when the user was not a member, while a
                    ' failed AddMember ends the loop through the outer handler.
                    If v = Group Then
                        ' The database owner is never added to a role.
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
            ExceptionBox(ApartAction, ex)
        End Try
    End Sub

    Private Sub RemoveDBUser(ByVal Server As SQLDMO.SQLServer, ByVal DB As SQLDMO._Database, ByVal UserName As String)

        If UserName.ToLower().EndsWith(System.Environment.UserName.ToLower()) Then
            If MsgBox("Wollen Sie sich selber entfernen ?", MsgBoxStyle.OkCancel, "Achtung Vorsicht") = MsgBoxResult.Ok Then
            Else
                Return
            End If
        End If

        Dim i As Integer
        Try
            ' Only a database user whose Login equals UserName exactly, including case, is
            ' removed. The loop stops right after Remove, so the shifted collection is not walked
            ' again.
            For i = 1 To DB.Users.Count
                If DB.Users.Item(i).Login = UserName Then
                    DB.Users.Item(i).Remove() ' wozu die Kollektion updaten lassen. sparen wir uns
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Fehler beim Entfernen des Benutzers")
            Return
        End Try

        Try
            Dim UserGroup As String = "sysadmin"
            Server.ServerRoles.Item(UserGroup).DropMember(UserName)
        Catch ex As Exception
        End Try

        ' Login removal has no handler here, so a failure goes to the caller.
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
    ''' Each Assign method loads the current global value into the control and keeps the ConfigItem
    ''' in Tag, so one shared handler can write changes back. DuringInit suppresses those
    ''' write-backs while the form fills the controls.
    ''' </summary>
    Private Sub AssignStringList(ByVal List As StringListEditControl, ByVal CI As ConfigItem)
        List.Items = TempConfig.AsObject(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        List.Tag = CI

        AddHandler List.ItemsChanged, AddressOf StringList_Changed
    End Sub

    Private Sub StringList_Changed(ByVal Sender As StringListEditControl)
        If DuringInit Then Return
        ' Copying into an ArrayList lets the value be stored as a String array.
        Dim sl As New ArrayList(Sender.Items)

        TempConfig.AsObject(Sender.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = sl.ToArray(GetType(String))
    End Sub

    Private Sub AssignTextBox(ByVal TextBox As System.Windows.Forms.TextBox, ByVal CI As ConfigItem)
        TextBox.Text = TempConfig.AsString(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        TextBox.Tag = CI
        AddHandler TextBox.TextChanged, AddressOf TextBox_Changed
    End Sub

    Private Sub TextBox_Changed(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Not DuringInit Then
            Dim tb As System.Windows.Forms.TextBox = Sender
            TempConfig.AsString(tb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = tb.Text
        End If
    End Sub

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

    Private Sub AssignComboBox(ByVal ComboBox As System.Windows.Forms.ComboBox, ByVal CI As ConfigItem)
        Dim val As String = TempConfig.AsString(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        ' A DropDownList cannot show free text, so a stored value that is not in the list is added
        ' as an item and selected.
        If ComboBox.Items.Contains(val) Then
            ComboBox.SelectedIndex = ComboBox.Items.IndexOf(val)
        Else
            If ComboBox.DropDownStyle = ComboBoxStyle.DropDownList Then
                ComboBox.SelectedIndex = ComboBox.Items.Add(val)
            Else : ComboBox.Text = val
            End If
        End If
        ComboBox.Tag = CI
        ' Both events write the value back, covering typed text as well as picked items.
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
            TempConfig.AsString(cb.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = cb.Items(cb.SelectedIndex)
        End If
    End Sub

    Private Sub AssignRadioButton(ByVal RadioButton As System.Windows.Forms.RadioButton, ByVal CI As ConfigItem, ByVal value As Integer)
        RadioButton.Checked = (TempConfig.AsInteger(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = value)
        ' The Tag pairs the ConfigItem with the integer this button stands for, which the handler
        ' stores.
        RadioButton.Tag = New DictionaryEntry(CI, value)
        AddHandler RadioButton.CheckedChanged, AddressOf RadioButton_Changed
    End Sub

    Private Sub RadioButton_Changed(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim rb As RadioButton = Sender
            Dim v As DictionaryEntry = rb.Tag
            TempConfig.AsInteger(v.Key, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = v.Value
        End If
    End Sub

    Private Sub AssignNumericalUpDown(ByVal NumericUpDown As System.Windows.Forms.NumericUpDown, ByVal CI As ConfigItem)
        ' NumericUpDown.Value throws if the stored integer lies outside the control's Minimum and
        ' Maximum, so those must be set before this call.
        NumericUpDown.Value = TempConfig.AsInteger(CI, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
        NumericUpDown.Tag = CI
        AddHandler NumericUpDown.ValueChanged, AddressOf NumericalUpDown_Changed
    End Sub

    Private Sub NumericalUpDown_Changed(ByVal Sender As Object, ByVal e As EventArgs)
        If Not DuringInit Then
            Dim ud As NumericUpDown = Sender
            TempConfig.AsInteger(ud.Tag, FastFinderCommons.Configuration.ConfigClass.GlobalUser) = Convert.ToInt32(ud.Value)
        End If
    End Sub
#End Region

#Region "Benutzer-Registerkarten"

    Private Sub SetUserItem(ByVal Item As ListViewItem, ByVal UserName As String)
        Dim Group As FastFinderCommons.Configuration.UserGroup = CType(TempConfig.AsObject(ConfigItem.User_Gruppe, UserName), Byte)
        Item.SubItems.Clear()
        Item.Text = UserName
        Item.SubItems.Add(FastFinderCommons.Configuration.UserGroupDescription(Group))
        ' -1 in Tag marks a real user and is tested by the selection and group handlers.
        Item.Tag = -1
    End Sub

    Private Sub SetDefaultUserItem(ByVal Item As ListViewItem, ByVal Group As FastFinderCommons.Configuration.UserGroup)
        Dim sGroup As String = FastFinderCommons.Configuration.UserGroupDescription(Group)
        ' With item style off for sub-items, DefaultUserFont applies only to the name column.
        Item.UseItemStyleForSubItems = False
        Item.SubItems.Clear()
        Item.Text = String.Format("Standard {0}", sGroup)
        Item.SubItems.Add(sGroup)
        Item.Font = DefaultUserFont
        ' The standard row keeps its group in Tag instead of -1.
        Item.Tag = Group
    End Sub

    Private Sub ColumnClick(ByVal o As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Any column toggles the order. Without a custom sorter, ListView sorts by item text only.
        If ListView1.Sorting <> SortOrder.Ascending Then
            ListView1.Sorting = SortOrder.Ascending
        Else
            ListView1.Sorting = SortOrder.Descending
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged

        DuringSet = True
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            Dim UserName As String
            Dim Email As String
            Dim [Alias] As String
            Dim Gruppe As FastFinderCommons.Configuration.UserGroup
            ' A Tag of -1 marks a real user row. The standard rows carry their UserGroup in Tag
            ' and are shown read-only with the global settings.
            If CInt(Item.Tag) = -1 Then
                UserName = Item.Text
                Gruppe = CType(TempConfig.AsObject(ConfigItem.User_Gruppe, UserName), Byte)
                ' The combo box item order must match the UserGroup values. Setting the index
                ' fires ComboBoxGroup_SelectedIndexChanged, which writes nothing when the group is
                ' unchanged.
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
                ' Rewrites the row so its group column follows the stored group.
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

            Select Case Gruppe
                Case FastFinderCommons.Configuration.UserGroup.Anwender
                    Dim perm As FastFinderCommons.Configuration.AnwenderPermissions
                    ' Without permissions of their own, a user sees the global defaults with the
                    ' group box disabled and "keep standard" checked.
                    If TempConfig.IsSet(ConfigItem.User_Permissions_Anwender, UserName) Then
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Anwender, UserName)
                        CBStandardBeibehalten.Checked = False
                        GroupBoxAnwender.Enabled = True
                    Else
                        perm = TempConfig.AsObject(ConfigItem.User_Permissions_Anwender, FastFinderCommons.Configuration.ConfigClass.GlobalUser)
                        CBStandardBeibehalten.Checked = True
                        GroupBoxAnwender.Enabled = False
                    End If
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
        ' The counts start below zero so that three rows not reading "Betrachter" and one row
        ' reading it are never counted. For example, 5 rows with one "Betrachter" give AppAUser =
        ' 1 and AppAViewer = 0.
        Dim AppAUser As Integer = -3
        Dim AppAViewer As Integer = -1
        For i As Integer = 0 To ListView1.Items.Count - 1
            ' Viewers are told apart only by the text in the second column, so the group
            ' description shown there decides which count a row adds to.
            If ListView1.Items(i).SubItems(1).Text = "Betrachter" Then
                AppAViewer += 1
            Else : AppAUser += 1
            End If
        Next
        ' Add is enabled again on every call and is only disabled below when a licence limit is
        ' exceeded.
        BtnHinzufuegen.Enabled = True
        Dim appinstalldir As String = TempConfig.AsString(ConfigItem.App_InstallVerzeichnis, "")
        ' The licence is loaded once and cached. If loading fails it stays Nothing and no count
        ' check is made.
        If Licence.CurrentLicence Is Nothing Then
            Try
                Licence.CurrentLicence = New Licence(Licence.GetFilename(appinstalldir))
            Catch ex As Exception
                Licence.CurrentLicence = Nothing
            End Try
        End If
        If Not Licence.CurrentLicence Is Nothing Then
            If Licence.CurrentLicence.AnzahlUser < AppAUser Then
                ' A licence limit of zero or less is never enforced. An exceeded limit disables
                ' both Add and OK until a later selection recounts.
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

    Private Sub ComboBoxGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroup.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            Dim Item As ListViewItem = ListView1.SelectedItems(0)
            ' Group changes are stored only for real user rows. After a change the selection
            ' handler runs again to refresh the panel, the row text and the licence counts.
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
