Namespace Configuration

    ''' <summary>
    ''' User groups, ordered by rights: a higher value has the rights of the lower ones. The values
    ''' run 0, 1, 2 ... without gaps, because ConfigForm uses a group's value as its combo index.
    ''' The other names are the ones the parts use for the same groups.
    ''' </summary>
    Public Enum UserGroup
        Viewer = 0
        Anwender = 1
        Prüfer = 2
        SystemAdmins = 3
        Guest = Viewer
        Edit = Anwender
        Pruefer = Prüfer
        Inactive = Prüfer
        Admin = SystemAdmins
        Master = SystemAdmins
        Konstrukteur = SystemAdmins
    End Enum

    ''' <summary>
    ''' Document state kept by DLM in the custom property DLM_Status; Undefined means not managed.
    ''' 0 to 3 are the states in which the same numbers are shown as Status0Text to Status3Text.
    ''' </summary>
    Public Enum DocStatus
        Undefined = -1
        InWork = 0
        IPVerteilt = 1
        Geprueft = 2
        Freigegeben = 3
    End Enum

    ''' <summary>
    ''' Kind of category table. Each kind has a second name used by FFprep.
    ''' </summary>
    Public Enum KatType
        Unsupported = 0
        Part = 1
        Assembly = 2
        Draft = 3
        Bauteile = Part
        Baugruppen = Assembly
        Zeichnungen = Draft
    End Enum

    ''' <summary>
    ''' What a user may delete of a document in a given state: nothing, the database entry, or the
    ''' database entry and the file in the folder.
    ''' </summary>
    Public Enum DeletePermission
        Disabled = 0
        Database = 1
        DatabaseAndFile = 2
    End Enum

    ''' <summary>
    ''' Functions of the configuration namespace.
    ''' </summary>
    Public Module ConfigurationFunctions

        ''' <summary>
        ''' The German name of a group as shown in the user list.
        ''' </summary>
        Public Function UserGroupDescription(ByVal Group As UserGroup) As String
            Select Case Group
                Case UserGroup.Viewer
                    Return "Betrachter"
                Case UserGroup.Anwender
                    Return "Anwender"
                Case UserGroup.Prüfer
                    Return "Prüfer"
                Case UserGroup.SystemAdmins
                    Return "Administrator"
                Case Else
                    Return "Gruppe " & CInt(Group).ToString()
            End Select
        End Function

        ''' <summary>
        ''' The culture in which decimal values (Hauptwerte, weight) are written to and read from
        ''' document properties, the same on every computer.
        ''' </summary>
        Public Function GetDecimalCulture() As Globalization.CultureInfo
            Return Globalization.CultureInfo.GetCultureInfo("de-DE")
        End Function

    End Module

End Namespace
