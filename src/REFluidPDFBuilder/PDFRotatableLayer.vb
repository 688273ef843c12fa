' Draws an image layer onto a copy of the page bitmap beneath it, optionally rotated about its
' bottom-left corner, then passes the result to the layer above so the chain composes bottom to
' top. Subclasses supply the picture through LoadScaledImage, which Draw calls only while
' m_scaledImage is Nothing. m_dirty links the methods: RotateLayer and TranslateLayer set it,
' getBounds recomputes corners only while it is set, and Draw clears it after drawing.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' a layer that can be rotated
''' </summary>
Public MustInherit Class PDFRotatableLayer
    Inherits PDFLayer
    Public m_rotation As Int16 = 0

    Private m_points(3) As Point
    Protected m_invisibleColor As Color = Color.Empty
    Protected m_canvasHeight As Int16
    Public Sub New()
        MyBase.New()

        Me.m_X = 5
        Me.m_Y = 5
    End Sub

    ''' <summary>
    ''' let impl set the scaled image
    ''' </summary>
    Protected MustOverride Sub LoadScaledImage()

    ''' <summary>
    ''' Wraps once per call, e.g. 350 plus 30 gives 20 and 10 minus 30 gives 340; exactly 360 is
    ''' kept as 360.
    ''' </summary>
    Public Sub RotateLayer(ByVal rot As Int16) 'in degrees
        Me.m_rotation += rot
        If Me.m_rotation > 360 Then
            Me.m_rotation -= 360
        End If
        If Me.m_rotation < 0 Then
            Me.m_rotation += 360
        End If
        Me.m_dirty = True
    End Sub

    Public Overrides Function Draw(Optional ByVal canvas As Bitmap = Nothing) As Bitmap

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Without a canvas the layer redraws from its stored parent bitmap, but a clean layer with
        ' a child hands straight to that child.
        If canvas Is Nothing Then
            canvas = CType(Me.m_parentLayerBitmap.Clone, Bitmap)
            If Me.m_dirty = False Then
                If Me.m_childLayer Is Nothing = False Then
                    Cursor.Current = Cursors.Default
                    Return Me.m_childLayer.Draw()
                End If

            End If
        Else
            ' The copy is kept so a later call without a canvas can redraw from it.
            Me.m_parentLayerBitmap = CType(canvas.Clone, Bitmap)
        End If

        ' getBounds uses this height to turn bottom-up Y into bitmap rows.
        Me.m_canvasHeight = CShort(canvas.Height)

        If Me.m_scaledImage Is Nothing Then
            Me.LoadScaledImage()
        End If

        Dim g As Graphics = Drawing.Graphics.FromImage(canvas)
        Dim iColor As Integer = Me.m_invisibleColor.ToArgb

        ' Color.Empty converts to ARGB 0, so this fast path means no rotation and no invisible
        ' color; the top edge sits Height plus m_Y above the canvas bottom.
        If (Me.m_rotation = 0) And (iColor = 0) Then 'no gdi
            g.DrawImage(Me.m_scaledImage, CInt(Me.m_X), canvas.Height - Me.m_scaledImage.Height - Me.m_Y)
        Else
            Dim angle As Double = Me.m_rotation * (Math.PI / 180) 'not working when Me.m_rotation/180 * pi
            Dim cos As Double = Math.Cos(angle)
            ' At 90 degrees cos is 0 and sin is -1, so pixel (i, j) lands at x = m_X - j, i + m_Y
            ' above the bottom.
            Dim sin As Double = -Math.Sin(angle)

            Dim pen As New Pen(Color.Empty)
            For i As Int16 = 0 To Me.m_scaledImage.Width - 1
                For j As Int16 = 0 To Me.m_scaledImage.Height - 1

                    ' j counts rows from the image bottom, matching the bottom-up canvas Y.
                    Dim pixelColor As Color = Me.m_scaledImage.GetPixel(i, Me.m_scaledImage.Height - j - 1)
                    ' Pixels matching the invisible color are left out, so the canvas shows
                    ' through them.
                    If Me.m_invisibleColor <> pixelColor Then
                        Dim x As Int16 = CShort(cos * i + sin * j + Me.m_X)
                        Dim y As Int16 = CShort(canvas.Height - (-sin * i + cos * j) - Me.m_Y)
                        If (((x >= 0) And (y < canvas.Height)) And ((x < canvas.Width) And (y >= 0))) = True Then
                            pen.Color = pixelColor
                            g.DrawEllipse(pen, x, y, 1, 1)
                        End If
                    End If

                Next
            Next
            pen.Dispose()
        End If
        g.Dispose()
        ' The bounds are brought up to date before the layer is marked clean, so getBounds
        ' returns them after the Draw. Clean from here on, so a later call without a canvas
        ' can hand straight to the layer above.
        Me.getBounds()
        Me.m_dirty = False

        If Me.m_childLayer Is Nothing Then
            Cursor.Current = Cursors.Default
            Return canvas
        Else
            Cursor.Current = Cursors.Default
            Return Me.m_childLayer.Draw(canvas)
        End If
    End Function
    'return x points from layers bottom left corner
    Public Overrides Function getBounds() As Point()
        If Me.m_dirty = True Then
            Dim angle As Double = Me.m_rotation * (Math.PI / 180) 'not working when Me.m_rotation/180 * pi
            Dim cos As Double = Math.Cos(angle)
            Dim sin As Double = -Math.Sin(angle)
            Me.m_points(0).X = CInt(Me.m_X)
            Me.m_points(0).Y = CInt(Me.m_canvasHeight - Me.m_Y)
            ' Corners run bottom-left, top-left, top-right, bottom-right; unrotated, Width 10,
            ' Height 5, X and Y 5, canvas 100 gives (5,95), (5,91), (14,91), (14,95).
            Me.m_points(1).X = CInt(sin * (Me.m_Height - 1))
            Me.m_points(1).Y = CInt(cos * (Me.m_Height - 1))
            Me.m_points(1).X += Me.m_X
            Me.m_points(1).Y = Me.m_canvasHeight - Me.m_points(1).Y - Me.m_Y
            Me.m_points(2).X = CInt(cos * (Me.m_Width - 1) + sin * (Me.m_Height - 1))
            Me.m_points(2).Y = CInt(-sin * (Me.m_Width - 1) + cos * (Me.m_Height - 1))
            Me.m_points(2).X += Me.m_X
            Me.m_points(2).Y = Me.m_canvasHeight - Me.m_points(2).Y - Me.m_Y
            Me.m_points(3).X = CInt(cos * (Me.m_Width - 1))
            Me.m_points(3).Y = CInt(-sin * (Me.m_Width - 1))
            Me.m_points(3).X += Me.m_X
            Me.m_points(3).Y = Me.m_canvasHeight - Me.m_points(3).Y - Me.m_Y
        End If
        Return Me.m_points
    End Function
End Class
