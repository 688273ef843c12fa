Imports REFluidPDFLib

''' <summary>
''' A layer to store text, wrapped to the layer's width
''' </summary>
Public Class PDFTextLayer
    Inherits PDFRotatableLayer
    Private m_fontFamily As FontFamily = FontFamily.GenericSansSerif
    ''' <summary>
    ''' in points
    ''' </summary>
    Private m_fontSize As Single = 10
    Private m_bold As Boolean = False
    Private m_italic As Boolean = False
    Private m_color As Color = Color.Black
    Private m_useStandardFont As Boolean = True

    Protected Friend Sub New()
        MyBase.New()
        MyBase.m_layerType = PDFPage.LayerType.Text
        ' Pixels of this colour around the letters are skipped, so the layers below show.
        Me.m_invisibleColor = Color.FromArgb(255, 1, 2, 3)
    End Sub

    ''' <summary>
    ''' a change drops the rendered text, so the next Draw renders it anew; the height of the
    ''' wrapped text is measured at once, so getBounds has it before that Draw
    ''' </summary>
    Private Sub Changed()
        Me.m_scaledImage = Nothing
        Me.m_dirty = True
        Using font As Font = GetFont(), blank As New Bitmap(1, 1), measure As Graphics = Graphics.FromImage(blank)
            Me.m_Height = Math.Max(2, CSng(Math.Ceiling(measure.MeasureString(Me.m_sourceContent, font, CInt(Me.m_Width)).Height)))
        End Using
    End Sub

    Public Function GetText() As String
        Return Me.m_sourceContent
    End Function

    Public Sub SetText(ByVal text As String)
        Me.m_sourceContent = text
        Changed()
    End Sub

    Public Function GetBold() As Boolean
        Return Me.m_bold
    End Function

    Public Sub SetBold(ByVal val As Boolean)
        Me.m_bold = val
        Changed()
    End Sub

    Public Function GetItalic() As Boolean
        Return Me.m_italic
    End Function

    Public Sub SetItalic(ByVal val As Boolean)
        Me.m_italic = val
        Changed()
    End Sub

    Public Function GetColor() As Color
        Return Me.m_color
    End Function

    Public Sub SetColor(ByVal val As Color)
        Me.m_color = val
        Changed()
    End Sub

    Public Function GetFontFamily() As FontFamily
        Return Me.m_fontFamily
    End Function

    Public Function GetFontSize() As Single
        Return Me.m_fontSize
    End Function

    Public Sub SetFont(ByVal family As FontFamily, ByVal size As Single)
        Me.m_fontFamily = family
        Me.m_fontSize = size
        Changed()
    End Sub

    ''' <summary>
    ''' the width in pixels that the text wraps to, at least 2; the height follows from the text
    ''' </summary>
    Public Sub ChangeWidth(ByVal width As Single)
        Me.m_Width = Math.Max(2, width)
        Changed()
    End Sub

    ''' <summary>
    ''' false when the text is saved with embedded fonts
    ''' </summary>
    Public Sub setUseStandardFont(ByVal val As Boolean)
        Me.m_useStandardFont = val
        Changed()
    End Sub

    ''' <summary>
    ''' the font at the page's dpi: size in points x dpi / 72 pixels
    ''' </summary>
    Private Function GetFont() As Font
        Dim style As FontStyle = FontStyle.Regular
        If Me.m_bold Then style = style Or FontStyle.Bold
        If Me.m_italic Then style = style Or FontStyle.Italic
        Return New Font(Me.m_fontFamily, Me.m_fontSize * Me.m_dpi / 72, style, GraphicsUnit.Pixel)
    End Function

    ''' <summary>
    ''' render the wrapped text on the invisible colour, at the height measured by Changed
    ''' </summary>
    Protected Overrides Sub LoadScaledImage()
        Using font As Font = GetFont()
            Me.m_scaledImage = New Bitmap(CInt(Me.m_Width), CInt(Me.m_Height))
            Using g As Graphics = Graphics.FromImage(Me.m_scaledImage), brush As New SolidBrush(Me.m_color)
                g.Clear(Me.m_invisibleColor)
                ' No smoothing, so every pixel is either the text's colour or the invisible one.
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
                g.DrawString(Me.m_sourceContent, font, brush, New RectangleF(0, 0, Me.m_Width, Me.m_Height))
            End Using
        End Using
        ' Mono's libgdiplus ignores that hint and blends the letters' edges into the invisible
        ' colour, so each pixel is set to whichever of the two colours it is nearer to.
        For x As Integer = 0 To Me.m_scaledImage.Width - 1
            For y As Integer = 0 To Me.m_scaledImage.Height - 1
                Dim pixel As Color = Me.m_scaledImage.GetPixel(x, y)
                If Distance(pixel, Me.m_color) < Distance(pixel, Me.m_invisibleColor) Then
                    Me.m_scaledImage.SetPixel(x, y, Me.m_color)
                ElseIf pixel <> Me.m_invisibleColor Then
                    Me.m_scaledImage.SetPixel(x, y, Me.m_invisibleColor)
                End If
            Next
        Next
        Me.m_dirty = True
    End Sub

    ''' <summary>
    ''' the squared distance between two colours' red, green and blue
    ''' </summary>
    Private Shared Function Distance(ByVal a As Color, ByVal b As Color) As Integer
        Return (CInt(a.R) - b.R) ^ 2 + (CInt(a.G) - b.G) ^ 2 + (CInt(a.B) - b.B) ^ 2
    End Function

    Public Overrides Sub Save(ByRef page As Object)
        MyBase.Save(page)
        Dim pdf As IPDFPage = CType(page, IPDFPage)
        ' Pixels become points via 72 / m_dpi, as for images.
        pdf.AddText(Me.m_sourceContent, CInt(Me.m_X * (72 / Me.m_dpi)), CInt(Me.m_Y * (72 / Me.m_dpi)), CInt(Me.m_Width * (72 / Me.m_dpi)), Me.m_fontFamily.Name, Me.m_fontSize, Me.m_bold, Me.m_italic, Me.m_color, Me.m_rotation, Me.m_useStandardFont)
    End Sub
End Class
