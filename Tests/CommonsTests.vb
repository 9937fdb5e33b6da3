' Checks the settings store and the licence check against a live database and the file system. One
' ConfigClass saves values for a user and for GlobalUser to DLM_Ini2, and a second one loads them
' again. Each settings test removes GlobalUser's value at its end, so later runs start without it.
' The licence test expects both a missing file and an unverified signature to throw.
Imports FastFinderCommons
Imports FastFinderCommons.Configuration

''' <summary>
''' The settings store of FastFinderCommons against the server stand-in: what one ConfigClass saves
''' to DLM_Ini2 another loads again, and a user without a value of his own gets GlobalUser's.
''' </summary>
Public Class CommonsTests

    <Fact>
    Public Sub SavedValuesOfUserAndGlobalUserLoadAgain()
        Dim dlm As DLM = OpenDLM()
        ' A new name on every run means no row from an earlier run can answer for this user.
        Dim user As String = "TEST\" & Guid.NewGuid().ToString("N")
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, user)
        Dim perms As New PrueferPermissions With {.MayUndoFreigabe = True}
        perms.MayDeleteStatus(4) = DeletePermission.DatabaseAndFile
        config.AsObject(ConfigItem.Pruefer, user) = perms
        config.AsInteger(ConfigItem.User_Gruppe, user) = UserGroup.Prüfer
        config.AsString(ConfigItem.Special3Path, ConfigClass.GlobalUser) = "X:\Sonder"
        ' One Save writes the user's values and GlobalUser's value together.
        config.Save(dlm)

        Dim loaded As New ConfigClass()
        loaded.Load(dlm.sqlConnection, user)
        Dim back As PrueferPermissions = CType(loaded.AsObject(ConfigItem.PrueferPermissions), PrueferPermissions)
        Assert.True(back.MayUndoFreigabe)
        Assert.Equal(DeletePermission.DatabaseAndFile, back.MayDeleteStatus(4))
        Assert.Equal(UserGroup.Pruefer, CType(loaded.AsInteger(ConfigItem.CurrentUserGroup), UserGroup))
        Assert.Equal("X:\Sonder", loaded.AsString(ConfigItem.Special3Path, ConfigClass.GlobalUser))

        ' GlobalUser's value is seen by every user, so it is unset and saved again to keep the
        ' other tests unaffected.
        loaded.Unset(ConfigItem.Special3Path, ConfigClass.GlobalUser)
        loaded.Save(dlm)
    End Sub

    <Fact>
    Public Sub UserWithoutOwnValueGetsGlobalUsersValue()
        Dim dlm As DLM = OpenDLM()
        Dim user As String = "TEST\" & Guid.NewGuid().ToString("N")
        Dim config As New ConfigClass()
        config.Load(dlm.sqlConnection, Nothing)
        config.AsString(ConfigItem.Special3Name, ConfigClass.GlobalUser) = "Normteile"
        config.AsString(ConfigItem.Special3Name, user) = "Eigene"
        config.Save(dlm)

        Dim loaded As New ConfigClass()
        ' Loaded for the login, the read falls back to GlobalUser's value while IsSet reports no
        ' value of the login's own. Reloading the same object for user then gives his own value.
        loaded.Load(dlm.sqlConnection, dlm.LoginName)
        Assert.Equal("Normteile", loaded.AsString(ConfigItem.Special3Name, dlm.LoginName))
        Assert.False(loaded.IsSet(ConfigItem.Special3Name))
        loaded.Load(dlm.sqlConnection, user)
        Assert.Equal("Eigene", loaded.AsString(ConfigItem.Special3Name))

        loaded.Unset(ConfigItem.Special3Name, ConfigClass.GlobalUser)
        loaded.Save(dlm)
    End Sub

    <Fact>
    Public Sub LicenceFileWithoutTheVendorsSignatureIsRefused()
        Dim folder As String = NewFolder("licence-")
        ' Nothing has been written yet, so reading the file throws before any check.
        Assert.ThrowsAny(Of Exception)(Function() New Licence(Licence.GetFilename(folder)))
        ' Well-formed lines with a 256-byte signature that was not made with the vendor's key must
        ' be refused as well.
        IO.File.WriteAllText(Licence.GetFilename(folder), "AnzahlUser=99" & vbLf & "AnzahlViewer=99" & vbLf & "Signatur=" & Convert.ToBase64String(New Byte(255) {}) & vbLf)
        Assert.ThrowsAny(Of Exception)(Function() New Licence(Licence.GetFilename(folder)))
    End Sub

End Class
