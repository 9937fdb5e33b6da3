Imports System.ComponentModel
Imports FastFinderCommons.Configuration

''' <summary>
''' A label for a document state (0 to 5). With UseDescription it shows the state's text,
''' Status0Text to Status5Text of Config (the defaults while Config is Nothing), after
''' TextDistance blanks that leave room for the state's image.
''' </summary>
Public Class StatusLabel
    Inherits Label

    Private WithEvents m_Config As ConfigClass
    Private m_Status As Integer
    Private m_TextDistance As Integer
    Private m_UseDescription As Boolean

    <DefaultValue(CType(Nothing, Object))> _
    Public Property Config() As ConfigClass
        Get
            Return m_Config
        End Get
        Set(ByVal Value As ConfigClass)
            m_Config = Value
            ShowDescription()
        End Set
    End Property

    <DefaultValue(0)> _
    Public Property Status() As Integer
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Integer)
            m_Status = Value
            ShowDescription()
        End Set
    End Property

    ''' <summary>Number of blanks in front of the description.</summary>
    <DefaultValue(0)> _
    Public Property TextDistance() As Integer
        Get
            Return m_TextDistance
        End Get
        Set(ByVal Value As Integer)
            m_TextDistance = Value
            ShowDescription()
        End Set
    End Property

    <DefaultValue(False)> _
    Public Property UseDescription() As Boolean
        Get
            Return m_UseDescription
        End Get
        Set(ByVal Value As Boolean)
            m_UseDescription = Value
            ShowDescription()
        End Set
    End Property

    ''' <summary>The setting holding the text of Status, or Nothing for a state outside 0 to 5.</summary>
    Private Function StatusTextItem() As ConfigItem?
        If m_Status < 0 OrElse m_Status > 5 Then Return Nothing
        Return CType(ConfigItem.Status0Text + m_Status, ConfigItem)
    End Function

    Private Sub ShowDescription()
        If Not m_UseDescription Then Return
        Dim item As ConfigItem? = StatusTextItem()
        Dim description As String
        If Not item.HasValue Then
            description = "Status " & m_Status.ToString()
        ElseIf m_Config Is Nothing Then
            description = CStr(ConfigClass.DefaultValue(item.Value))
        Else
            description = m_Config.AsString(item.Value, ConfigClass.GlobalUser)
        End If
        Text = New String(" "c, Math.Max(0, m_TextDistance)) & description
    End Sub

    Private Sub m_Config_ValueChanged(ByVal Sender As ConfigClass, ByVal which As ConfigItem) Handles m_Config.ValueChanged
        Dim item As ConfigItem? = StatusTextItem()
        If item.HasValue AndAlso item.Value = which Then ShowDescription()
    End Sub
End Class
