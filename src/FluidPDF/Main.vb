' The main form of a handheld PDF editor. It holds one PDFBuilder document, a current page and an
' optional selected layer, and shows the rendered page in PageCanvas. Menu handlers add pages and
' text, image and attachment layers, and pointer events on the canvas hit-test handles to move,
' rotate, stretch or scale the selection. m_holdImage keeps the render without selection marks,
' drawBounds paints the outline on a copy, and m_dirty tells UpdatePageCanvas when to re-render.
' Page thumbnails and e-mailed PDFs are temp files, deleted on exit; Load reads the options before
' the first Activated opens a document.
Imports REFluidPDFBuilder

Imports Microsoft.WindowsCE.Forms
Imports Microsoft.WindowsMobile.PocketOutlook
Imports Microsoft.WindowsMobile.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Collections

Public Class Main

    ''' <summary>
    ''' The whole document. New PDF replaces it with a fresh instance and resets the page, layer and
    ''' image fields at the same time.
    ''' </summary>
    Dim m_PDFBuilder As PDFBuilder
    ''' <summary>
    ''' The selected layer, or Nothing when no layer is selected. setMenuState, drawBounds and the
    ''' pointer handlers all branch on it, and CleanCanvas always clears it.
    ''' </summary>
    Dim m_currentLayer As PDFLayer = Nothing
    Dim m_currentPage As PDFPage = Nothing
    ''' <summary>
    ''' The rendered page with no selection marks. drawBounds draws on a clone of it, so this image
    ''' stays unmarked for the next outline.
    ''' </summary>
    Dim m_holdImage As Image = Nothing
    ''' <summary>
    ''' Set when a layer changed in a way that needs a new render. UpdatePageCanvas redraws only
    ''' when it is True and then clears it.
    ''' </summary>
    Dim m_dirty As Boolean = False
    Dim m_PageDlg As newPageDlg
    Dim m_options As New Options
    ''' <summary>
    ''' Thumbnail file paths in page order: entry i belongs to page i+1, because GetPageNumber is
    ''' used 1-based. ViewPagesDlg gets this list, so a row it selects maps straight to a page
    ''' index.
    ''' </summary>
    Dim m_PageImages As ArrayList
    ''' <summary>
    ''' Temp PDFs handed to the mail compose form. They are deleted only at exit, never after
    ''' sending.
    ''' </summary>
    Dim m_SentFiles As ArrayList
    ''' <summary>
    ''' Set only after a save completes and cleared by every edit. While MenuItemSave is enabled, a
    ''' False value makes New and Exit ask about saving.
    ''' </summary>
    Dim m_Saved As Boolean = False
    ''' <summary>
    ''' True until the first Activated event, which runs the one-time startup.
    ''' </summary>
    Dim m_startup As Boolean = True

    ''' <summary>
    ''' Starting folder for the picture picker. It is replaced by the folder of each picked image
    ''' and is used only if that folder still exists.
    ''' </summary>
    Dim m_LastImgLoc As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "/My Pictures"

    ''' <summary>
    ''' Adds a page and makes it current. Before that, the current page is rendered and its
    ''' thumbnail saved, so the page list keeps an up-to-date picture of it. If the dialog is
    ''' cancelled, the old page stays deactivated but is still shown.
    ''' </summary>
    Private Sub MenuItemAddPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddPage.Click
        Dim ratio As Single
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return

            UpdatePageCanvas()
            If Not m_currentPage Is Nothing Then
                SavePageImage()
                m_currentPage.deactivate()
            End If

            If (m_PageDlg.ShowDialog() = DialogResult.OK) Then
                ratio = 0
                ' Picks the axis that limits the fit and leaves a 35-pixel margin on it. Example:
                ' working area 240x268 and a page of 8.5x11 give 268/11 = 24.4 < 240/8.5 = 28.2,
                ' so ratio = (268-35)/11 ≈ 21.2.
                If (Screen.PrimaryScreen.WorkingArea.Height / m_PageDlg.PageHeight < Screen.PrimaryScreen.WorkingArea.Width / m_PageDlg.PageWidth) Then
                    ratio = (Screen.PrimaryScreen.WorkingArea.Height - 35) / m_PageDlg.PageHeight
                Else
                    ratio = (Screen.PrimaryScreen.WorkingArea.Width - 35) / m_PageDlg.PageWidth
                End If

                ' The selection is cleared before the page exists, so setMenuState below takes its
                ' "page, no layer" branch and enables the insert items.
                m_currentLayer = Nothing
                ' The dialog's width and height are multiplied by 72 before they reach AddPage;
                ' the screen ratio is passed separately.
                m_currentPage = m_PDFBuilder.AddPage(m_PageDlg.PageWidth * 72, m_PageDlg.PageHeight * 72, ratio)

                ' SizeCanvas reads m_currentPage, so it must come after AddPage.
                SizeCanvas()
                CleanCanvas()
                setMenuState()

                ' These two items are turned on here only. If the page dialog is cancelled on a
                ' new document, the document has no pages and Save and Send stay off.
                MenuItemSave.Enabled = True
                MenuItemSend.Enabled = True

                m_Saved = False
            End If

            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Add Page>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Starts a new document. The old one may be saved first; if that save is cancelled or fails,
    ''' m_Saved stays False and nothing is discarded.
    ''' </summary>
    Private Sub MenuItemNewPDF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemNewPDF.Click
        Try
            If Not m_Saved And MenuItemSave.Enabled Then
                Select Case MsgBox("The document has not been saved, would you like to save it now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Unsaved Document")
                    Case MsgBoxResult.Yes
                        MenuItemSave_Click(sender, e)
                        If Not m_Saved Then Return
                    Case MsgBoxResult.No
                End Select
            End If

            m_PDFBuilder = New PDFBuilder
            ' The builder gets these two resource strings before the key is checked.
            m_PDFBuilder.m_regSite = My.Resources.RegSite
            m_PDFBuilder.m_prog = My.Resources.prog

            ' When the key is not accepted, the demo counter is shown and advanced. Example:
            ' trialDocs = 3 shows "7 documents left", then saves 4. When trialDocs reaches 10, the
            ' main menus are disabled and the count stops rising.
            If Not m_PDFBuilder.SetRegistrationKey(m_options.registrationKey) Then
                MsgBox("You have " & (10 - m_options.trialDocs).ToString & " documents left in demonstration mode.")
                If m_options.trialDocs = 10 Then
                    MenuItemFile.Enabled = False
                    MenuItemEdit.Enabled = False
                    MenuItemPage.Enabled = False
                    MenuItemInsert.Enabled = False
                Else
                    MenuItemFile.Enabled = True
                    MenuItemEdit.Enabled = True
                    MenuItemPage.Enabled = True
                    MenuItemInsert.Enabled = True
                    m_options.trialDocs += 1
                    m_options.Save()
                End If
            End If
            ' Drops every reference into the old document before the new builder is used.
            PageCanvas.Image = Nothing
            m_currentLayer = Nothing
            m_currentPage = Nothing
            m_holdImage = Nothing
            m_dirty = False
            ' The old document's page thumbnails go with it.
            If Not m_PageImages Is Nothing Then
                For Each filename As String In m_PageImages
                    System.IO.File.Delete(filename)
                Next
                ' The list object is kept and only emptied. It is Nothing during the first call at
                ' startup, which the check above allows for.
                m_PageImages.Clear()
            End If
            setMenuState()

            MenuItemSave.Enabled = False
            MenuItemSend.Enabled = False

            ' Goes straight to the page dialog, so a new document starts by choosing its first
            ' page size.
            Me.MenuItemAddPage_Click(sender, e)
        Catch ex As Exception
            MsgBox("An Error has occurred. <New Document>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected text layer. The menu item is enabled only when a text layer is selected,
    ''' which the cast to PDFTextLayer relies on.
    ''' </summary>
    Private Sub MenuItemProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemProperties.Click
        Dim textString As String

        Try
            If Not SystemUtility.isMemoryAvailable() Then Return

            Dim pTLayer As PDFTextLayer = m_currentLayer
            Dim Dlg As New TextDlg

            Dlg.SetBold(pTLayer.GetBold())
            Dlg.SetItalic(pTLayer.GetItalic())
            Dlg.SetFontSize(pTLayer.GetFontSize())
            Dlg.SetFont(pTLayer.GetFontFamily)
            Dlg.SetColor(pTLayer.GetColor())
            Dlg.SetText(pTLayer.GetText())

            If (Dlg.ShowDialog() = DialogResult.OK) Then
                ' Any character above code 255 switches the whole document to embedded fonts, and
                ' the switch is never turned back off. Example: "é" (233) does not trigger it, but
                ' "€" (8364) does.
                If Not m_PDFBuilder.getEmbedFonts Then
                    textString = Dlg.TextString.ToString
                    For Each ch As Char In textString
                        If Convert.ToInt32(ch) > 255 Then
                            m_PDFBuilder.setEmbedFonts(True)
                            ' After embedding is switched on, the selection moves to the bottom
                            ' layer and the canvas image is dropped. The UpdatePageCanvas call
                            ' below then redraws through that layer.
                            m_currentLayer = m_currentPage.getBottomLayer
                            PageCanvas.Image = Nothing
                            Exit For
                        End If
                    Next
                End If

                pTLayer.SetText(Dlg.TextString)
                pTLayer.SetBold(Dlg.Bold)
                pTLayer.SetItalic(Dlg.Italic)
                pTLayer.SetColor(Dlg.TextColor)
                pTLayer.SetFont(Dlg.TextFontFamily, Dlg.TextFontSize)

                ' m_dirty is set before UpdatePageCanvas so that the call really re-renders
                ' instead of reusing m_holdImage.
                m_dirty = True
                UpdatePageCanvas()
                pTLayer.setDirty()
                drawBounds()

                m_Saved = False
            End If

            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Edit Properties>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' MoveLayer with True moves the selected layer one step up the stack. The image is then
    ''' rebuilt by calling Draw(Nothing) on the bottom layer rather than on the moved one.
    ''' </summary>
    Private Sub MenuItemForward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemForward.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            m_currentPage.MoveLayer(m_currentLayer, True)
            m_holdImage = m_currentPage.getBottomLayer().Draw(Nothing)
            PageCanvas.Image = m_holdImage
            drawBounds()
            m_Saved = False

        Catch ex As Exception
            MsgBox("An Error has occurred. <Bring Forward>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The same as Bring Forward, but MoveLayer gets False and moves the layer down.
    ''' </summary>
    Private Sub MenuItemBackward_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemBackward.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            m_currentPage.MoveLayer(m_currentLayer, False)
            m_holdImage = m_currentPage.getBottomLayer().Draw(Nothing)
            PageCanvas.Image = m_holdImage
            drawBounds()
            m_Saved = False

        Catch ex As Exception
            MsgBox("An Error has occurred. <Send Backward>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a folder and file name and writes the PDF there. m_Saved becomes True only if
    ''' SaveFile returns without an exception.
    ''' </summary>
    Private Sub MenuItemSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemSave.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return

            Dim dlg As New SaveDlg
            Dim filename As String

            If (dlg.ShowDialog() = DialogResult.OK) Then
                filename = System.IO.Path.Combine(dlg.FolderTextBox.Text, dlg.FileTextBox.Text)

                ' File.OpenWrite is a probe that fails if the path cannot be opened for writing.
                ' It creates an empty file when none exists, and SaveFile then writes over it.
                Try
                    Dim file As System.IO.FileStream
                    file = System.IO.File.OpenWrite(filename)
                    file.Close()
                Catch ex As Exception
                    MsgBox("Failed to open file.  Another program may already have it open.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Save Error")
                    Cursor.Current = Cursors.Default
                    Exit Sub
                End Try

                SaveFile(filename)
                m_Saved = True
            End If
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Save PDF>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Writes the document to the given path, then rebuilds the canvas. The caller's selection is
    ''' lost: the bottom layer, if any, becomes selected.
    ''' </summary>
    Private Sub SaveFile(ByVal filename As String)

        Cursor.Current = Cursors.WaitCursor

        ' Forced collections before and after Save free memory for and after the write. Every
        ' other large redraw in the form follows the same pattern.
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' The image DPI and encryption key are taken from m_options at each save, so changes made
        ' in the Options dialog apply to the next save.
        m_PDFBuilder.ImageDpi(Me.m_options.imageDpi)
        m_PDFBuilder.setEncryptionKey(Me.m_options.encryptionKey)
        m_PDFBuilder.Save(filename)

        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' The canvas is resized, whitened and redrawn from the bottom layer, so what is shown
        ' matches the document state after saving.
        SizeCanvas()
        CleanCanvas()
        m_currentLayer = m_currentPage.getBottomLayer()
        If Not m_currentLayer Is Nothing Then
            m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
            drawBounds()
        End If
        setMenuState()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes the document to a temp PDF and opens a mail compose form with it attached.
    ''' </summary>
    Private Sub MenuItemSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemSend.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return


            ' Only the unique name is kept. The last four characters (".tmp") are swapped for
            ' ".pdf"; for example "\Temp\tmp5A.tmp" becomes "\Temp\tmp5A.pdf".
            Dim tempFile As String = System.IO.Path.GetTempFileName
            ' Only the name is used; the empty file it creates is deleted.
            System.IO.File.Delete(tempFile)
            tempFile = tempFile.Substring(0, tempFile.Length - 4) & ".pdf"
            SaveFile(tempFile)

            Dim att As New Attachment(tempFile)
            Dim msg As New EmailMessage
            msg.Attachments.Add(att)
            MessagingApplication.DisplayComposeForm(msg)

            ' The path is recorded so that Exit deletes the file later.
            m_SentFiles.Add(tempFile)
        Catch ex As Exception
            MsgBox("An Error has occurred. <Send PDF>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The dialog works on m_options itself. Only the metric-units flag is copied back out, into
    ''' the page dialog.
    ''' </summary>
    Private Sub MenuItemOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemOptions.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            Dim dlg As New OptionsDlg
            dlg.SetOptions(m_options)
            dlg.ShowDialog()
            m_PageDlg.setUseMetricUnits(m_options.useMetricUnits)
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <File Options>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Offers to save, then deletes every thumbnail file and every sent PDF before closing the
    ''' form. A cancelled save aborts the exit, and the temp files are kept.
    ''' </summary>
    Private Sub MenuItemExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemExit.Click

        Dim filename As String
        Dim filelist As IEnumerator
        Dim filesSent As IEnumerator

        Try
            If Not m_Saved And MenuItemSave.Enabled Then
                Select Case MsgBox("The document has not been saved, would you like to save it now?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Unsaved Document")
                    Case MsgBoxResult.Yes
                        MenuItemSave_Click(sender, e)
                        If Not m_Saved Then Return
                    Case MsgBoxResult.No
                End Select
            End If

            filelist = m_PageImages.GetEnumerator()
            While filelist.MoveNext()
                filename = filelist.Current
                System.IO.File.Delete(filename)
            End While

            filesSent = m_SentFiles.GetEnumerator()
            While filesSent.MoveNext()
                filename = filesSent.Current
                System.IO.File.Delete(filename)
            End While

            Me.Close()

        Catch ex As Exception
            MsgBox("An Error has occurred. <Exit>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' InputPanel1 is turned off on every activation. The startup block runs only once.
    ''' </summary>
    Private Sub Main_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        InputPanel1.Enabled = False
        Try
            If m_startup Then
                m_startup = False

                ' The page dialog must exist before MenuItemNewPDF_Click, because that call goes
                ' on to AddPage, which shows the dialog.
                m_PageDlg = New newPageDlg()
                m_PageDlg.setUseMetricUnits(m_options.useMetricUnits)
                MenuItemNewPDF_Click(sender, e)
                ' Both lists are created only after the first document is opened. NewPDF's Nothing
                ' check covers that first call, and SavePageImage is not reached then because no
                ' page is current yet.
                m_PageImages = New ArrayList
                m_SentFiles = New ArrayList
            End If

        Catch ex As Exception
            MsgBox("An Error has occurred. <Application Startup>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Paints the selection outline and handles on a clone of m_holdImage and shows the clone.
    ''' Corner 0 is the layer origin, corner 2 is the scale handle, the midpoint of corners 2 and 3
    ''' stretches X, and the midpoint of corners 1 and 2 stretches Y. Each handle is a 10x10 square
    ''' centred on its point, the same rectangles PageCanvas_MouseDown tests.
    ''' </summary>
    Private Sub drawBounds(Optional ByVal retry As Boolean = True)
        Try
            If m_currentLayer Is Nothing Then Return
            Dim DrawingImage As Image = m_holdImage.Clone()
            Dim Canvas As Graphics
            Canvas = Graphics.FromImage(DrawingImage)
            'Draw bounds
            Canvas.DrawPolygon(New Pen(Color.Red, 2), m_currentLayer.getBounds())
            'Draw handles
            Dim pt As Point
            ' Only image layers get the scale and stretch-Y handles. Text layers get only the
            ' stretch-X square and the rotation dot, and attachments get only the outline.
            If m_currentLayer.GetLayerType = PDFPage.LayerType.Image Then
                Canvas.FillRectangle(New SolidBrush(Color.Red), m_currentLayer.getBounds()(2).X - 5, m_currentLayer.getBounds()(2).Y - 5, 10, 10)

                pt.X = (m_currentLayer.getBounds()(2).X + m_currentLayer.getBounds()(3).X) / 2
                pt.Y = (m_currentLayer.getBounds()(2).Y + m_currentLayer.getBounds()(3).Y) / 2
                Canvas.FillRectangle(New SolidBrush(Color.Red), pt.X - 5, pt.Y - 5, 10, 10)

                pt.X = (m_currentLayer.getBounds()(1).X + m_currentLayer.getBounds()(2).X) / 2
                pt.Y = (m_currentLayer.getBounds()(1).Y + m_currentLayer.getBounds()(2).Y) / 2
                Canvas.FillRectangle(New SolidBrush(Color.Red), pt.X - 5, pt.Y - 5, 10, 10)

            End If
            'Draw rotation handle
            If (m_currentLayer.GetLayerType = PDFPage.LayerType.Text) Or (m_currentLayer.GetLayerType = PDFPage.LayerType.Image) Then
                pt.X = (m_currentLayer.getBounds()(2).X + m_currentLayer.getBounds()(3).X) / 2
                pt.Y = (m_currentLayer.getBounds()(2).Y + m_currentLayer.getBounds()(3).Y) / 2
                Canvas.FillRectangle(New SolidBrush(Color.Red), pt.X - 5, pt.Y - 5, 10, 10)

                Dim R As PDFRotatableLayer = m_currentLayer
                ' The rotation dot sits m_Height+10 pixels from corner 0 along the layer's rotated
                ' up axis. At 0 degrees (cos 1, sin 0) it is directly above corner 0. At 90
                ' degrees (cos 0, sin -1) it is m_Height+10 to the left.
                Dim cosA As Double = Math.Cos(R.m_rotation * Math.PI / 180)
                Dim sinA As Double = -Math.Sin(R.m_rotation * Math.PI / 180)
                pt.X = sinA * (R.m_Height + 10)
                pt.Y = cosA * (R.m_Height + 10)
                pt.X = pt.X + m_currentLayer.getBounds()(0).X
                pt.Y = m_currentLayer.getBounds()(0).Y - pt.Y
                Canvas.FillEllipse(New SolidBrush(Color.Red), pt.X - 5, pt.Y - 5, 10, 10)
            End If

            Canvas.Dispose()
            PageCanvas.Image = DrawingImage
        Catch ex As Exception
            ' Memory is freed and the drawing tried once more.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            ' The retry flag limits this to one extra attempt, so a second failure is silently
            ' ignored and the old canvas image stays.
            If retry Then drawBounds(False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current render and re-renders only when m_dirty is set, through the selected
    ''' layer's Draw(Nothing). The old image is released and collected first, so the two bitmaps are
    ''' not held at once. With no selection, nothing happens and m_dirty keeps its value.
    ''' </summary>
    Private Sub UpdatePageCanvas()
        If Not m_currentLayer Is Nothing Then
            If m_dirty Then
                m_holdImage = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                m_holdImage = m_currentLayer.Draw(Nothing)
            End If

            PageCanvas.Image = m_holdImage
            m_dirty = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the menu items for three cases: no page, a page with no selection, and a selected
    ''' layer. In the last case Properties depends on the layer type, Delete and the stacking items
    ''' are always on, and the insert items keep their previous state.
    ''' </summary>
    Private Sub setMenuState()
        If m_currentPage Is Nothing Then
            MenuItemPageDelete.Enabled = False
            MenuItemChangePage.Enabled = False
            MenuItemSave.Enabled = False
            MenuItemSend.Enabled = False

            MenuItemProperties.Enabled = False
            MenuItemProperties2.Enabled = False

            MenuItemDelete.Enabled = False
            MenuItemDelete2.Enabled = False

            MenuItemForward.Enabled = False
            MenuItemBringForward2.Enabled = False
            MenuItemBackward.Enabled = False
            MenuItemSendBackward2.Enabled = False

            MenuItemAddImage.Enabled = False
            MenuItemAddFileAtt.Enabled = False
            MenuItemAddText.Enabled = False
            MenuItemAddVoiceNote.Enabled = False
        ElseIf (m_currentLayer Is Nothing And Not m_currentPage Is Nothing) Then
            MenuItemAddImage.Enabled = True
            MenuItemAddFileAtt.Enabled = True
            MenuItemAddText.Enabled = True
            MenuItemAddVoiceNote.Enabled = True

            MenuItemPageDelete.Enabled = True
            MenuItemChangePage.Enabled = True

            MenuItemProperties.Enabled = False
            MenuItemProperties2.Enabled = False

            MenuItemDelete.Enabled = False
            MenuItemDelete2.Enabled = False

            MenuItemForward.Enabled = False
            MenuItemBringForward2.Enabled = False
            MenuItemBackward.Enabled = False
            MenuItemSendBackward2.Enabled = False
        Else
            Select Case m_currentLayer.GetLayerType
                Case PDFPage.LayerType.Image
                    MenuItemProperties.Enabled = False
                    MenuItemProperties2.Enabled = False

                    MenuItemForward.Enabled = True
                    MenuItemBringForward2.Enabled = True
                    MenuItemBackward.Enabled = True
                    MenuItemSendBackward2.Enabled = True
                Case PDFPage.LayerType.Text
                    MenuItemProperties.Enabled = True
                    MenuItemProperties2.Enabled = True

                    MenuItemForward.Enabled = True
                    MenuItemBringForward2.Enabled = True
                    MenuItemBackward.Enabled = True
                    MenuItemSendBackward2.Enabled = True
                Case PDFPage.LayerType.Attatchment
                    MenuItemProperties.Enabled = False
                    MenuItemProperties2.Enabled = False

                    MenuItemForward.Enabled = True
                    MenuItemBringForward2.Enabled = True
                    MenuItemBackward.Enabled = True
                    MenuItemSendBackward2.Enabled = True
            End Select

            MenuItemDelete.Enabled = True
            MenuItemDelete2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Load runs before the first Activated, so the options are ready when startup reads
    ''' useMetricUnits and the registration key.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_options.Load()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Load Application>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Saves a 75x75 JPEG thumbnail of the current render into a temp folder and records its path
    ''' at the page's slot in m_PageImages. It expects m_holdImage to be set.
    ''' </summary>
    Private Sub SavePageImage()
        If (m_currentPage Is Nothing) Then Return

        Dim fileURL As String
        Dim tempDir As String
        Dim dRect As Rectangle
        Dim sRect As Rectangle
        Dim g As Graphics

        ' Only the top-left square of the render is used. Example: a 180x233 canvas gives a
        ' 180x180 source square, which is scaled down to 75x75.
        Dim minDim As Int16 = Math.Min(m_holdImage.Width, m_holdImage.Height)

        tempDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\Contoso\temp\"
        System.IO.Directory.CreateDirectory(tempDir)
        fileURL = tempDir & System.IO.Path.GetRandomFileName
        Dim thumb As New Bitmap(75, 75)
        g = Graphics.FromImage(thumb)

        sRect = New Rectangle(0, 0, minDim, minDim)
        dRect = New Rectangle(0, 0, 75, 75)
        g.DrawImage(m_holdImage, dRect, sRect, GraphicsUnit.Pixel)
        g.Dispose()
        ' Written through a stream, so the file is found again under the same path by File.Delete.
        Using file As System.IO.FileStream = System.IO.File.Create(fileURL)
            thumb.Save(file, Imaging.ImageFormat.Jpeg)
        End Using

        thumb.Dispose()
        thumb = Nothing

        GC.Collect()
        GC.WaitForPendingFinalizers()

        Dim pageIndex As Int16 = m_PDFBuilder.GetPageNumber(m_currentPage)

        ' GetPageNumber is 1-based. If the list already has a slot for this page, the old
        ' thumbnail file is deleted and replaced. Otherwise the path is inserted, so it is
        ' appended when the page is the next one. Example: page 3 with Count 3 replaces entry 2;
        ' page 3 with Count 2 inserts at index 2.
        If m_PageImages.Count >= pageIndex Then
            System.IO.File.Delete(m_PageImages(pageIndex - 1))
            m_PageImages.RemoveAt(pageIndex - 1)
        End If
        m_PageImages.Insert(pageIndex - 1, fileURL)

    End Sub


    ''' <summary>
    ''' Sizes the canvas to the current page's dimensions and centres it in the working area,
    ''' shifted 13 pixels up. Example: a 240-wide area and a 180-wide page give Left = 120 - 90 =
    ''' 30.
    ''' </summary>
    Private Sub SizeCanvas()
        PageCanvas.Height = m_currentPage.getHeight()
        PageCanvas.Width = m_currentPage.getWidth()
        PageCanvas.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - PageCanvas.Width / 2
        PageCanvas.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - PageCanvas.Height / 2 - 13
        PageCanvas.Visible = True
    End Sub

    ''' <summary>
    ''' Replaces m_holdImage with a blank white bitmap the size of the canvas and clears the
    ''' selection. Callers that want a layer drawn select one again afterwards.
    ''' </summary>
    Private Sub CleanCanvas()
        Dim g As Graphics
        Dim srcImage As Bitmap
        Dim dataImage As Bitmap

        dataImage = New Bitmap(PageCanvas.Width, PageCanvas.Height)
        'create temporary image
        srcImage = New Bitmap(1, 1)
        srcImage.SetPixel(0, 0, Color.White)

        g = Graphics.FromImage(dataImage)
        ' Under Mono the stretched pixel fades out towards the edges, so the page is filled first.
        g.Clear(Color.White)

        Dim sRect As New Rectangle(0, 0, 1, 1)
        Dim dRect As New Rectangle(0, 0, PageCanvas.Width, PageCanvas.Height)

        g.DrawImage(srcImage, dRect, sRect, GraphicsUnit.Pixel)
        srcImage.Dispose()
        srcImage = Nothing
        ' The old render is disposed here, so nothing else may still be holding m_holdImage when
        ' this runs.
        If Not m_holdImage Is Nothing Then m_holdImage.Dispose()
        m_holdImage = dataImage
        PageCanvas.Image = m_holdImage
        m_currentLayer = Nothing


        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Deletes the current page and its thumbnail, then shows the first remaining page. If no pages
    ''' remain, the form goes back to the "no page" state.
    ''' </summary>
    Private Sub MenuItemPageDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemPageDelete.Click
        Try
            If MsgBoxResult.No = MsgBox("Are you sure you want to delete this page?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete Page") Then
                Return
            End If

            Dim pageIndex As Int16 = m_PDFBuilder.GetPageNumber(m_currentPage)


            If m_PageImages.Count >= pageIndex Then
                System.IO.File.Delete(m_PageImages(pageIndex - 1))
                m_PageImages.RemoveAt(pageIndex - 1)
            End If

            ' GetPageNumber is 1-based and RemovePage is given the 0-based index, hence the - 1.
            ' The thumbnail list is cut at the same index, so the two stay aligned.
            m_PDFBuilder.RemovePage(pageIndex - 1)


            If (m_PDFBuilder.getPageCount() > 0) Then
                ' After a delete, the first page is always shown, whatever page was deleted.
                m_currentPage = m_PDFBuilder.GetPage(0)
                SizeCanvas()
                CleanCanvas()
                m_currentLayer = m_currentPage.getBottomLayer()
                ' The bottom layer is selected and drawn onto the blank canvas, but the outline is
                ' not painted until the next drawBounds.
                If Not m_currentLayer Is Nothing Then
                    m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                End If
                setMenuState()
            Else
                PageCanvas.Image = Nothing
                m_currentLayer = Nothing
                m_currentPage = Nothing
                m_holdImage = Nothing
                m_dirty = False
                setMenuState()
                MenuItemSave.Enabled = False
                MenuItemSend.Enabled = False
            End If

            GC.Collect()
            GC.WaitForPendingFinalizers()

        Catch ex As Exception
            MsgBox("An Error has occurred. <Page Delete>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The current page's thumbnail is refreshed first, so the page list shows its latest content.
    ''' The selected row index is then used directly as the page index.
    ''' </summary>
    Private Sub MenuItemChangePage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemChangePage.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            SavePageImage()

            Dim Dlg As New ViewPagesDlg
            Dlg.setPageImages(m_PageImages)

            If Dlg.ShowDialog() = DialogResult.OK Then
                ' Row i in the dialog is entry i of m_PageImages, and that is page index i in the
                ' builder.
                m_currentPage = m_PDFBuilder.GetPage(Dlg.PagesList.SelectedIndices(0))
                SizeCanvas()
                CleanCanvas()
                m_currentLayer = m_currentPage.getBottomLayer()
                If Not m_currentLayer Is Nothing Then
                    m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                End If
                setMenuState()
            End If

            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Change Page>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected layer. If layers remain, the bottom one becomes selected and the image
    ''' is rebuilt from it. Otherwise the canvas is reset to blank white.
    ''' </summary>
    Private Sub MenuItemDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemDelete.Click
        Try
            If MsgBoxResult.No = MsgBox("Are you sure you want to delete this item?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Delete") Then
                Return
            End If
            m_currentPage.RemoveLayer(m_currentLayer)
            If Not m_currentPage.getBottomLayer() Is Nothing Then
                m_currentLayer = m_currentPage.getBottomLayer()
                m_holdImage = m_currentLayer.Draw(Nothing)
                PageCanvas.Image = m_holdImage
            Else
                m_currentLayer = Nothing
                SizeCanvas()
                CleanCanvas()
            End If
            setMenuState()

        Catch ex As Exception
            MsgBox("An Error has occurred. <Item Delete>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub MenuItemAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAbout.Click
        Try
            Dim Dlg As New About
            Dlg.SetOptions(m_options)
            Dlg.ShowDialog()
            Me.Show()
            m_PDFBuilder.SetRegistrationKey(m_options.registrationKey)
        Catch ex As Exception
            MsgBox("An Error has occurred. <Show About>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub MenuItemHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemHelp.Click
        Dim Dlg As New HelpDlg
        Dlg.ShowDialog()
    End Sub


    ''' <summary>
    ''' Gesture state for the canvas: the last pointer position, the current drag mode, and the
    ''' width/height ratio that a Scale drag keeps.
    ''' </summary>
    Private Structure PDFState
        Dim startX As Int16
        Dim startY As Int16
        Dim state As canvasState
        Dim ratio As Double
    End Structure

    ''' <summary>
    ''' Drag modes set by MouseDown and applied by MouseMove. SelectObject means the press hit no
    ''' handle and no layer.
    ''' </summary>
    Public Enum canvasState
        Move
        Rotate
        Scale
        StretchX
        StretchY
        SelectObject
    End Enum

    Dim m_state As PDFState

    ''' <summary>
    ''' Picks the drag mode. Handles of the selected layer are tested first: scale, then stretch Y
    ''' (images only), then stretch X, then rotate (images and text). Only then are layers
    ''' hit-tested from the top of the stack down. The first layer hit is selected in Move mode; a
    ''' miss on every layer deselects.
    ''' </summary>
    Private Sub PageCanvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageCanvas.MouseDown
        If m_currentPage Is Nothing Then Return
        m_state.startX = e.X
        m_state.startY = e.Y

        'Check for scale
        If Not m_currentLayer Is Nothing Then

            If m_currentLayer.GetLayerType = PDFPage.LayerType.Image Then
                Dim R As New Rectangle(m_currentLayer.getBounds()(2).X - 5, m_currentLayer.getBounds()(2).Y - 5, 10, 10)
                If R.Contains(e.X, e.Y) Then
                    m_state.state = canvasState.Scale
                    ' The aspect ratio is fixed at press time, so the whole drag keeps the
                    ' proportions the image had when it started.
                    m_state.ratio = m_currentLayer.m_Width / m_currentLayer.m_Height
                    Return
                End If

                Dim pt As Point
                pt.X = (m_currentLayer.getBounds()(1).X + m_currentLayer.getBounds()(2).X) / 2
                pt.Y = (m_currentLayer.getBounds()(1).Y + m_currentLayer.getBounds()(2).Y) / 2
                R = New Rectangle(pt.X - 5, pt.Y - 5, 10, 10)
                If (R.Contains(e.X, e.Y)) Then
                    m_state.state = canvasState.StretchY
                    Return
                End If
            End If
            If (m_currentLayer.GetLayerType = PDFPage.LayerType.Image) Or (m_currentLayer.GetLayerType = PDFPage.LayerType.Text) Then

                Dim pt As Point
                pt.X = (m_currentLayer.getBounds()(2).X + m_currentLayer.getBounds()(3).X) / 2
                pt.Y = (m_currentLayer.getBounds()(2).Y + m_currentLayer.getBounds()(3).Y) / 2
                Dim R As New Rectangle(pt.X - 5, pt.Y - 5, 10, 10)
                If (R.Contains(e.X, e.Y)) Then
                    m_state.state = canvasState.StretchX
                    Return
                End If

                Dim L As PDFRotatableLayer = m_currentLayer
                Dim cosA As Double = Math.Cos(-L.m_rotation * Math.PI / 180)
                Dim sinA As Double = -Math.Sin(-L.m_rotation * Math.PI / 180)

                ' Maps the touch into the layer's own frame: the origin is corner 0, y points up
                ' and the rotation is undone. At rotation 0 this is simply (e.X - x0, y0 - e.Y).
                pt.X = cosA * (e.X - m_currentLayer.getBounds()(0).X) + sinA * (m_currentLayer.getBounds()(0).Y - e.Y)
                pt.Y = -sinA * (e.X - m_currentLayer.getBounds()(0).X) + cosA * (m_currentLayer.getBounds()(0).Y - e.Y)

                ' In that frame the rotation dot is centred at (0, m_Height+10), so this 10x10 box
                ' covers local y from m_Height+5 to m_Height+15.
                R = New Rectangle(-5, m_currentLayer.m_Height + 5, 10, 10)
                If (R.Contains(pt.X, pt.Y)) Then
                    m_state.state = canvasState.Rotate
                    Return
                End If
            End If
        End If

        ' Walks up to the top layer. GetNextLayer returning the same layer it was given marks the
        ' top.
        Dim curLayer As PDFLayer = m_currentPage.getBottomLayer
        Dim lastLayer As PDFLayer
        'Step through the page's layers to the top one
        While Not curLayer Is Nothing
            lastLayer = curLayer
            curLayer = m_currentPage.GetNextLayer(curLayer)
            If curLayer.Equals(lastLayer) Then Exit While
        End While

        ' Tests layers from the top down, so a layer drawn over another wins the touch.
        While Not curLayer Is Nothing
            Dim sinA As Double = 0
            Dim cosA As Double = 1
            ' Attachment layers are tested unrotated (cos 1, sin 0). Only image and text layers
            ' are treated as rotatable.
            If (curLayer.GetLayerType = PDFPage.LayerType.Image) Or (curLayer.GetLayerType = PDFPage.LayerType.Text) Then
                Dim L As PDFRotatableLayer = curLayer
                cosA = Math.Cos(-L.m_rotation * Math.PI / 180)
                sinA = -Math.Sin(-L.m_rotation * Math.PI / 180)
            End If
            Dim newX As Single = cosA * (e.X - curLayer.getBounds()(0).X) + sinA * (curLayer.getBounds()(0).Y - e.Y)
            Dim newY As Single = -sinA * (e.X - curLayer.getBounds()(0).X) + cosA * (curLayer.getBounds()(0).Y - e.Y)

            ' A local-frame hit test: the layer occupies 0..m_Width by 0..m_Height from corner 0.
            Dim layerRect As New Rectangle(0, 0, curLayer.m_Width, curLayer.m_Height)


            If layerRect.Contains(newX, newY) Then
                m_state.state = canvasState.Move
                m_currentLayer = curLayer
                setMenuState()
                m_dirty = False
                Return
            Else
                Dim ptempLayer As PDFLayer = curLayer
                curLayer = m_currentPage.GetPrevLayer(curLayer)
                ' GetPrevLayer returning the same layer marks the bottom. Nothing was hit, so the
                ' selection is cleared and the unmarked render is shown.
                If curLayer.Equals(ptempLayer) Then
                    PageCanvas.Image = m_holdImage
                    m_currentLayer = Nothing
                    setMenuState()
                    Exit While
                End If
            End If
        End While

        m_state.state = canvasState.SelectObject

        ' m_dirty is cleared so that the MouseUp after a simple tap does not re-render.
        m_dirty = False

    End Sub

    ''' <summary>
    ''' Applies the current drag mode on each move with the left button down, marks the document
    ''' unsaved and repaints the outline. startX/startY are updated at the end, so Move uses the
    ''' small step since the last event rather than the total distance.
    ''' </summary>
    Private Sub PageCanvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageCanvas.MouseMove
        If m_currentLayer Is Nothing Then Return
        If e.Button = MouseButtons.Left Then
            Select Case m_state.state
                Case canvasState.Move
                    ' Screen y grows downward while the layer's y grows upward, so the y step is
                    ' negated.
                    m_currentLayer.TranslateLayer(e.X - m_state.startX, m_state.startY - e.Y)
                    m_dirty = True
                Case canvasState.Rotate
                    Dim rotation As Int16

                    Dim R As PDFRotatableLayer = m_currentLayer

                    ' The angle is measured from corner 0 to the touch. The rotation is first
                    ' undone and then the new absolute angle is applied.
                    Dim x As Int16 = m_currentLayer.getBounds()(0).X - e.X
                    Dim y As Int16 = e.Y - m_currentLayer.getBounds()(0).Y

                    R.RotateLayer(-R.m_rotation)
                    ' Example: a touch straight left of corner 0 gives x > 0 and y = 0, so atan(0)
                    ' + 90 = 90, which matches where drawBounds puts the dot at 90 degrees. A
                    ' touch directly above (x = 0, y < 0) is set to 0.
                    rotation = (Math.Atan(y / x)) * 180 / Math.PI + 90
                    If x < 0 Then
                        rotation = rotation + 180
                    ElseIf x.Equals(0) Then
                        If y < 0 Then
                            rotation = 0
                        Else
                            rotation = 180
                        End If
                    End If
                    ' Dividing and then multiplying through the Int16 rounds to the nearest
                    ' multiple of 5. For example, 47 / 5 = 9.4 is stored as 9, giving 45.
                    rotation = rotation / 5
                    rotation = rotation * 5

                    R.RotateLayer(rotation)
                    m_dirty = True
                Case canvasState.StretchX
                    Dim R As PDFRotatableLayer = m_currentLayer
                    Dim cosA As Double = Math.Cos(-R.m_rotation * Math.PI / 180)
                    Dim sinA As Double = -Math.Sin(-R.m_rotation * Math.PI / 180)
                    If m_currentLayer.GetLayerType = PDFPage.LayerType.Image Then
                        Dim I As PDFImageLayer = m_currentLayer
                        ' The image's width is first scaled by minus itself, then by the touch's
                        ' distance along the layer's local x axis. The new width therefore follows
                        ' the finger, whatever the rotation.
                        I.ScaleLayer(-I.m_Width, 0)
                        I.ScaleLayer((cosA * (e.X - m_currentLayer.getBounds()(0).X) + sinA * (m_currentLayer.getBounds()(0).Y - e.Y)), 0)
                    ElseIf m_currentLayer.GetLayerType = PDFPage.LayerType.Text Then
                        Dim I As PDFTextLayer = m_currentLayer
                        ' Text layers change their wrap width instead of being scaled.
                        I.ChangeWidth((cosA * (e.X - m_currentLayer.getBounds()(0).X) + sinA * (m_currentLayer.getBounds()(0).Y - e.Y)))
                    End If
                    m_dirty = True
                Case canvasState.StretchY
                    Dim I As PDFImageLayer = m_currentLayer
                    Dim cosA As Double = Math.Cos(-I.m_rotation * Math.PI / 180)
                    Dim sinA As Double = -Math.Sin(-I.m_rotation * Math.PI / 180)
                    ' Uses the same reset-then-apply pattern as stretch X, on the height, with the
                    ' touch's local y distance.
                    I.ScaleLayer(0, -I.m_Height)
                    I.ScaleLayer(0, (-sinA * (e.X - m_currentLayer.getBounds()(0).X) + cosA * (m_currentLayer.getBounds()(0).Y - e.Y)))
                    m_dirty = True
                Case canvasState.Scale
                    Dim I As PDFImageLayer = m_currentLayer
                    Dim cosA As Double = Math.Cos(-I.m_rotation * Math.PI / 180)
                    Dim sinA As Double = -Math.Sin(-I.m_rotation * Math.PI / 180)
                    Dim x As Single = (cosA * (e.X - m_currentLayer.getBounds()(0).X) + sinA * (m_currentLayer.getBounds()(0).Y - e.Y))
                    Dim y As Single = (-sinA * (e.X - m_currentLayer.getBounds()(0).X) + cosA * (m_currentLayer.getBounds()(0).Y - e.Y))

                    ' Both sides are reset, then the axis the touch extends further (measured in
                    ' height units through m_state.ratio) drives the other. Example, with the
                    ' reset taking the size to zero: ratio 2 and a touch at local (300, 120) give
                    ' 150 > 120, so the size becomes 300 x 150.
                    I.ScaleLayer(-I.m_Width, -I.m_Height)

                    If ((x - I.m_Width) / m_state.ratio) > (y - I.m_Height) Then
                        I.ScaleLayer(x, (x / m_state.ratio))
                    Else
                        I.ScaleLayer((y * m_state.ratio), y)
                    End If
                    m_dirty = True
            End Select
            m_Saved = False
            drawBounds()
            m_state.startX = e.X
            m_state.startY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' Runs after each drag and after a plain tap. A layer changed by MouseMove is re-rendered,
    ''' then the outline is drawn.
    ''' </summary>
    Private Sub PageCanvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PageCanvas.MouseUp
        If Not SystemUtility.isMemoryAvailable() Then Return
        UpdatePageCanvas()
        drawBounds()
    End Sub

    ''' <summary>
    ''' Adds any file as an attachment layer with the icon and caption picked in AttDlg. Cancelling
    ''' either dialog adds nothing.
    ''' </summary>
    Private Sub MenuItemAddFileAtt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddFileAtt.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            UpdatePageCanvas()

            Dim dlg As New OpenFileDialog
            dlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If (dlg.ShowDialog() = DialogResult.OK) Then
                Dim attDialog As New AttDlg

                If attDialog.ShowDialog() = DialogResult.OK Then

                    m_currentLayer = m_currentPage.AddLayer(PDFPage.LayerType.Attatchment, dlg.FileName)
                    Dim F As PDFAttachmentLayer = m_currentLayer
                    ' tagIcon is 1-based, while the image list is indexed from 0.
                    F.setIcon(attDialog.tagIcon, AttachmentIcons.Images(attDialog.tagIcon - 1))
                    F.setCaption(attDialog.CaptionTextBox.Text)
                    ' Draw is given the current canvas image, and its result becomes the new
                    ' unmarked render.
                    m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                    setMenuState()
                    drawBounds()
                    m_Saved = False
                End If
            End If
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Add File Attatchment>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds the chosen picture as an image layer scaled to the options' initial width. Its height
    ''' keeps the picture's aspect ratio.
    ''' </summary>
    Private Sub MenuItemAddImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddImage.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            UpdatePageCanvas()

            Dim pictureDlg As New SelectPictureDialog
            If IO.Directory.Exists(m_LastImgLoc) Then
                pictureDlg.InitialDirectory = m_LastImgLoc
            End If
            pictureDlg.Filter = "All Image Files|*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG"

            If (pictureDlg.ShowDialog() = DialogResult.OK) Then
                Dim imgHeight As Single
                Dim ratio As Single
                Dim su As New REFluidPDFLib.SystemUtility
                m_LastImgLoc = System.IO.Path.GetDirectoryName(pictureDlg.FileName)
                ' Example: an initial width of 100 and a 640x480 picture give ratio 0.15625 and
                ' imgHeight 75.
                ratio = CSng(m_options.initialImageWidth / su.ImageWidth(pictureDlg.FileName))
                imgHeight = su.ImageHeight(pictureDlg.FileName) * ratio

                GC.Collect()
                GC.WaitForPendingFinalizers()

                m_currentLayer = m_currentPage.AddLayer(PDFPage.LayerType.Image, pictureDlg.FileName)
                Dim I As PDFImageLayer = m_currentLayer
                I.ScaleLayer(m_options.initialImageWidth, imgHeight)
                m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                setMenuState()
                m_Saved = False
                I.TranslateLayer(0, 0)
                drawBounds()

            End If
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Add Image>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The same flow as a file attachment, with the picker limited to .wav files.
    ''' </summary>
    Private Sub MenuItemAddVoiceNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddVoiceNote.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            UpdatePageCanvas()

            Dim dlg As New OpenFileDialog
            dlg.Filter = "Voice Note|*.wav"
            dlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If (dlg.ShowDialog() = DialogResult.OK) Then
                Dim attDialog As New AttDlg
                If attDialog.ShowDialog() = DialogResult.OK Then
                    m_currentLayer = m_currentPage.AddLayer(PDFPage.LayerType.Attatchment, dlg.FileName)
                    Dim F As PDFAttachmentLayer = m_currentLayer
                    F.setIcon(attDialog.tagIcon, AttachmentIcons.Images(attDialog.tagIcon - 1))
                    F.setCaption(attDialog.CaptionTextBox.Text)
                    m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                    setMenuState()
                    m_Saved = False
                    drawBounds()
                End If
            End If
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Add Voice Note>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Adds a text layer from TextDlg. If the text needs embedded fonts, the canvas is cleared and
    ''' the selection moves to the bottom layer before the style is applied.
    ''' </summary>
    Private Sub MenuItemAddText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemAddText.Click
        Try
            If Not SystemUtility.isMemoryAvailable() Then Return
            UpdatePageCanvas()

            Dim textDialog As New TextDlg
            If textDialog.ShowDialog() = DialogResult.OK Then
                m_currentLayer = m_currentPage.AddLayer(PDFPage.LayerType.Text, textDialog.TextString)
                Dim textLayer As PDFTextLayer = m_currentLayer
                If Not m_PDFBuilder.getEmbedFonts Then
                    Dim textString As String = textLayer.GetText()
                    For Each ch As Char In textString
                        If Convert.ToInt32(ch) > 255 Then
                            m_PDFBuilder.setEmbedFonts(True)
                            CleanCanvas()
                            m_currentLayer = m_currentPage.getBottomLayer
                            Exit For
                        End If
                    Next
                End If

                textLayer.SetBold(textDialog.Bold)
                textLayer.SetItalic(textDialog.Italic)
                textLayer.SetColor(textDialog.TextColor)
                ' New text wraps at the canvas width minus 10 pixels.
                textLayer.ChangeWidth(PageCanvas.Width - 10)
                textLayer.SetFont(textDialog.TextFontFamily, textDialog.TextFontSize)
                m_holdImage = m_currentLayer.Draw(PageCanvas.Image)
                PageCanvas.Image = m_holdImage
                setMenuState()
                m_Saved = False
                textLayer.TranslateLayer(0, 0)
                drawBounds()
            End If
            Me.Show()
        Catch ex As Exception
            MsgBox("An Error has occurred. <Add Text>" + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error")
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The four handlers below are second menu entries that simply call the main handlers.
    ''' </summary>
    Private Sub MenuItemDelete2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemDelete2.Click
        MenuItemDelete_Click(sender, e)
    End Sub

    Private Sub MenuItemProperties2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemProperties2.Click
        MenuItemProperties_Click(sender, e)
    End Sub

    Private Sub MenuItemBringForward2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemBringForward2.Click
        MenuItemForward_Click(sender, e)
    End Sub

    Private Sub MenuItemSendBackward2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemSendBackward2.Click
        MenuItemBackward_Click(sender, e)
    End Sub
End Class
