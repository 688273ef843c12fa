Imports System.Drawing

''' <summary>
''' this class models a layer on the page, instansiated by the pdfpage class
''' </summary>
Public MustInherit Class PDFLayer
    Friend PDFBuilder 'not sure if i need this reference, will possible create circular references pdfbuilder.GetPageNumber...
    ''' <summary>
    ''' Composite of every layer below this one. A redraw that starts here without a canvas
    ''' begins from a copy of it.
    ''' </summary>
    Protected Friend m_parentLayerBitmap As Bitmap = Nothing
    ''' <summary>
    ''' The next layer up the page, or Nothing for the top layer. Draw passes its result along
    ''' this chain.
    ''' </summary>
    Protected Friend m_childLayer As PDFLayer = Nothing
    Protected Friend m_scaledImage As Bitmap = Nothing
    Protected m_dirty As Boolean = True 'mark as dirty when the layers data changes like rotate or scale, implementation class is expected to manage
    Protected m_layerType As PDFPage.LayerType
    Protected m_sourceContent As String = "0"
    ''' <summary>
    ''' Position in pixels from the page's bottom-left corner.
    ''' </summary>
    Protected m_X As Int16
    Protected m_Y As Int16
    Protected m_dpi As Single
    Public m_Width As Single = 0.0#
    Public m_Height As Single = 1.0#

    ''' <summary>
    ''' leave the implementator to return data from the bitmap and parent, and to draw any layer specific objects 
    ''' to the canvas
    ''' </summary>
    Public MustOverride Function Draw(Optional ByVal canvas As Bitmap = Nothing) As Bitmap
    ''' <summary>
    ''' default ctor
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' the source of the bitmap, should be a pdf page or an image file
    ''' </summary>
    Protected Friend Sub SetContent(ByVal content As String, ByVal dpi As Single)
        Me.m_sourceContent = content
        Me.m_dpi = dpi
    End Sub

    ''' <summary>
    ''' return the layer type 
    ''' </summary>
    Public Function GetLayerType() As PDFPage.LayerType
        Return Me.m_layerType
    End Function
    ''' <summary>
    ''' move the lower left corner of the layer x/y points
    ''' </summary>
    Public Sub TranslateLayer(ByVal x As Int16, ByVal y As Int16)
        ' Positive y moves the layer up the page. Sums outside the Int16 range throw
        ' OverflowException.
        Me.m_X += x
        Me.m_Y += y
        Me.m_dirty = True
    End Sub
    ''' <summary>
    ''' return x points from layers bottom left corner
    ''' </summary>
    Public Overridable Function getBounds() As Point()
        ' Needs m_parentLayerBitmap, which is Nothing until a canvas has been drawn through
        ' this layer. Corners are in screen coordinates, in the order bottom-left, top-left,
        ' top-right, bottom-right. Height 800, X 10, Y 20 and size 100x50 give (10,780),
        ' (10,730), (110,730), (110,780).
        Dim points(3) As Point
        points(0).X = Me.m_X
        points(0).Y = Me.m_parentLayerBitmap.Height - Me.m_Y
        points(1).X = Me.m_X
        points(1).Y = CInt(Me.m_parentLayerBitmap.Height - Me.m_Height - Me.m_Y)
        points(2).X = CInt(Me.m_X + Me.m_Width)
        points(2).Y = points(1).Y
        points(3).X = points(2).X
        points(3).Y = points(0).Y
        Return points
    End Function
    ''' <summary>
    ''' used to mark that a change has been made to this layer, but not layers below it
    ''' </summary>
    Public Sub setDirty()
        Me.m_dirty = True
    End Sub
    ''' <summary>
    ''' save the layer to the specified pdf page
    ''' </summary>
    Public Overridable Sub Save(ByRef page As Object)
        'do nothing here
    End Sub
    ''' <summary>
    ''' deactivte the layer after save
    ''' </summary>
    Public Overridable Sub PostSave()

    End Sub
End Class
