Imports FastFinderCommons.Configuration

''' <summary>
''' Dialog of the review command: the user picks the reviewer the document goes to, or the first
''' entry "an Bearbeiter zurückgeben". The reviewers offered are the users of group Prüfer and up
''' in the settings; any other name may be typed. UserName is the user name without its domain.
''' </summary>
Friend Class PrueferForm
    Inherits ChoiceForm

    Public Sub New()
        InitializeComponent("Prüfung", "LabelPruefer", "Zur Prüfung geben an:", ComboBoxPruefer, 68)
        ComboBoxPruefer.Items.Add("an Bearbeiter zurückgeben")
        Try
            If Data.IsDataAvailable(False) Then
                Dim Users As New ConfigClass
                Users.Load(Data.Connection, Nothing)
                Dim Names As New List(Of String)
                For Each Login As String In Users.LoadedUsers()
                    If Login <> ConfigClass.GlobalUser AndAlso Users.AsInteger(ConfigItem.CurrentUserGroup, Login) >= UserGroup.Pruefer Then
                        Dim Name As String = Login.Substring(Login.LastIndexOf("\") + 1)
                        If Not Names.Contains(Name) Then Names.Add(Name)
                    End If
                Next
                Names.Sort()
                ComboBoxPruefer.Items.AddRange(Names.ToArray)
            End If
        Catch ex As Exception
            ' Without the user list a name can still be typed.
            Debug.WriteLine("PrueferForm: " & ex.Message)
        End Try
    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return ComboBoxPruefer.Text.Trim
        End Get
    End Property

    Private Sub ComboBoxPruefer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxPruefer.TextChanged
        ButtonOK.Enabled = (UserName <> "")
    End Sub

    Private WithEvents ComboBoxPruefer As New System.Windows.Forms.ComboBox With {.Name = "ComboBoxPruefer"}
End Class
