Namespace Global.System.Drawing

    ''' <summary>
    ''' Preview picture of a document file for the metadata form. No picture store of the file is
    ''' read here: the picture is drawn from the file itself, its type and name on a white card of
    ''' the asked size.
    ''' </summary>
    Friend NotInheritable Class FileThumbnail

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A missing file throws FileNotFoundException; the caller then shows no picture.
        ''' </summary>
        Public Shared Function ExtractThumbNail(ByVal File As Global.System.IO.FileInfo, ByVal Size As Size) As Bitmap
            If Not File.Exists Then Throw New Global.System.IO.FileNotFoundException("Keine Vorschau: Datei fehlt.", File.FullName)

            Dim Picture As New Bitmap(Math.Max(Size.Width, 16), Math.Max(Size.Height, 16))
            Using g As Graphics = Graphics.FromImage(Picture)
                g.Clear(Color.White)
                g.DrawRectangle(Pens.Gray, 0, 0, Picture.Width - 1, Picture.Height - 1)
                Dim Format As New StringFormat
                Format.Alignment = StringAlignment.Center
                Format.LineAlignment = StringAlignment.Center
                Dim Upper As New RectangleF(0, 0, Picture.Width, Picture.Height * 2 \ 3)
                Dim Lower As New RectangleF(0, Picture.Height * 2 \ 3, Picture.Width, Picture.Height \ 3)
                Using TypeFont As New Font(FontFamily.GenericSansSerif, Math.Max(Picture.Height \ 6, 6), FontStyle.Bold, GraphicsUnit.Pixel)
                    g.DrawString(File.Extension.TrimStart("."c).ToUpper, TypeFont, Brushes.SteelBlue, Upper, Format)
                End Using
                Using NameFont As New Font(FontFamily.GenericSansSerif, Math.Max(Picture.Height \ 16, 6), FontStyle.Regular, GraphicsUnit.Pixel)
                    g.DrawString(File.Name, NameFont, Brushes.Black, Lower, Format)
                End Using
            End Using
            Return Picture
        End Function
    End Class

End Namespace
