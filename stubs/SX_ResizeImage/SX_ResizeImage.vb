' Replacement for the image resizing library SX_ResizeImage, which can't be had here:
' resizes a picture file for real with System.Drawing (libgdiplus under Mono).

''' <summary>Writes a copy of a picture that fits in the given box, keeping its proportions.</summary>
Public Class SX_ResizeImage
    Public Sub Resize_Image(ByVal sourcePath As String, ByVal destPath As String, ByVal width As Integer, ByVal height As Integer)
        Using source As Image = Image.FromFile(sourcePath)
            Dim ratio As Double = Math.Min(Math.Min(width / source.Width, height / source.Height), 1)
            Using resized As New Bitmap(Math.Max(1, CInt(source.Width * ratio)), Math.Max(1, CInt(source.Height * ratio)))
                Using g As Graphics = Graphics.FromImage(resized)
                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    g.DrawImage(source, 0, 0, resized.Width, resized.Height)
                End Using
                resized.Save(destPath, source.RawFormat)
            End Using
        End Using
    End Sub
End Class
