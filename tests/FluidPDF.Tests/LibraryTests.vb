Imports REFluidPDFBuilder

''' <summary>
''' The document model as the program uses it: pages, layers, drawing and the saved PDF.
''' </summary>
Public Class LibraryTests

    ''' <summary>
    ''' Lists a page's layers from bottom to top by following GetNextLayer. An empty page gives an
    ''' empty list, because getBottomLayer then returns Nothing.
    ''' </summary>
    Private Shared Function Layers(ByVal page As PDFPage) As List(Of PDFLayer)
        Dim list As New List(Of PDFLayer)
        Dim layer As PDFLayer = page.getBottomLayer()
        Do While layer IsNot Nothing
            list.Add(layer)
            ' The top layer's next layer is the layer itself, not Nothing, so the walk stops when
            ' a step would stay in place. Without this check the loop would never end.
            If page.GetNextLayer(layer) Is layer Then Exit Do
            layer = page.GetNextLayer(layer)
        Loop
        Return list
    End Function

    ''' <summary>
    ''' A 16 x 16 attachment icon, white with a black square outline from (1, 1) to (14, 14). The
    ''' black edge and the white inside let the drawing test tell icon pixels from what shows
    ''' through them.
    ''' </summary>
    Private Shared Function Icon() As Bitmap
        Dim bmp As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.DrawRectangle(Pens.Black, 1, 1, 13, 13)
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub BuilderKeepsPagesInOrderMovesAndRemovesThem()
        ' GetPage counts from 0 and GetPageNumber counts from 1, so p2 sits at index 1 and p3 is
        ' page 3.
        Dim doc As New PDFBuilder
        Dim p1 As PDFPage = doc.AddPage(612, 792, 72)
        Dim p2 As PDFPage = doc.AddPage(612, 792, 72)
        Dim p3 As PDFPage = doc.AddPage(612, 792, 72)
        Assert.Equal(3S, doc.getPageCount())
        Assert.Same(p2, doc.GetPage(1))
        Assert.Equal(3S, doc.GetPageNumber(p3))
        ' A page that belongs to another builder isn't found here, and it gets number 0 rather
        ' than an error.
        Assert.Equal(0S, doc.GetPageNumber(New PDFBuilder().AddPage(1, 1, 72)))
        ' MovePage(i, True) swaps page i with the page after it, so p1, p2, p3 becomes p2, p1, p3.
        doc.MovePage(0, True)
        Assert.Equal({p2, p1, p3}, {doc.GetPage(0), doc.GetPage(1), doc.GetPage(2)})
        ' Moving the last page forward or the first page back leaves the order as it was.
        doc.MovePage(2, True)
        doc.MovePage(0, False)
        Assert.Equal({p2, p1, p3}, {doc.GetPage(0), doc.GetPage(1), doc.GetPage(2)})
        ' Moving index 2 back swaps it with index 1, so p2, p1, p3 becomes p2, p3, p1. Removing
        ' index 0 then leaves p3, p1.
        doc.MovePage(2, False)
        Assert.Same(p3, doc.GetPage(1))
        doc.RemovePage(0)
        Assert.Equal({p3, p1}, {doc.GetPage(0), doc.GetPage(1)})
        ' Only two pages remain, so index 2 is out of range and throws.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() doc.GetPage(2))
    End Sub

    <Fact>
    Public Sub PageSizeIsInPixelsAtThePagesDpi()
        ' Width and height are pixels at the page's dpi: 612 x 96 / 72 = 816 and 792 x 96 / 72 =
        ' 1056.
        Dim page As PDFPage = New PDFBuilder().AddPage(612, 792, 96)
        Assert.Equal(816S, page.getWidth())
        Assert.Equal(1056S, page.getHeight())
    End Sub

    <Fact>
    Public Sub LayerStackMovesAndRemovesKeepingTheChain()
        Dim page As PDFPage = New PDFBuilder().AddPage(612, 792, 72)
        ' Each added layer goes on top, so the stack reads a, b, c from the bottom up.
        Dim a As PDFLayer = page.AddLayer(PDFPage.LayerType.Text, "a")
        Dim b As PDFLayer = page.AddLayer(PDFPage.LayerType.Text, "b")
        Dim c As PDFLayer = page.AddLayer(PDFPage.LayerType.Text, "c")
        Assert.Equal({a, b, c}, Layers(page))
        ' At the ends of the stack the neighbour calls return the layer itself: c has no next
        ' layer and a has no previous one.
        Assert.Same(c, page.GetNextLayer(c))
        Assert.Same(a, page.GetPrevLayer(a))
        Assert.Same(a, page.GetPrevLayer(b))
        ' MoveLayer with True moves a layer one step up, so a, b, c becomes b, a, c. Moving c down
        ' one step with False then gives b, c, a.
        page.MoveLayer(a, True)
        Assert.Equal({b, a, c}, Layers(page))
        page.MoveLayer(c, False)
        Assert.Equal({b, c, a}, Layers(page))
        ' a is already on top and b is already at the bottom, so both moves leave the stack
        ' unchanged.
        page.MoveLayer(a, True)
        page.MoveLayer(b, False)
        Assert.Equal({b, c, a}, Layers(page))
        ' RemoveLayer writes the layer below the removed one back into the variable passed in.
        ' Here removed starts as c and ends as b, so a copy is passed and c itself keeps its
        ' value.
        Dim removed As PDFLayer = c
        page.RemoveLayer(removed)
        Assert.Same(b, removed)
        Assert.Equal({b, a}, Layers(page))
        page.RemoveLayer(a)
        Assert.Equal({b}, Layers(page))
        page.RemoveLayer(b)
        ' Once the last layer is gone, the page has no bottom layer at all.
        Assert.Null(page.getBottomLayer())
    End Sub

    <Fact>
    Public Sub RotationWrapsOncePerStepAndScalingKeepsTwoPixels()
        Dim page As PDFPage = New PDFBuilder().AddPage(612, 792, 72)
        Dim img As PDFImageLayer = page.AddLayer(PDFPage.LayerType.Image, Picture(10, 10, Color.Red))
        ' Rotation wraps past 360 once per step: 350 + 20 gives 10, 10 - 30 gives 340, and 340 +
        ' 20 stays 360 rather than becoming 0.
        img.RotateLayer(350)
        img.RotateLayer(20)
        Assert.Equal(10S, img.m_rotation)
        img.RotateLayer(-30)
        Assert.Equal(340S, img.m_rotation)
        img.RotateLayer(20)
        Assert.Equal(360S, img.m_rotation)
        ' Height ends at 11 after the +10 and 0 steps. Width is driven down by the -15 step and
        ' held at a floor of 2. A text layer's width keeps the same floor when ChangeWidth goes
        ' negative.
        img.ScaleLayer(10, 10)
        img.ScaleLayer(-15, 0)
        Assert.Equal(2.0F, img.m_Width)
        Assert.Equal(11.0F, img.m_Height)
        Dim text As PDFTextLayer = page.AddLayer(PDFPage.LayerType.Text, "x")
        text.ChangeWidth(-5)
        Assert.Equal(2.0F, text.m_Width)
    End Sub

    <Fact>
    Public Sub DrawingShowsTheLayersBelowAroundTextAndIcons()
        ' Picture, text and icon stack from the bottom up in the order they are added. Drawing
        ' from the bottom layer onto the canvas paints the whole stack, which is why both blue and
        ' black appear.
        Dim page As PDFPage = New PDFBuilder().AddPage(300, 300, 72)
        Dim img As PDFImageLayer = page.AddLayer(PDFPage.LayerType.Image, Picture(40, 20, Color.Red))
        img.ScaleLayer(200, 100)
        Dim text As PDFTextLayer = page.AddLayer(PDFPage.LayerType.Text, "WWWW")
        text.SetColor(Color.Blue)
        text.SetFont(FontFamily.GenericSansSerif, 40)
        text.ChangeWidth(250)
        Dim att As PDFAttachmentLayer = page.AddLayer(PDFPage.LayerType.Attatchment, "note.wav")
        att.setIcon(1, Icon())
        att.TranslateLayer(170, 60)
        Dim canvas As New Bitmap(300, 300)
        ' The canvas starts white, so any pixel that no layer covers reads as white, as (250, 100)
        ' does below.
        Graphics.FromImage(canvas).Clear(Color.White)
        Dim result As Bitmap = page.getBottomLayer().Draw(canvas)
        Dim colours As New HashSet(Of Integer)
        For x As Integer = 0 To 299
            For y As Integer = 0 To 299
                colours.Add(result.GetPixel(x, y).ToArgb())
            Next
        Next
        Assert.Contains(Color.Blue.ToArgb(), colours)
        Assert.Contains(Color.Black.ToArgb(), colours)
        Assert.DoesNotContain(Color.FromArgb(255, 1, 2, 3).ToArgb(), colours)
        ' The image fills x 5..204, y 195..294 on screen; the text's background lets it through,
        ' and the icon's white inside lets the image through.
        Assert.Equal(Color.Red.ToArgb(), result.GetPixel(200, 200).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), result.GetPixel(190, 220).ToArgb())
        ' The point (183, 220) falls on the icon's black outline, where the icon covers the
        ' picture beneath it.
        Assert.Equal(Color.Black.ToArgb(), result.GetPixel(183, 220).ToArgb())
        Assert.Equal(Color.White.ToArgb(), result.GetPixel(250, 100).ToArgb())
        ' getBounds gives the corners in screen pixels, with y growing downward, in the order
        ' bottom-left, top-left, top-right, bottom-right.
        Assert.Equal({New Point(5, 295), New Point(5, 195), New Point(204, 195), New Point(204, 295)}, img.getBounds())
        ' With the text removed, the icon above it is drawn again over the image.
        Dim removed As PDFLayer = text
        page.RemoveLayer(removed)
        Assert.Equal(Color.Red.ToArgb(), page.getBottomLayer().Draw().GetPixel(200, 200).ToArgb())
        ' Turning 90 degrees counter-clockwise about the bottom-left corner (5, 295) swings the
        ' 100-high side to the left and the 200-wide side upward. So x runs from 5 to 5 - 100 =
        ' -95, and y runs from 295 to 295 - 199 = 96.
        img.RotateLayer(90)
        page.getBottomLayer().Draw(canvas)
        Assert.Equal({New Point(5, 295), New Point(-95, 295), New Point(-95, 96), New Point(5, 96)}, img.getBounds())
    End Sub

    <Fact>
    Public Sub TextHeightFollowsTheWrappedTextAndChangesRedraw()
        ' Each change below is followed by Draw before m_Height is read. The one-line height at
        ' width 600 serves as the yardstick for the later checks.
        Dim page As PDFPage = New PDFBuilder().AddPage(612, 792, 72)
        Dim text As PDFTextLayer = page.AddLayer(PDFPage.LayerType.Text, "one two three four five six")
        text.ChangeWidth(600)
        Dim canvas As New Bitmap(612, 792)
        text.Draw(canvas)
        Dim oneLine As Single = text.m_Height
        ' A width of 30 forces the six words onto more than three lines. Going back to the single
        ' word "one" must give exactly the one-line height again.
        text.ChangeWidth(30)
        text.Draw()
        Assert.True(text.m_Height > 3 * oneLine, "narrow text wraps onto more lines")
        text.SetText("one")
        text.Draw()
        Assert.Equal(oneLine, text.m_Height)
        ' Yellow letters on white keep no dark fringe of the invisible colour.
        text.SetColor(Color.Yellow)
        text.SetFont(FontFamily.GenericSansSerif, 40)
        Graphics.FromImage(canvas).Clear(Color.White)
        Dim drawn As HashSet(Of Integer) = Colours(text.Draw(canvas))
        Assert.Contains(Color.Yellow.ToArgb(), drawn)
        For Each argb As Integer In drawn
            Dim p As Color = Color.FromArgb(argb)
            ' Yellow sums to 255 + 255 + 0 = 510 and white to 765, so any blend of yellow with the
            ' white background sums to at least 510. A pixel below that has picked up a darker
            ' colour.
            Assert.True(CInt(p.R) + p.G + p.B >= 510, "a pixel darker than the yellow: " & p.ToString())
        Next
    End Sub

    <Fact>
    Public Sub SavedPdfHoldsPagesImageTextAndAttachment()
        Dim dir As String = TempDir()
        Dim note As String = IO.Path.Combine(dir, "memo.wav")
        IO.File.WriteAllBytes(note, {1, 2, 3})
        Dim doc As New PDFBuilder
        Dim page As PDFPage = doc.AddPage(612, 792, 72)
        Dim img As PDFImageLayer = page.AddLayer(PDFPage.LayerType.Image, Picture(40, 20, Color.Red))
        img.ScaleLayer(100, 50)
        Dim text As PDFTextLayer = page.AddLayer(PDFPage.LayerType.Text, "Hello PDF")
        text.ChangeWidth(300)
        Dim att As PDFAttachmentLayer = page.AddLayer(PDFPage.LayerType.Attatchment, note)
        att.setIcon(2, Icon())
        att.setCaption("a voice note")
        ' The second page is A4 landscape in points, 842 x 595, so the file holds two page sizes.
        doc.AddPage(842, 595, 72)
        doc.ImageDpi(144)
        Dim file As String = IO.Path.Combine(dir, "out.pdf")
        doc.Save(file)
        Dim info As String = Poppler("pdfinfo", "-f 1 -l 2 """ & file & """")
        Assert.Matches("Pages:\s+2\s", info)
        Assert.Matches("Page\s+1 size:\s+612 x 792 pts", info)
        Assert.Matches("Page\s+2 size:\s+842 x 595 pts", info)
        ' No encryption key was set, so the file is written unencrypted.
        Assert.Matches("Encrypted:\s+no", info)
        Assert.Contains("Hello PDF", Poppler("pdftotext", """" & file & """ -"))
        ' At 144 dpi each point of placed size becomes two pixels (width x dpi / 72). The listed
        ' 200 x 102 image was therefore placed at 100 x 51 points.
        Assert.Matches("\s200\s+102\s", Poppler("pdfimages", "-list """ & file & """"))
        Assert.Contains("memo.wav", Poppler("pdfdetach", "-list """ & file & """"))
        ' Text in a standard font, with fonts not embedded, is written with WinAnsi encoding.
        Assert.Contains("WinAnsi", Poppler("pdffonts", """" & file & """"))
    End Sub

    <Fact>
    Public Sub EncryptionKeyAndEmbeddedFontsReachTheFile()
        Dim doc As New PDFBuilder
        Dim page As PDFPage = doc.AddPage(612, 792, 72)
        ' Ω lies outside WinAnsi. With embedding on, the text is written as Unicode, which
        ' pdffonts reports as Identity-H.
        CType(page.AddLayer(PDFPage.LayerType.Text, "Ωmega"), PDFTextLayer).ChangeWidth(300)
        doc.setEmbedFonts(True)
        ' The key becomes both the user and the owner password, so opening without it fails and
        ' -upw secret opens the file.
        doc.setEncryptionKey("secret")
        Dim file As String = IO.Path.Combine(TempDir(), "locked.pdf")
        doc.Save(file)
        Assert.Contains("Incorrect password", Poppler("pdfinfo", """" & file & """"))
        Assert.Matches("Encrypted:\s+yes", Poppler("pdfinfo", "-upw secret """ & file & """"))
        Assert.Contains("Ωmega", Poppler("pdftotext", "-upw secret """ & file & """ -"))
        Assert.Contains("Identity-H", Poppler("pdffonts", "-upw secret """ & file & """"))
    End Sub

    <Fact>
    Public Sub RegistrationKeyIsRefusedWithTheSite()
        Ui.Run(Sub()
                   Using answers As New Answers(Pressing("OK"))
                       ' LicMgr refuses every key, so SetRegistrationKey returns False and shows a
                       ' message naming m_regSite. The queued answer dismisses that message with
                       ' OK.
                       Dim doc As New PDFBuilder With {.m_regSite = "register.example"}
                       Assert.False(doc.SetRegistrationKey("ANY-KEY"))
                       answers.Wait()
                       ' Seen records each message as its title and its text joined by "|".
                       Assert.Equal("Registration|The registration key is not valid. You can register at register.example", answers.Seen(0))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub UtilityKeepsNumbersAndNamesTheDevice()
        ' This check assumes "." is the current culture's decimal separator. "8a.5.1" keeps 8, the
        ' first point, 5 and 1, while a lone point or a string with no digit gives "".
        Assert.Equal("8.51", SystemUtility.ForceNumericString("8a.5.1"))
        Assert.Equal("", SystemUtility.ForceNumericString("."))
        Assert.Equal("", SystemUtility.ForceNumericString("x"))
        Dim util As New SystemUtility
        ' The ID is the SHA-1 hex of the machine name and the program name, so the same program
        ' always gets the same ID and another program gets a different one.
        Assert.Equal(util.getDeviceID("FluidPDF"), util.getDeviceID("FluidPDF"))
        Assert.NotEqual(util.getDeviceID("FluidPDF"), util.getDeviceID("Other"))
        ' This passes only with at least 8 MiB of free physical memory; otherwise a Low Memory box
        ' opens.
        Assert.True(SystemUtility.isMemoryAvailable())
    End Sub

    <Fact>
    Public Sub SelectPathDialogWalksFoldersAndAnswersTheChosenOne()
        Ui.Run(Sub()
                   Dim dir As String = TempDir()
                   IO.Directory.CreateDirectory(IO.Path.Combine(dir, "inner"))
                   IO.File.WriteAllText(IO.Path.Combine(dir, "file.txt"), "x")
                   Dim dlg As New SelectPathDialog With {.FoldersOnly = True}
                   dlg.SetCurrentDir(dir)
                   ' With FoldersOnly set, the list holds ".." and the subfolders but not
                   ' file.txt.
                   Assert.Equal({"..", "inner"}, dlg.PathList.Items.Cast(Of String).ToArray())
                   dlg.PathList.SelectedItem = "inner"
                   ' Double-clicking a folder enters it and shows its full path in PathLabel.
                   ' Double-clicking ".." then goes back up to dir.
                   Mouse(dlg.PathList, "DoubleClick", 0, 0)
                   Assert.Equal(IO.Path.Combine(dir, "inner"), dlg.PathLabel.Text)
                   dlg.PathList.SelectedItem = ".."
                   Mouse(dlg.PathList, "DoubleClick", 0, 0)
                   dlg.FoldersOnly = False
                   dlg.SetCurrentDir(dir)
                   Assert.Contains("file.txt", dlg.PathList.Items.Cast(Of String))
                   ' ShowDialog blocks until the dialog closes, so choosing "inner" and pressing
                   ' Done happen in the answer while the dialog is open. SelectedPath is then the
                   ' chosen item inside the current folder.
                   Using answers As New Answers(Sub(f)
                                                    dlg.PathList.SelectedItem = "inner"
                                                    Press(f, "Done")
                                                End Sub)
                       Assert.Equal(DialogResult.OK, dlg.ShowDialog())
                   End Using
                   Assert.Equal(IO.Path.Combine(dir, "inner"), dlg.SelectedPath)
               End Sub)
    End Sub
End Class
