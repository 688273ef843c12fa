' Stand-in for the PDF writer of the maker's REFluidPDFLib, which can't be had here.
' The PDF work is handed on to PDFsharp. Everything is in points, origin at the page's
' bottom-left; rotation is in degrees, counter-clockwise about the item's bottom-left corner.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

''' <summary>
''' the icon of an attachment, named as a PDF FileAttachment annotation names it
''' </summary>
Public Enum tagIcon
    Graph = 1
    PushPin
    Paperclip
    Tag
End Enum

''' <summary>
''' one page of a PDF document
''' </summary>
Public Interface IPDFPage
    Property PageWidth As Integer
    Property PageHeight As Integer
    Sub AddImage(ByVal file As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Integer, ByVal dpi As Integer)
    Sub AddAttachment(ByVal file As String, ByVal caption As String, ByVal x As Integer, ByVal y As Integer, ByVal icon As tagIcon)
    Sub AddText(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal fontFamily As String, ByVal size As Single, ByVal bold As Boolean, ByVal italic As Boolean, ByVal color As Color, ByVal rotation As Integer, ByVal standardFont As Boolean)
End Interface

''' <summary>
''' a PDF document, built page by page and then saved
''' </summary>
Public Class PDF
    Friend ReadOnly m_document As New PdfDocument
    Public EmbedFonts As Boolean = False
    Public EncryptionPassword As String = ""

    Shared Sub New()
        If GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New LiberationFontResolver
        End If
    End Sub

    ''' <summary>
    ''' a new page at the end of the document, an IPDFPage
    ''' </summary>
    Public Function AddPage() As Object
        Return New PageWriter(Me, m_document.AddPage())
    End Function

    Public Sub Save(ByVal FileName As String, ByVal deviceID As String, ByVal registrationKey As String)
        If EncryptionPassword <> "" Then
            m_document.SecuritySettings.UserPassword = EncryptionPassword
            m_document.SecuritySettings.OwnerPassword = EncryptionPassword
        End If
        m_document.Save(FileName)
    End Sub
End Class

Friend Class PageWriter
    Implements IPDFPage
    Private ReadOnly m_pdf As PDF
    Private ReadOnly m_page As PdfPage

    Public Sub New(ByVal pdf As PDF, ByVal page As PdfPage)
        m_pdf = pdf
        m_page = page
    End Sub

    Public Property PageWidth As Integer Implements IPDFPage.PageWidth
        Get
            Return CInt(m_page.Width.Point)
        End Get
        Set(ByVal value As Integer)
            m_page.Width = XUnit.FromPoint(value)
        End Set
    End Property

    Public Property PageHeight As Integer Implements IPDFPage.PageHeight
        Get
            Return CInt(m_page.Height.Point)
        End Get
        Set(ByVal value As Integer)
            m_page.Height = XUnit.FromPoint(value)
        End Set
    End Property

    ''' <summary>
    ''' a graphics turned counter-clockwise about (x, y), with that corner at (0, 0) and y down
    ''' </summary>
    Private Function OpenGraphics(ByVal x As Integer, ByVal y As Integer, ByVal rotation As Integer) As XGraphics
        Dim gfx As XGraphics = XGraphics.FromPdfPage(m_page)
        gfx.TranslateTransform(x, PageHeight - y)
        gfx.RotateTransform(-rotation)
        Return gfx
    End Function

    ''' <summary>
    ''' the picture stretched to width x height points, embedded with dpi pixels an inch
    ''' </summary>
    Public Sub AddImage(ByVal file As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotation As Integer, ByVal dpi As Integer) Implements IPDFPage.AddImage
        Dim pixelWidth As Integer = Math.Max(1, CInt(width * dpi / 72))
        Dim pixelHeight As Integer = Math.Max(1, CInt(height * dpi / 72))
        Using source As Image = Image.FromFile(file), scaled As Bitmap = SystemUtility.Stretch(source, pixelWidth, pixelHeight), data As New MemoryStream
            scaled.Save(data, Imaging.ImageFormat.Png)
            data.Position = 0
            Using picture As XImage = XImage.FromStream(data), gfx As XGraphics = OpenGraphics(x, y, rotation)
                gfx.DrawImage(picture, 0, -height, width, height)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' a FileAttachment annotation centred on (x, y) holding the file under its own name
    ''' </summary>
    Public Sub AddAttachment(ByVal file As String, ByVal caption As String, ByVal x As Integer, ByVal y As Integer, ByVal icon As tagIcon) Implements IPDFPage.AddAttachment
        Dim doc As PdfDocument = m_pdf.m_document
        Dim name As String = Path.GetFileName(file)
        Dim embedded As New PdfDictionary(doc)
        embedded.Elements.SetName("/Type", "/EmbeddedFile")
        embedded.CreateStream(System.IO.File.ReadAllBytes(file))
        doc.Internals.AddObject(embedded)

        Dim fileSpec As New PdfDictionary(doc)
        fileSpec.Elements.SetName("/Type", "/Filespec")
        fileSpec.Elements.SetString("/F", name)
        fileSpec.Elements.SetString("/UF", name)
        Dim files As New PdfDictionary(doc)
        files.Elements("/F") = embedded.Reference
        fileSpec.Elements("/EF") = files
        doc.Internals.AddObject(fileSpec)

        Dim annotation As New PdfDictionary(doc)
        annotation.Elements.SetName("/Type", "/Annot")
        annotation.Elements.SetName("/Subtype", "/FileAttachment")
        annotation.Elements("/Rect") = New PdfRectangle(New XPoint(x - 8, y - 8), New XPoint(x + 8, y + 8))
        annotation.Elements.SetString("/Contents", If(caption, ""))
        annotation.Elements.SetName("/Name", "/" & icon.ToString())
        annotation.Elements("/FS") = fileSpec.Reference
        annotation.Elements("/P") = m_page.Reference
        doc.Internals.AddObject(annotation)

        Dim annotations As PdfArray = m_page.Elements.GetArray("/Annots")
        If annotations Is Nothing Then
            annotations = New PdfArray(doc)
            m_page.Elements("/Annots") = annotations
        End If
        annotations.Elements.Add(annotation.Reference)
    End Sub

    ''' <summary>
    ''' the text wrapped to width points, first line at the top, its block's bottom-left at (x, y);
    ''' standard fonts go in WinAnsi encoded, others and EmbedFonts as Unicode
    ''' </summary>
    Public Sub AddText(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal fontFamily As String, ByVal size As Single, ByVal bold As Boolean, ByVal italic As Boolean, ByVal color As Color, ByVal rotation As Integer, ByVal standardFont As Boolean) Implements IPDFPage.AddText
        Dim style As XFontStyleEx = XFontStyleEx.Regular
        If bold Then style = style Or XFontStyleEx.Bold
        If italic Then style = style Or XFontStyleEx.Italic
        Dim encoding As PdfFontEncoding = PdfFontEncoding.WinAnsi
        If m_pdf.EmbedFonts Or Not standardFont Then encoding = PdfFontEncoding.Unicode
        Dim font As New XFont(fontFamily, size, style, New XPdfFontOptions(encoding))
        Using gfx As XGraphics = OpenGraphics(x, y, rotation)
            Dim lines As List(Of String) = WrapText(gfx, text, font, width)
            Dim lineHeight As Double = font.GetHeight()
            Dim top As Double = -lines.Count * lineHeight
            Dim brush As New XSolidBrush(XColor.FromArgb(color.ToArgb()))
            For i As Integer = 0 To lines.Count - 1
                gfx.DrawString(lines(i), font, brush, 0, top + i * lineHeight, XStringFormats.TopLeft)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' breaks the text at its line ends and between words so that each line fits the width
    ''' </summary>
    Private Shared Function WrapText(ByVal gfx As XGraphics, ByVal text As String, ByVal font As XFont, ByVal width As Double) As List(Of String)
        Dim lines As New List(Of String)
        For Each paragraph As String In text.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Dim line As String = ""
            For Each word As String In paragraph.Split(" "c)
                Dim candidate As String = If(line = "", word, line & " " & word)
                If line <> "" AndAlso gfx.MeasureString(candidate, font).Width > width Then
                    lines.Add(line)
                    line = word
                Else
                    line = candidate
                End If
            Next
            lines.Add(line)
        Next
        Return lines
    End Function
End Class

''' <summary>
''' PDFsharp finds no fonts by itself on Linux: the standard families map to Debian's Liberation
''' fonts, Helvetica or sans-serif to Liberation Sans, Times or serif to Liberation Serif, Courier
''' or monospace to Liberation Mono.
''' </summary>
Friend Class LiberationFontResolver
    Implements IFontResolver
    Private Const FONT_DIR As String = "/usr/share/fonts/truetype/liberation/"

    Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Dim name As String = familyName.ToLowerInvariant()
        Dim face As String = "LiberationSans"
        If name.Contains("mono") Or name.Contains("courier") Then
            face = "LiberationMono"
        ElseIf (name.Contains("serif") And Not name.Contains("sans")) Or name.Contains("times") Then
            face = "LiberationSerif"
        End If
        If bold And italic Then
            face &= "-BoldItalic"
        ElseIf bold Then
            face &= "-Bold"
        ElseIf italic Then
            face &= "-Italic"
        Else
            face &= "-Regular"
        End If
        Return New FontResolverInfo(face)
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes(FONT_DIR & faceName & ".ttf")
    End Function
End Class
