Imports REFluidPDFLib
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' A layer to store an image
''' </summary>
Public Class PDFImageLayer
    Inherits PDFRotatableLayer
    ''' <summary>
    ''' Set by PDFPage.Save just before Save runs, and passed through to AddImage.
    ''' </summary>
    Private m_saveDpi As Int16

    Protected Friend Sub New()
        MyBase.New()
        MyBase.m_layerType = PDFPage.LayerType.Image
    End Sub

    ''' <summary>
    ''' return the image 
    ''' </summary>
    Public Overrides Function Draw(Optional ByVal canvas As System.Drawing.Bitmap = Nothing) As System.Drawing.Bitmap
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' ScaleLayer(0, 0) keeps the size but enforces the 2x2 minimum. The image itself is
        ' loaded by LoadScaledImage inside the base Draw.
        If Me.m_scaledImage Is Nothing Then 'scale the image
            Me.ScaleLayer(0, 0)
            Me.getBounds()
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return MyBase.Draw(canvas)

    End Function
    Protected Overrides Sub LoadScaledImage()
        'IF DIR ARE FALSE THEN USER NEEDS TO SCALE THE IMAGE, DRAWING WILL CHANGE
        GC.Collect()
        GC.WaitForPendingFinalizers()

        Dim oSystemUtility As New REFluidPDFLib.SystemUtility
        Dim destinationImage As Bitmap
        Dim tempfile As String = System.IO.Path.GetTempFileName
        ' The resized copy goes through a temporary file that is read back as a bitmap.
        oSystemUtility.ResizeImage(Me.m_sourceContent, tempfile, CInt(Me.m_Width), CInt(Me.m_Height), True)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        destinationImage = New Bitmap(tempfile) 'create a full size image first so the screen is updated
        'now set the image to the new scale
        If Me.m_scaledImage Is Nothing = False Then
            Me.m_scaledImage.Dispose()
        End If
        ' The result is always exactly m_Width x m_Height; the resized copy is stretched to
        ' fill it whatever its own size.
        Me.m_scaledImage = New Bitmap(CInt(Me.m_Width), CInt(Me.m_Height)) 'assuming the bestfit image is < the user/new desired size, do everything here
        Dim g As Graphics = Drawing.Graphics.FromImage(Me.m_scaledImage)
        Dim destRec As Rectangle
        destRec = New Rectangle(0, 0, Me.m_scaledImage.Width, Me.m_scaledImage.Height)
        ' Under Mono a source rectangle leaves the picture unscaled along an axis that keeps its
        ' size, so the whole picture is stretched into destRec.
        g.DrawImage(destinationImage, destRec)
        g.Dispose()

        destinationImage.Dispose()
        destinationImage = Nothing
        ' The bitmap holds its file open until it is disposed, so the file is deleted only now.
        System.IO.File.Delete(tempfile)
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' Marks the layer so the next Draw repaints with the new image.
        Me.m_dirty = True
    End Sub

    ''' <summary>
    ''' Deltas are added in pixels and each side is clamped to at least 2; width 10 with x = -15
    ''' becomes 2. Clearing the image makes the next Draw reload it.
    ''' </summary>
    Public Sub ScaleLayer(ByVal x As Single, ByVal y As Single)
        Me.m_Width += x
        Me.m_Height += y
        If Me.m_Width < 2 Then
            Me.m_Width = 2
        End If
        If Me.m_Height < 2 Then
            Me.m_Height = 2
        End If
        Me.m_scaledImage = Nothing
        Me.m_dirty = True
    End Sub

    Public Overrides Sub Save(ByRef page As Object)
        MyBase.Save(page)
        Dim pdf As IPDFPage = CType(page, IPDFPage)
        ' Pixels become points via 72 / m_dpi; at 144 dpi, X 100 becomes 50. The source file
        ' is passed, not the preview bitmap.
        pdf.AddImage(Me.m_sourceContent, CInt(Me.m_X * (72 / Me.m_dpi)), CInt(Me.m_Y * (72 / Me.m_dpi)), CInt(Me.m_Width * (72 / Me.m_dpi)), CInt(Me.m_Height * (72 / Me.m_dpi)), Me.m_rotation, Me.m_saveDpi)
    End Sub

    Public Overrides Sub PostSave()
        MyBase.PostSave()
    End Sub

   
    Public Sub setDpi(ByVal val As Int16)
        Me.m_saveDpi = val
    End Sub
End Class
