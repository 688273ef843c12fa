Imports REFluidPDFLib

''' <summary>
''' models a page in a pdf document, contains pdflayers
''' instansiated by pdfbuilder
''' </summary>
Public Class PDFPage
    ''' <summary>
    ''' Paper size is in points; getWidth and getHeight give pixels.
    ''' </summary>
    Private m_PaperWidth As Int16
    Private m_PaperHeight As Int16
    Private m_dpi As Single
    ''' <summary>
    ''' Bottom layer first. Each layer's m_childLayer is the next entry, and the last one's is
    ''' Nothing; the methods below keep the list and the chain in step.
    ''' </summary>
    Protected Friend m_Layers As New ArrayList

    Public Enum LayerType
        Image
        Text
        Attatchment
    End Enum
    Protected Friend Sub New(ByVal PaperWidth As Int16, ByVal PaperHeight As Int16, ByVal dpi As Single)
        Me.m_PaperWidth = PaperWidth
        Me.m_PaperHeight = PaperHeight
        Me.m_dpi = dpi
    End Sub
    ''' <summary>
    ''' convert the fonts in the layers to embed fnots
    ''' </summary>
    Public Sub setEmbedFont(ByVal val As Boolean)
        For Each layer As PDFLayer In Me.m_Layers
            ' Embedding means a text layer stops using a standard font.
            If layer.GetLayerType().Equals(LayerType.Text) Then
                Dim T As PDFTextLayer = CType(layer, PDFTextLayer)
                T.setUseStandardFont(Not val)
            End If
        Next
    End Sub
    ''' <summary>
    ''' deactivate the page and prepare to save the pdf
    ''' </summary>
    Public Sub deactivate()
        For Each layer As PDFLayer In Me.m_Layers
            ' After this no layer has a cached bitmap, so a redraw has to start at the bottom
            ' layer with a canvas.
            layer.m_parentLayerBitmap = Nothing
            layer.m_scaledImage = Nothing
        Next
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
    ''' <summary>
    ''' return the width of the page in pixels
    ''' </summary>
    Public Function getWidth() As Int16
        ' Points to pixels: 612 points at 96 dpi gives 816.
        Return CShort(Me.m_PaperWidth * Me.m_dpi / 72) 'you cant change the width of the page so m_PaperWidth is the original size
    End Function

    Public Function getHeight() As Int16
        Return CShort(Me.m_PaperHeight * Me.m_dpi / 72)
    End Function
    ''' <summary>
    ''' return the first layer on the page
    ''' </summary>
    Public Function getBottomLayer() As PDFLayer
        If Me.m_Layers.Count = 0 Then
            Return Nothing
        Else
            Return CType(Me.m_Layers(0), PDFLayer)
        End If
    End Function
    ''' <summary>
    ''' move a layer up or down the stack, in array terms down index should decrease, up should increase
    ''' </summary>
    Public Sub MoveLayer(ByRef layer As PDFLayer, ByVal moveup As Boolean)

        Dim indexOf As Int16 = CShort(Me.m_Layers.IndexOf(layer))
        Dim child1 As PDFLayer = Nothing
        Dim child2 As PDFLayer = Nothing
        ' moveup means a higher index, drawn later and on top. A move past either end does
        ' nothing.
        If moveup And indexOf = Me.m_Layers.Count - 1 Then 'move up when index of is 0 is ok
            Exit Sub
        ElseIf Not moveup And indexOf = 0 Then
            Exit Sub
        End If

        ' child2 is the layer just below and child1 the one below that. child2 is relinked
        ' past the moving layer to that layer's current child.
        If indexOf > 1 Then
            child1 = CType(Me.m_Layers(indexOf - 2), PDFLayer)
            child2 = child1.m_childLayer
        ElseIf indexOf > 0 Then
            child2 = CType(Me.m_Layers(indexOf - 1), PDFLayer)
        End If
        If child2 Is Nothing = False Then
            child2.m_childLayer = layer.m_childLayer
        End If
        If moveup = True Then
            ' Swaps with the layer above. That layer takes over this one's place, its parent
            ' bitmap and a dirty mark, so a redraw from it repaints both.
            Dim tempLayer As PDFLayer = layer.m_childLayer
            ' The layer always has a child here, since the top layer returned early.
            layer.m_childLayer = layer.m_childLayer.m_childLayer
            tempLayer.m_childLayer = layer
            tempLayer.m_parentLayerBitmap = layer.m_parentLayerBitmap
            tempLayer.setDirty()
            Me.m_Layers.RemoveAt(indexOf)
            Me.m_Layers.Insert(indexOf + 1, layer)
        Else
            If child1 Is Nothing = False Then 'current layer is not the first layer
                child1.m_childLayer = layer 'layer is first child
            End If
            layer.m_childLayer = child2
            ' Moving down, the layer takes the lower neighbour's parent bitmap and is dirtied
            ' so it repaints from there.
            layer.m_parentLayerBitmap = child2.m_parentLayerBitmap
            layer.setDirty()
            Me.m_Layers.RemoveAt(indexOf)
            Me.m_Layers.Insert(indexOf - 1, layer)

        End If

    End Sub
    ''' <summary>
    ''' remove a layer from the page
    ''' </summary>
    Public Sub RemoveLayer(ByRef layer As PDFLayer)
        Dim indexOf As Int16 = CShort(Me.m_Layers.IndexOf(layer))
        ' layer is ByRef: for any index but 0, the caller's variable ends up pointing at the
        ' layer below the removed one.
        If indexOf <> 0 Then
            layer = CType(Me.m_Layers(indexOf - 1), PDFLayer)
            If indexOf = Me.m_Layers.Count - 1 Then
                layer.m_childLayer = Nothing
            Else
                layer.m_childLayer = CType(Me.m_Layers(indexOf + 1), PDFLayer)
            End If

        End If
        ' The layer above takes the removed layer's parent bitmap and is marked dirty, so it
        ' recomposes without the removed layer.
        If indexOf < Me.m_Layers.Count - 1 Then
            Dim tempLayer As PDFLayer = CType(Me.m_Layers(indexOf + 1), PDFLayer)
            tempLayer.m_parentLayerBitmap = CType(Me.m_Layers(indexOf), PDFLayer).m_parentLayerBitmap
            tempLayer.setDirty()
        End If
        ' Removed only after relinking, since the relinking reads neighbours by index.
        Me.m_Layers.RemoveAt(indexOf)
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
    ''' <summary>
    ''' return the next layer after the param layer
    ''' </summary>
    Public Function GetNextLayer(ByRef layer As PDFLayer) As PDFLayer
        ' The top layer returns itself.
        If layer.m_childLayer Is Nothing Then
            Return layer
        Else
            Return layer.m_childLayer
        End If
    End Function
    ''' <summary>
    ''' return the layer before the param layer else param layer
    ''' </summary>
    Public Function GetPrevLayer(ByRef layer As PDFLayer) As PDFLayer
        ' The bottom layer, or a layer not on this page, returns itself.
        Dim indexOf As Int16 = CShort(Me.m_Layers.IndexOf(layer))
        If indexOf > 0 Then
            Return CType(Me.m_Layers(indexOf - 1), PDFLayer)
        Else
            Return layer
        End If
    End Function

    ''' <summary>
    ''' add a layer to the page, return the instance of a pdf layer
    ''' </summary>
    ''' <param name="type">the type of layer to add</param>
    ''' <param name="content">the full path to file containing the content or the pdf page #</param>
    Public Function AddLayer(ByVal type As LayerType, ByVal content As String) As PDFLayer
        Dim layer As PDFLayer
        Select Case type
            Case LayerType.Image
                layer = New PDFImageLayer
            Case LayerType.Text
                layer = New PDFTextLayer
            Case LayerType.Attatchment
                layer = New PDFAttachmentLayer
            Case Else
                Throw New Exception("unsupported layer type")
        End Select
        ' New layers go on top, linked above the old top layer. The new layer has no parent
        ' bitmap until a canvas is drawn through it.
        If Me.m_Layers.Count > 0 Then
            Dim lastLayer As PDFLayer = CType(Me.m_Layers(Me.m_Layers.Count - 1), PDFLayer)
            lastLayer.m_childLayer = layer
        End If
        Me.m_Layers.Add(layer)
        layer.SetContent(content, Me.m_dpi)
        Return layer
    End Function
    ''' <summary>
    ''' persist the page to the specified pdf page
    ''' </summary>
    Public Sub Save(ByVal page As Object, ByVal imageDpi As Int16)
        Dim oPage As IPDFPage = CType(page, IPDFPage)
        oPage.PageWidth = Me.m_PaperWidth
        oPage.PageHeight = Me.m_PaperHeight
        For Each layer As PDFLayer In Me.m_Layers
            ' Layers are written bottom to top; only image layers receive the document image
            ' resolution.
            If layer.GetLayerType = LayerType.Image Then
                Dim img As PDFImageLayer = CType(layer, PDFImageLayer)
                img.setDpi(imageDpi)
                img.Save(page)
            Else
                layer.Save(page)
            End If

        Next
    End Sub
    ''' <summary>
    ''' let each layer finish after the document is saved
    ''' </summary>
    Public Sub PostSave()
        For Each layer As PDFLayer In Me.m_Layers
            layer.PostSave()
        Next
    End Sub
    
End Class
