''' <summary>
''' A label that draws its text with its own StringFormat. The wizards use it for file names, so that
''' a long path is shortened in the middle (Trimming = EllipsisPath, "C:\Daten\...\Welle.par") and
''' stays on one line (NoWrap), where a plain Label would cut it off at the end.
''' </summary>
Public Class ExtendedLabel
    Inherits System.Windows.Forms.Label

    Private sTrimming As StringTrimming = StringTrimming.None
    Private sFormatFlags As StringFormatFlags = 0

    Public Property Trimming() As StringTrimming
        Get
            Return sTrimming
        End Get
        Set(ByVal Value As StringTrimming)
            sTrimming = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Only whole lines are shown; a line that would be cut at the bottom is left out.
    ''' </summary>
    Public Property LineLimit() As Boolean
        Get
            Return GetFormatFlag(StringFormatFlags.LineLimit)
        End Get
        Set(ByVal Value As Boolean)
            SetFormatFlag(StringFormatFlags.LineLimit, Value)
        End Set
    End Property

    ''' <summary>
    ''' Text may be drawn outside the label's bounds.
    ''' </summary>
    Public Property NoClip() As Boolean
        Get
            Return GetFormatFlag(StringFormatFlags.NoClip)
        End Get
        Set(ByVal Value As Boolean)
            SetFormatFlag(StringFormatFlags.NoClip, Value)
        End Set
    End Property

    ''' <summary>
    ''' The text is not wrapped at the label's right edge; Trimming then shortens it.
    ''' </summary>
    Public Property NoWrap() As Boolean
        Get
            Return GetFormatFlag(StringFormatFlags.NoWrap)
        End Get
        Set(ByVal Value As Boolean)
            SetFormatFlag(StringFormatFlags.NoWrap, Value)
        End Set
    End Property

    ''' <summary>
    ''' The text runs from top to bottom.
    ''' </summary>
    Public Property Vertical() As Boolean
        Get
            Return GetFormatFlag(StringFormatFlags.DirectionVertical)
        End Get
        Set(ByVal Value As Boolean)
            SetFormatFlag(StringFormatFlags.DirectionVertical, Value)
        End Set
    End Property

    Private Function GetFormatFlag(ByVal Flag As StringFormatFlags) As Boolean
        Return (sFormatFlags And Flag) = Flag
    End Function

    Private Sub SetFormatFlag(ByVal Flag As StringFormatFlags, ByVal Value As Boolean)
        If Value Then
            sFormatFlags = sFormatFlags Or Flag
        Else
            sFormatFlags = sFormatFlags And Not Flag
        End If
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The background is already painted by OnPaintBackground; only the text is drawn here,
        ' greyed out like a plain Label's when the label is disabled.
        Dim TextColor As Color = ForeColor
        If Not Enabled Then TextColor = SystemColors.GrayText
        Using Format As New StringFormat(sFormatFlags), TextBrush As New SolidBrush(TextColor)
            Format.Trimming = sTrimming
            e.Graphics.DrawString(Text, Font, TextBrush, New RectangleF(0, 0, ClientSize.Width, ClientSize.Height), Format)
        End Using
    End Sub

End Class
