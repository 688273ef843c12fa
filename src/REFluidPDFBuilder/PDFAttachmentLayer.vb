Imports REFluidPDFLib
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' A layer to store add attachment icons
''' </summary>
Public Class PDFAttachmentLayer
    Inherits PDFLayer
    ''' <summary>
    ''' Icon kind handed to AddAttachment on save; the preview draws m_iconImage, not this
    ''' value.
    ''' </summary>
    Private m_icon As tagIcon
    Private m_iconImage As Image
    Private m_caption As String
    ''' <summary>
    ''' draw the layer.
    ''' </summary>
    Public Overrides Function Draw(Optional ByVal canvas As System.Drawing.Bitmap = Nothing) As System.Drawing.Bitmap
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The icon is drawn at its own size and nothing scales it, so the preview bitmap is
        ' the icon image itself.
        If Me.m_scaledImage Is Nothing Then
            Me.m_scaledImage = CType(Me.m_iconImage, Bitmap)
        End If

        ' With no canvas and unsaved changes, drawing restarts from a copy of the cached
        ' bitmap below this layer. When nothing changed, any passed canvas is ignored: either
        ' the cached bitmap is returned or the layer above redraws from its own cache.
        ' Otherwise a copy of the canvas is kept for later redraws.
        If canvas Is Nothing And (m_dirty = True) Then
            canvas = CType(Me.m_parentLayerBitmap.Clone, Bitmap)
        ElseIf m_dirty = False Then
            If Me.m_childLayer Is Nothing Then
                Cursor.Current = Cursors.Default
                Return Me.m_parentLayerBitmap
            Else
                Cursor.Current = Cursors.Default
                Return Me.m_childLayer.Draw()
            End If
        Else
            Me.m_parentLayerBitmap = CType(canvas.Clone, Bitmap)
        End If

        ' The counters are Int16, so an icon wider or taller than 32767 pixels overflows.
        Dim i As Int16
        For i = 0 To Me.m_scaledImage.Width - 1
            Dim j As Int16
            For j = 0 To Me.m_scaledImage.Height - 1
                ' Rows are read from the bottom, so j is the height above m_Y; it is then
                ' flipped to screen rows. With canvas height 800, m_Y 20 and j 0, y is 780.
                ' White pixels count as transparent.
                Dim pixelColor As System.Drawing.Color = Me.m_scaledImage.GetPixel(i, Me.m_scaledImage.Height - j - 1)
                If (System.Drawing.Color.White.ToArgb <> pixelColor.ToArgb) Then
                    Dim x As Int16 = CShort(Me.m_X + i)
                    Dim y As Int16 = CShort(canvas.Height - Me.m_Y - j)
                    ' Pixels that fall outside the canvas are dropped.
                    If (((x >= 0) And (y < canvas.Height)) And ((x < canvas.Width) And (y >= 0))) = True Then
                        canvas.SetPixel(x, y, pixelColor)
                    End If
                End If
            Next j
        Next i

        If Me.m_childLayer Is Nothing Then
            Cursor.Current = Cursors.Default
            Return canvas
        Else
            Cursor.Current = Cursors.Default
            Return Me.m_childLayer.Draw(canvas)
        End If
    End Function
    ''' <summary>
    ''' used to set the icon to draw
    ''' </summary>
    ''' <param name="icon">the tagIcon value of the icon</param>
    ''' <param name="image">the image drawn for the icon</param>
    Public Sub setIcon(ByVal icon As Object, ByVal image As Image)
        Me.m_icon = CType(icon, tagIcon)
        Me.m_iconImage = image
        Me.m_scaledImage = CType(image, Bitmap)
        Me.m_Width = Me.m_scaledImage.Width
        Me.m_Height = Me.m_scaledImage.Height
        'a pdf icon is saved with 0,0 at bottom left, but layer is at top left of icon, use im 0,0 at ltf of image
        Me.m_X = CShort(Me.m_X - (Me.m_Width / 2))
        Me.m_Y = CShort(Me.m_Y - (Me.m_Height / 2))
    End Sub
    ''' <summary>
    ''' set the caption of the icon
    ''' </summary>
    Public Sub setCaption(ByVal caption As String) 'set caption 
        Me.m_caption = caption
    End Sub
    ''' <summary>
    ''' prepare to save the layer to the pdf
    ''' </summary>
    Public Overrides Sub Save(ByRef page As Object)
        MyBase.Save(page)
        Dim pdf As IPDFPage = CType(page, IPDFPage)
        ' Pixels become points via 72 / m_dpi, and the icon centre is passed. X 4 with width
        ' 32 at 144 dpi gives (4 + 16) * 0.5 = 10.
        pdf.AddAttachment(Me.m_sourceContent, Me.m_caption, CInt((Me.m_X + (Me.m_Width / 2)) * (72 / Me.m_dpi)), CInt((Me.m_Y + (Me.m_Height / 2)) * (72 / Me.m_dpi)), Me.m_icon)
    End Sub
    ''' <summary>
    ''' default ctor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_layerType = PDFPage.LayerType.Attatchment
        Me.m_X = 20
        Me.m_Y = 20
    End Sub


End Class
