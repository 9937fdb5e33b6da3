' Keeps every user's settings in memory between a Load from the SQL table DLM_Ini2 and a Save back
' to it, and also reads and writes the SQL Server name under the current Windows user's registry.
' Load fills Values with one dictionary per user and clears Changed. The As... properties read
' through GetValue, which tries the named or current user, then GlobalUser, then DefaultValue.
' They write through SetValue, which converts the value with ToStored and records the setting in
' Changed. Save replays only those recorded settings, as a delete followed by an insert, and then
' clears Changed. Before any Load, every read returns DefaultValue.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml
Imports Microsoft.Win32

Namespace Configuration

    ''' <summary>
    ''' The settings of all users, kept in the table DLM_Ini2 (Benutzer, Name, AsBoolean, AsInteger,
    ''' AsString, AsObject): one row per user and setting, with exactly one of the four value
    ''' columns filled. A user's value falls back to the value of GlobalUser, and that to
    ''' DefaultValue. Objects (string lists, permissions) are stored in AsObject as their type name
    ''' followed by their data contract XML.
    ''' </summary>
    Public Class ConfigClass
        ''' <summary>The user name under which the settings for everybody are stored.</summary>
        Public Const GlobalUser As String = ""

        ''' <summary>
        ''' The key lies under HKEY_CURRENT_USER, so each Windows user has a server name of their
        ''' own; ReadServername and WriteServername share it.
        ''' </summary>
        Private Const RegistryKeyName As String = "Software\FastFinder"
        Private Const RegistryServerName As String = "ServerName"

        ''' <summary>
        ''' MarkChanged raises both events together, and only SetValue and Unset call it; Load and
        ''' Save raise neither.
        ''' </summary>
        Public Event ValueChanged(ByVal Sender As ConfigClass, ByVal which As ConfigItem)
        Public Event ValueChangedEx(ByVal Sender As ConfigClass, ByVal which As ConfigItem, ByVal UserName As String, ByVal NewValue As Object)

        ''' <summary>Values by user and setting: Boolean, Integer, String or StoredObject.</summary>
        Private Values As New Dictionary(Of String, Dictionary(Of ConfigItem, Object))(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Settings changed since the last Load or Save, by user.</summary>
        Private Changed As New Dictionary(Of String, HashSet(Of ConfigItem))(StringComparer.OrdinalIgnoreCase)
        ''' <summary>The user meant when a call gives no user (Nothing).</summary>
        Private CurrentUser As String = DLM.CurrentLoginName()

        ''' <summary>Name of each setting in DLM_Ini2: the first declared name of its value.</summary>
        Private Shared ReadOnly StorageName As New Dictionary(Of ConfigItem, String)
        ''' <summary>Every name of a setting, aliases included.</summary>
        Private Shared ReadOnly ItemByName As New Dictionary(Of String, ConfigItem)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Builds both name tables from the public constants of the ConfigItem enum. Names with the
        ''' same value are aliases. The first such name that GetFields returns keeps StorageName, so
        ''' Save writes only that name. ItemByName maps every name, so Load reads rows stored under
        ''' any of them.
        ''' </summary>
        Shared Sub New()
            For Each field As FieldInfo In GetType(ConfigItem).GetFields(BindingFlags.Public Or BindingFlags.Static)
                Dim item As ConfigItem = CType(field.GetValue(Nothing), ConfigItem)
                ' The ContainsKey guard is needed because Add would throw on the second name of an
                ' alias; the indexer on the next line simply overwrites.
                If Not StorageName.ContainsKey(item) Then StorageName.Add(item, field.Name)
                ItemByName(field.Name) = item
            Next
        End Sub

        ''' <summary>An object value as it is stored: its serialized text.</summary>
        Private Class StoredObject
            ''' <summary>
            ''' Holds the output of Serialize, the type's full name followed by XML. It is turned
            ''' back into an object only by GetValue.
            ''' </summary>
            Public ReadOnly Text As String
            Public Sub New(ByVal Text As String)
                Me.Text = Text
            End Sub
        End Class

#Region "Load and save"

        ''' <summary>
        ''' Loads the settings of User and of GlobalUser, or of all users when User is Nothing.
        ''' User becomes the user of calls that name none; with Nothing that is the login name.
        ''' </summary>
        Public Sub Load(ByVal Connection As SqlConnection, ByVal User As String)
            ' Clearing both tables drops any changes not yet saved, and forgets users who are not
            ' in the new result.
            Values.Clear()
            Changed.Clear()
            CurrentUser = If(User, DLM.CurrentLoginName())

            Dim sql As String = "SELECT Benutzer, Name, AsBoolean, AsInteger, AsString, AsObject FROM DLM_Ini2"
            ' lower() on both sides matches the user name regardless of case, like the
            ' OrdinalIgnoreCase dictionaries. The GlobalUser rows are read too, so GetValue's
            ' fallback has data.
            If User IsNot Nothing Then sql &= " WHERE lower(Benutzer) = lower(@Benutzer) OR Benutzer = @GlobalUser"
            ' A connection the caller opened stays open. One opened here is closed again in
            ' Finally, even when the read throws.
            Dim WasClosed As Boolean = Connection.State = ConnectionState.Closed
            If WasClosed Then Connection.Open()
            Try
                Dim cmd As New SqlCommand(sql, Connection)
                If User IsNot Nothing Then
                    cmd.Parameters.Add("@Benutzer", SqlDbType.NVarChar).Value = User
                    cmd.Parameters.Add("@GlobalUser", SqlDbType.NVarChar).Value = GlobalUser
                End If
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Do While reader.Read()
                        Dim item As ConfigItem
                        ' A row with no name, or with a name that no ConfigItem has, is skipped
                        ' rather than failing the load.
                        If reader.IsDBNull(1) OrElse Not ItemByName.TryGetValue(reader.GetString(1), item) Then Continue Do
                        Dim value As Object
                        ' The first non-null column wins, in the order Boolean, Integer, String,
                        ' Object. A row with all four null is skipped by the Else branch.
                        If Not reader.IsDBNull(2) Then
                            value = CBool(reader.GetValue(2))
                        ElseIf Not reader.IsDBNull(3) Then
                            value = CInt(reader.GetValue(3))
                        ElseIf Not reader.IsDBNull(4) Then
                            value = reader.GetString(4)
                        ElseIf Not reader.IsDBNull(5) Then
                            ' The object text is not deserialized here, so a row whose type cannot
                            ' be resolved does not stop Load; it fails only when read.
                            value = New StoredObject(reader.GetString(5))
                        Else
                            Continue Do
                        End If
                        Dim UserName As String = If(reader.IsDBNull(0), GlobalUser, reader.GetString(0))
                        ' The user dictionary is case-insensitive, so rows for "Max" and "max"
                        ' merge into one entry, and later rows overwrite earlier ones. Passing
                        ' True creates the user's dictionary on its first row.
                        UserValues(UserName, True)(item) = value
                    Loop
                End Using
            Finally
                If WasClosed Then Connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the settings changed since Load to DLM_Ini2. Without changes the connection is
        ''' not touched.
        ''' </summary>
        Public Sub Save(ByVal Connection As SqlConnection)
            ' Changed holds only settings touched by SetValue or Unset since Load or the last
            ' Save.
            If Changed.Count = 0 Then Return
            Dim WasClosed As Boolean = Connection.State = ConnectionState.Closed
            If WasClosed Then Connection.Open()
            Try
                For Each UserEntry As KeyValuePair(Of String, HashSet(Of ConfigItem)) In Changed
                    For Each item As ConfigItem In UserEntry.Value
                        ' Every changed setting is first deleted, matching the user regardless of
                        ' case. A setting that Unset removed has no value left, so the Continue
                        ' below skips the insert and the row stays gone. A set value is rewritten
                        ' as one fresh row.
                        Dim delete As New SqlCommand("DELETE FROM DLM_Ini2 WHERE lower(Benutzer) = lower(@Benutzer) AND Name = @Name", Connection)
                        delete.Parameters.Add("@Benutzer", SqlDbType.NVarChar).Value = UserEntry.Key
                        delete.Parameters.Add("@Name", SqlDbType.NVarChar).Value = StorageName(item)
                        delete.ExecuteNonQuery()

                        Dim value As Object = Nothing
                        If Not Values.ContainsKey(UserEntry.Key) OrElse Not Values(UserEntry.Key).TryGetValue(item, value) Then Continue For
                        Dim insert As New SqlCommand("INSERT INTO DLM_Ini2 (Benutzer, Name, AsBoolean, AsInteger, AsString, AsObject) Values(@Benutzer, @Name, @AsBoolean, @AsInteger, @AsString, @AsObject)", Connection)
                        With insert.Parameters
                            .Add("@Benutzer", SqlDbType.NVarChar).Value = UserEntry.Key
                            .Add("@Name", SqlDbType.NVarChar).Value = StorageName(item)
                            ' Exactly one of the four value parameters gets the value, chosen by
                            ' its stored type. That matches the one-filled-column rows Load
                            ' expects. ToStored only ever produces Boolean, Integer, String or
                            ' StoredObject.
                            .Add("@AsBoolean", SqlDbType.Bit).Value = If(TypeOf value Is Boolean, value, DBNull.Value)
                            .Add("@AsInteger", SqlDbType.Int).Value = If(TypeOf value Is Integer, value, DBNull.Value)
                            .Add("@AsString", SqlDbType.NVarChar).Value = If(TypeOf value Is String, value, DBNull.Value)
                            .Add("@AsObject", SqlDbType.NText).Value = If(TypeOf value Is StoredObject, CType(value, StoredObject).Text, DBNull.Value)
                        End With
                        insert.ExecuteNonQuery()
                    Next
                Next
                ' Changed is cleared only after every statement has run. If one throws, Changed is
                ' kept and a later Save runs all of them again; delete-then-insert gives the same
                ' rows a second time.
                Changed.Clear()
            Finally
                If WasClosed Then Connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' This has the same early return as the other overload, so the DLM's connection is not
        ''' even read when nothing changed.
        ''' </summary>
        Public Sub Save(ByVal Dlm As DLM)
            If Changed.Count = 0 Then Return
            Save(Dlm.sqlConnection)
        End Sub

        ''' <summary>The users whose settings are held, GlobalUser included.</summary>
        Public Function LoadedUsers() As String()
            ' GlobalUser is included only if a row for it was loaded or a value was set for it.
            ' Each key keeps the case of the row or call that created it.
            Return Values.Keys.ToArray()
        End Function

#End Region

#Region "Values"

        Public Property AsString(ByVal Item As ConfigItem, Optional ByVal User As String = Nothing) As String
            Get
                Dim value As Object = GetValue(Item, User)
                If value Is Nothing Then Return ""
                ' IConvertible values such as Integer, Boolean and enums go through
                ' Convert.ToString, so 3 gives "3" and UserGroup.Viewer gives "Viewer". Other
                ' objects, such as the String() of KeywordsList, fall back to ToString.
                If TypeOf value Is IConvertible Then Return Convert.ToString(value)
                Return value.ToString()
            End Get
            Set(ByVal Value As String)
                SetValue(Item, User, Value)
            End Set
        End Property

        Public Property AsInteger(ByVal Item As ConfigItem, Optional ByVal User As String = Nothing) As Integer
            Get
                Dim value As Object = GetValue(Item, User)
                ' Strings are parsed, and TryParse leaves result at 0 when the text is no number.
                ' So the text "abc" reads as 0 and does not throw.
                If TypeOf value Is String Then
                    Dim result As Integer
                    Integer.TryParse(CStr(value), result)
                    Return result
                End If
                ' Convert.ToInt32 turns True into 1 and an enum into its underlying number.
                ' Objects that are not IConvertible read as 0.
                If TypeOf value Is IConvertible Then Return Convert.ToInt32(value)
                Return 0
            End Get
            Set(ByVal Value As Integer)
                SetValue(Item, User, Value)
            End Set
        End Property

        Public Property AsBoolean(ByVal Item As ConfigItem, Optional ByVal User As String = Nothing) As Boolean
            Get
                Dim value As Object = GetValue(Item, User)
                ' The default of RevDigitsOnly is the text "1", which reads True here; "TRUE" or
                ' "true" does too, and any other text reads False. Numbers convert as nonzero
                ' meaning True, so the default 1 of RevisionShowOldRevisions reads True.
                If TypeOf value Is String Then
                    Return CStr(value) = "1" OrElse String.Equals(CStr(value), "True", StringComparison.OrdinalIgnoreCase)
                End If
                If TypeOf value Is IConvertible Then Return Convert.ToBoolean(value)
                Return False
            End Get
            Set(ByVal Value As Boolean)
                SetValue(Item, User, Value)
            End Set
        End Property

        ''' <summary>
        ''' The value as it is: Boolean, Integer, String or the stored object. An object read here
        ''' is a copy, so changing it changes no setting until it is assigned again.
        ''' </summary>
        Public Property AsObject(ByVal Item As ConfigItem, Optional ByVal User As String = Nothing) As Object
            Get
                Return GetValue(Item, User)
            End Get
            Set(ByVal Value As Object)
                ' Assigning Nothing removes the user's own value, through SetValue, rather than
                ' storing Nothing.
                SetValue(Item, User, Value)
            End Set
        End Property

        ''' <summary>True when User (not GlobalUser for him) has a value of his own.</summary>
        Public Function IsSet(ByVal Item As ConfigItem, Optional ByVal User As String = Nothing) As Boolean
            ' This checks only the user's own dictionary, with no fallback, so a value inherited
            ' from GlobalUser gives False.
            Dim own As Dictionary(Of ConfigItem, Object) = UserValues(If(User, CurrentUser), False)
            Return own IsNot Nothing AndAlso own.ContainsKey(Item)
        End Function

        ''' <summary>Removes User's own value, so his value falls back again.</summary>
        Public Sub Unset(ByVal Item As ConfigItem, ByVal User As String)
            Dim UserName As String = If(User, CurrentUser)
            Dim own As Dictionary(Of ConfigItem, Object) = UserValues(UserName, False)
            ' Remove's result doubles as the test. When the user had no value of his own, nothing
            ' is marked and no event fires. A removed setting stays in Changed, so Save deletes
            ' its row.
            If own Is Nothing OrElse Not own.Remove(Item) Then Return
            MarkChanged(UserName, Item, Nothing)
        End Sub

        ''' <summary>The value a setting has when neither the user nor GlobalUser set it.</summary>
        Public Shared Function DefaultValue(ByVal Item As ConfigItem) As Object
            ' Each call builds new permission objects and a new empty array, so a caller changing
            ' a returned default changes no later default.
            Select Case Item
                Case ConfigItem.UserGroup
                    Return UserGroup.Viewer
                Case ConfigItem.User_Permissions_Anwender
                    Return New AnwenderPermissions
                Case ConfigItem.User_Permissions_Pruefer
                    Return New PrueferPermissions
                Case ConfigItem.User_Permissions_Viewer
                    Return New ViewerPermissions
                Case ConfigItem.KeywordsList, ConfigItem.MaterialList
                    Return New String() {}
                Case ConfigItem.DocumentDescriptionAlias : Return "Dokumentname"
                Case ConfigItem.PartNumberAlias : Return "Artikelnummer"
                Case ConfigItem.ProjectAlias : Return "Projekt"
                Case ConfigItem.TitleAlias : Return "Titel"
                Case ConfigItem.SubjectAlias : Return "Thema"
                Case ConfigItem.ManagerAlias : Return "Manager"
                Case ConfigItem.CompanyAlias : Return "Firma"
                Case ConfigItem.CommentsAlias : Return "Kommentar"
                Case ConfigItem.CategoryAlias : Return "Kategorie"
                Case ConfigItem.MaterialAlias : Return "Material"
                Case ConfigItem.GroupNameAlias : Return "Benennung 1"
                Case ConfigItem.DescriptionAlias : Return "Benennung 2"
                Case ConfigItem.VendorPartNumberAlias : Return "Benennung 3"
                Case ConfigItem.Status0Text : Return "In Arbeit"
                Case ConfigItem.Status1Text : Return "In Prüfung"
                Case ConfigItem.Status2Text : Return "Geprüft"
                Case ConfigItem.Status3Text : Return "Freigegeben"
                Case ConfigItem.Status4Text : Return "Archiviert"
                Case ConfigItem.Status5Text : Return "Veraltet"
                Case ConfigItem.LfdNr_Anzahl : Return 3
                Case ConfigItem.AutoCompleteTimeOut : Return 3
                Case ConfigItem.Fe_Anzahl_Revisionen : Return -1
                Case ConfigItem.RevisionShowOldRevisions : Return 1
                Case ConfigItem.RevSeparator : Return "_"
                Case ConfigItem.RevLength : Return 2
                Case ConfigItem.RevDigitsOnly : Return "1"
                Case Else
                    ' Every other text is empty, every other number 0, every other switch off.
                    Return ""
            End Select
        End Function

        Private Function GetValue(ByVal Item As ConfigItem, ByVal User As String) As Object
            Dim value As Object = Nothing
            ' The user's own value beats GlobalUser's, which beats DefaultValue. With User Nothing
            ' the first lookup uses CurrentUser.
            If Not TryGetOwn(If(User, CurrentUser), Item, value) AndAlso Not TryGetOwn(GlobalUser, Item, value) Then
                Return DefaultValue(Item)
            End If
            ' Object values are deserialized on every read, so each read returns a separate
            ' instance.
            If TypeOf value Is StoredObject Then Return Deserialize(CType(value, StoredObject).Text)
            Return value
        End Function

        Private Function TryGetOwn(ByVal User As String, ByVal Item As ConfigItem, ByRef Value As Object) As Boolean
            Dim own As Dictionary(Of ConfigItem, Object) = UserValues(User, False)
            Return own IsNot Nothing AndAlso own.TryGetValue(Item, Value)
        End Function

        Private Sub SetValue(ByVal Item As ConfigItem, ByVal User As String, ByVal Value As Object)
            If Value Is Nothing Then
                Unset(Item, User)
                Return
            End If
            Dim UserName As String = If(User, CurrentUser)
            ' The value is converted before the comparison. For example, setting the Long 5 after
            ' the Integer 5 counts as no change. A number outside the Integer range makes
            ' Convert.ToInt32 throw OverflowException, and nothing is stored.
            Dim stored As Object = ToStored(Value)
            Dim own As Dictionary(Of ConfigItem, Object) = UserValues(UserName, True)
            Dim old As Object = Nothing
            ' An unchanged value neither marks the setting nor raises events. A value equal to the
            ' GlobalUser or default value is still stored as the user's own.
            If own.TryGetValue(Item, old) AndAlso SameStored(old, stored) Then Return
            own(Item) = stored
            ' The events receive Value as it was passed, not its converted form.
            MarkChanged(UserName, Item, Value)
        End Sub

        Private Sub MarkChanged(ByVal UserName As String, ByVal Item As ConfigItem, ByVal NewValue As Object)
            ' The HashSet drops repeats, so each setting is written once per Save however often it
            ' changed.
            If Not Changed.ContainsKey(UserName) Then Changed.Add(UserName, New HashSet(Of ConfigItem))
            Changed(UserName).Add(Item)
            RaiseEvent ValueChanged(Me, Item)
            RaiseEvent ValueChangedEx(Me, Item, UserName, NewValue)
        End Sub

        ''' <summary>
        ''' With Create False a missing user yields Nothing, which the readers test for; only Load
        ''' and SetValue create entries.
        ''' </summary>
        Private Function UserValues(ByVal User As String, ByVal Create As Boolean) As Dictionary(Of ConfigItem, Object)
            Dim own As Dictionary(Of ConfigItem, Object) = Nothing
            If Not Values.TryGetValue(User, own) AndAlso Create Then
                own = New Dictionary(Of ConfigItem, Object)
                Values.Add(User, own)
            End If
            Return own
        End Function

        ''' <summary>Numbers and enums are kept as Integer, other objects serialized.</summary>
        Private Shared Function ToStored(ByVal Value As Object) As Object
            ' Enums report the type code of their underlying type, so UserGroup lands in the
            ' number case and is kept as an Integer. Convert.ToInt32 rounds Single, Double and
            ' Decimal to even, so 2.5 becomes 2. Char, DateTime and all other objects are
            ' serialized.
            Select Case Type.GetTypeCode(Value.GetType())
                Case TypeCode.Boolean, TypeCode.String
                    Return Value
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return Convert.ToInt32(Value)
                Case Else
                    Return New StoredObject(Serialize(Value))
            End Select
        End Function

        Private Shared Function SameStored(ByVal A As Object, ByVal B As Object) As Boolean
            If TypeOf A Is StoredObject AndAlso TypeOf B Is StoredObject Then
                Return CType(A, StoredObject).Text = CType(B, StoredObject).Text
            End If
            ' Plain values compare by Equals, so Boolean True and Integer 1 differ, and a
            ' StoredObject never equals a plain value.
            Return A.Equals(B)
        End Function

        ''' <summary>
        ''' The type's full name followed by the object's data contract XML, all on one line (no
        ''' line breaks, so the row survives a text export of the table).
        ''' </summary>
        Private Shared Function Serialize(ByVal Value As Object) As String
            Dim settings As New XmlWriterSettings()
            ' Without an XML declaration the text after the type name starts with the root
            ' element. Deserialize relies on that when it splits at the first '<'.
            settings.OmitXmlDeclaration = True
            Using writer As New StringWriter()
                Using xml As XmlWriter = XmlWriter.Create(writer, settings)
                    Dim serializer As New DataContractSerializer(Value.GetType())
                    serializer.WriteObject(xml, Value)
                End Using
                ' For example, a String() is stored as "System.String[]" followed by its XML.
                Return Value.GetType().FullName & writer.ToString()
            End Using
        End Function

        Private Shared Function Deserialize(ByVal Text As String) As Object
            ' Text without any '<' makes IndexOf return -1, and Substring then throws.
            Dim split As Integer = Text.IndexOf("<"c)
            Dim TypeName As String = Text.Substring(0, split)
            ' Types of this library are looked up in its own assembly first. Other names go to
            ' Type.GetType, where True makes an unknown name throw instead of returning Nothing.
            Dim ValueType As Type = GetType(ConfigClass).Assembly.GetType(TypeName)
            If ValueType Is Nothing Then ValueType = Type.GetType(TypeName, True)
            Using reader As XmlReader = XmlReader.Create(New StringReader(Text.Substring(split)))
                Return New DataContractSerializer(ValueType).ReadObject(reader)
            End Using
        End Function

#End Region

#Region "Server name and version"

        ''' <summary>The SQL Server name set on this computer, or Nothing when none is set.</summary>
        Public Shared Function ReadServername() As String
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryKeyName)
                If key Is Nothing Then Return Nothing
                ' TryCast gives Nothing for a value that is missing or not a string. Together with
                ' the empty test, every such case reports Nothing.
                Dim name As String = TryCast(key.GetValue(RegistryServerName), String)
                If String.IsNullOrEmpty(name) Then Return Nothing
                Return name
            End Using
        End Function

        Public Shared Sub WriteServername(ByVal ServerName As String)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryKeyName)
                ' CreateSubKey opens the key or creates it. Nothing is written as an empty string,
                ' so WriteServername(Nothing) followed by ReadServername gives Nothing.
                key.SetValue(RegistryServerName, If(ServerName, ""))
            End Using
        End Sub

        ''' <summary>The version of this library.</summary>
        Public Shared Function FFCVersion() As String
            ' This is the assembly's own version number, not the version of any database.
            Return GetType(ConfigClass).Assembly.GetName().Version.ToString()
        End Function

#End Region

    End Class

End Namespace
