''' <summary>
''' A picture box that shows its whole image as large as it fits, keeping the image's aspect.
''' </summary>
Public Class AspectPictureBox
    Inherits PictureBox

    Public Sub New()
        SizeMode = PictureBoxSizeMode.Zoom
    End Sub
End Class
