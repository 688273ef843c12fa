' Stand-in for the picture helpers of the maker's REFluidPDFLib, which can't be had here;
' the work is done with System.Drawing.

''' <summary>
''' picture helpers
''' </summary>
Public Class SystemUtility
    ''' <summary>
    ''' writes the picture scaled to width x height; with bestFit the aspect is kept and the
    ''' picture fits inside that box
    ''' </summary>
    Public Sub ResizeImage(ByVal source As String, ByVal destination As String, ByVal width As Integer, ByVal height As Integer, ByVal bestFit As Boolean)
        Using img As Image = Image.FromFile(source)
            If bestFit Then
                Dim scale As Double = Math.Min(width / img.Width, height / img.Height)
                width = CInt(Math.Max(1, img.Width * scale))
                height = CInt(Math.Max(1, img.Height * scale))
            End If
            Using scaled As Bitmap = Stretch(img, width, height)
                scaled.Save(destination, Imaging.ImageFormat.Png)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' a copy of the picture stretched to width x height pixels
    ''' </summary>
    Friend Shared Function Stretch(ByVal img As Image, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim scaled As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(scaled)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, width, height)
        End Using
        Return scaled
    End Function

    Public Function ImageWidth(ByVal file As String) As Integer
        Using img As Image = Image.FromFile(file)
            Return img.Width
        End Using
    End Function

    Public Function ImageHeight(ByVal file As String) As Integer
        Using img As Image = Image.FromFile(file)
            Return img.Height
        End Using
    End Function
End Class
