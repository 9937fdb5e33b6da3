' Tests for FFprep's configuration dialog and for backing up and restoring DLM_Ini2. Each test
' starts a form action through Drive and passes it a chain of steps; each step gets the form on
' top and returns False when that form is not the one it waits for. The configuration test then
' checks the stored settings with a fresh ConfigClass.Load and checks the server's logins and
' users through SQLDMO. The backup test compares sorted snapshots of DLM_Ini2 taken before the
' backup and after the restore, and ChooseFile fills in the file dialog.
Imports FastFinderCommons
Imports FastFinderCommons.Configuration

''' <summary>
''' FFprep's configuration dialog (job P5) and the backup and restore of DLM_Ini2 (P6, P7), driven
''' through the forms' own controls against the server stand-in. No licence file is present, so the
''' dialog runs on its no-licence path.
''' </summary>
Public Class PrepConfigTests

    ''' <summary>
    ''' Opens a SQLDMO connection to the DLM's server with Windows authentication; each caller
    ''' closes it itself.
    ''' </summary>
    Private Shared Function Connect(ByVal dlm As DLM) As SQLDMO.SQLServer
        Dim server As New SQLDMO.SQLServer
        server.LoginSecure = True
        server.Connect(dlm.ServerName)
        Return server
    End Function

    <Fact>
    Public Sub P5_AddUserWithSettings_ThenRemove()
        Dim dlm As DLM = OpenDLM()
        Dim user As String = "TESTDOM\u" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim watch As String = "X:\Watch\" & user.Substring(9)

        Drive(Sub() Call New FFprep.ConfigForm().Execute(dlm),
              Function(f) TypeOf f Is FFprep.ConfigForm AndAlso Find(Of Button)(f, "BtnHinzufuegen").Text <> "Kopieren" AndAlso Click(f, "BtnHinzufuegen"),
              Function(f)
                  If Not TypeOf f Is FFprep.AddUserForm Then Return False
                  ' The name goes straight into AddUserForm's UserName property instead of through
                  ' a text box.
                  CType(f, FFprep.AddUserForm).UserName = user
                  Return Click(f, "ButtonOK")
              End Function,
              Function(f)
                  If Not TypeOf f Is FFprep.ConfigForm Then Return False
                  ' Back on the configuration form, the new user must already be selected in the
                  ' edit fields.
                  Assert.Equal(user, Find(Of TextBox)(f, "TextBoxUsername").Text)
                  Find(Of ComboBox)(f, "ComboBoxGroup").SelectedIndex = UserGroup.Anwender
                  Find(Of CheckBox)(f, "CBStandardBeibehalten").Checked = False
                  Find(Of RadioButton)(Find(Of Control)(f, "AnwenderStatus3Perm"), "RadioButtonDB").Checked = True
                  Find(Of CheckBox)(f, "CBAnwKatALL").Checked = True
                  Find(Of TextBox)(f, "TBEMail").Text = "anna@example.com"
                  Find(Of TextBox)(f, "TextBoxAlias").Text = "Anna"
                  Find(Of TextBox)(f, "TextBoxWatchFolder").Text = watch
                  Return Click(f, "BtnOK")
              End Function)

        Dim config As New ConfigClass()
        ' A new load from SQL shows what BtnOK actually stored, not what the form still holds.
        config.Load(dlm.sqlConnection, user)
        Assert.Equal(UserGroup.Anwender, CType(config.AsInteger(ConfigItem.CurrentUserGroup), UserGroup))
        Dim perms As AnwenderPermissions = CType(config.AsObject(ConfigItem.AnwenderPermissions), AnwenderPermissions)
        Assert.Equal(DeletePermission.Database, perms.MayDeleteStatus(3))
        Assert.True(perms.MayKatAll AndAlso perms.MayKat)
        Assert.Equal("anna@example.com", config.AsString(ConfigItem.ADMailAddy_51))
        Assert.Equal("Anna", config.AsString(ConfigItem.User_UserNameFull))
        Assert.Equal(watch, config.AsString(ConfigItem.UeberwachtesVerzeichnis))
        Dim server As SQLDMO.SQLServer = Connect(dlm)
        ' Adding a user must also create a database user in the DLM_SldEdgeUsers role.
        Assert.True(server.Databases.Item(DLM.DatabaseName).Users.Item(user).IsMember("DLM_SldEdgeUsers"))
        server.Close()

        Drive(Sub() Call New FFprep.ConfigForm().Execute(dlm),
              Function(f)
                  If Not TypeOf f Is FFprep.ConfigForm Then Return False
                  ' First throws if the user is missing from ListView1, which fails the test at
                  ' once.
                  Find(Of ListView)(f, "ListView1").Items.Cast(Of ListViewItem).First(Function(it) it.Text = user).Selected = True
                  Return Click(f, "BtnEntfernen")
              End Function,
              Function(f) Answer(f, "Yes"),
              Function(f) TypeOf f Is FFprep.ConfigForm AndAlso Click(f, "BtnOK"))

        config.Load(dlm.sqlConnection, user)
        ' After removal the user's group setting must no longer be stored.
        Assert.False(config.IsSet(ConfigItem.User_Gruppe, user))
        server = Connect(dlm)
        Dim names As New List(Of String)
        ' SQLDMO collections are indexed from 1, so both loops run 1 To Count.
        For i As Integer = 1 To server.Logins.Count
            names.Add(server.Logins.Item(i).Name)
        Next
        ' Logins and database users go into one list, so a single DoesNotContain checks that both
        ' are gone.
        For i As Integer = 1 To server.Databases.Item(DLM.DatabaseName).Users.Count
            names.Add(server.Databases.Item(DLM.DatabaseName).Users.Item(i).Name)
        Next
        server.Close()
        Assert.DoesNotContain(user, names)
    End Sub

    <Fact>
    Public Sub P6_P7_BackupThenRestore_GivesBackTheRows()
        Dim dlm As DLM = OpenDLM()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "ff" & Guid.NewGuid().ToString("N") & ".dat")
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, Nothing)
        ' Setting a known global value before the backup makes sure the backup holds a row this
        ' test controls.
        config.AsString(ConfigItem.Special1Name, ConfigClass.GlobalUser) = "vor der Sicherung"
        config.Save(dlm)
        ' This snapshot is what the restore must give back exactly.
        Dim before As List(Of String) = Ini2Rows(dlm)

        Dim main As New FFprep.MainForm
        Try
            main.Show()
            Drive(Sub() Click(main, "BTNBackupIni"), Function(f) ChooseFile(f, file, "Save"))
            ' The backup must have written a non-empty file.
            Assert.True(New IO.FileInfo(file).Length > 0)

            config.AsString(ConfigItem.Special1Name, ConfigClass.GlobalUser) = "nach der Sicherung"
            config.AsString(ConfigItem.Special2Name, ConfigClass.GlobalUser) = "neu"
            config.Save(dlm)
            Assert.NotEqual(before, Ini2Rows(dlm))

            Drive(Sub() Click(main, "BTNRestoreIni"), Function(f) ChooseFile(f, file, "Open"))
            ' Exact equality means the restore must also undo any row the later Save added or
            ' changed, not just Special1Name.
            Assert.Equal(before, Ini2Rows(dlm))
        Finally
            ' Runs even when an assertion fails, so the form is disposed and the temporary file
            ' removed.
            main.Dispose()
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>A file dialog: types File into its file name box and clicks Button.</summary>
    Private Shared Function ChooseFile(ByVal f As Form, ByVal File As String, ByVal Button As String) As Boolean
        ' The save or open dialog is recognised by a ComboBox already holding
        ' "BUP_DLM_SldEdge_Konfig.dat". Any other form returns False, so the step waits.
        Dim box As ComboBox = AllControls(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.Text = "BUP_DLM_SldEdge_Konfig.dat")
        If box Is Nothing Then Return False
        box.Text = File
        Return Answer(f, Button)
    End Function

    ''' <summary>
    ''' Walks the control tree depth-first, yielding each control before its descendants.
    ''' </summary>
    Private Shared Iterator Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grandchild As Control In AllControls(child)
                Yield grandchild
            Next
        Next
    End Function

    Private Shared Function Ini2Rows(ByVal dlm As DLM) As List(Of String)
        Dim rows As New List(Of String)
        Using reader As SqlDataReader = New SqlCommand("SELECT Benutzer, Name, AsBoolean, AsInteger, AsString, AsObject FROM DLM_Ini2", dlm.sqlConnection).ExecuteReader()
            Do While reader.Read()
                ' Convert.ToString turns DBNull into an empty string, so a null column shows as an
                ' empty field between the "|" separators.
                rows.Add(String.Join("|", Enumerable.Range(0, 6).Select(Function(i) Convert.ToString(reader.GetValue(i)))))
            Loop
        End Using
        ' Sorting removes any dependence on the order in which SQL returns rows, so two snapshots
        ' compare equal when they hold the same rows.
        rows.Sort()
        Return rows
    End Function

End Class
