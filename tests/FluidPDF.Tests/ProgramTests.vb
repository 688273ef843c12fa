Imports REFluidPDFBuilder

''' <summary>
''' The jobs of the program, each driven through Main as a user drives it: menu items clicked and
''' the dialogs that open answered.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Builds an answer for the save dialog: it fills in the folder and file name, then presses
    ''' Save. The form it receives must be a SaveDlg, because the assignment converts it and fails
    ''' on any other form.
    ''' </summary>
    Private Shared Function SaveAs(ByVal folder As String, ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Dim d As SaveDlg = f
                   d.FolderTextBox.Text = folder
                   d.FileTextBox.Text = name
                   Press(d, "Save")
               End Sub
    End Function

    ''' <summary>
    ''' Answers the attachment dialog with a caption and an icon. Icons are numbered from 1 here but
    ''' the combo box counts from 0, hence icon - 1.
    ''' </summary>
    Private Shared Function Attach(ByVal caption As String, ByVal icon As Integer) As Action(Of Form)
        Return Sub(f)
                   Dim d As AttDlg = f
                   d.CaptionTextBox.Text = caption
                   d.IconComboBox.SelectedIndex = icon - 1
                   Press(d, "Done")
               End Sub
    End Function

    ''' <summary>
    ''' Reads the options back from where Options.Save stores them, so the asserts see what the
    ''' program saved rather than its copy in memory.
    ''' </summary>
    Private Shared Function Conf() As Options
        Dim saved As New Options
        saved.Load()
        Return saved
    End Function

    <Fact>
    Public Sub StartShowsRegistrationAndTrialThenAWhitePage()
        ' Startup shows three things in order: the refused key, the trial count and the Add Page
        ' dialog. They are recorded at Seen(0), Seen(1) and Seen(2).
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Assert.Equal("Registration|The registration key is not valid. You can register at www.pdf-registration.example", answers.Seen(0))
                       ' The count is shown before the starting document is counted: 10 are left,
                       ' and then trialDocs becomes 1.
                       Assert.EndsWith("|You have 10 documents left in demonstration mode.", answers.Seen(1))
                       Assert.StartsWith("Add Page|", answers.Seen(2))
                       Dim canvas As Bitmap = m.PageCanvas.Image
                       ' The answered Add Page dialog gives one blank page, so the canvas holds
                       ' white and nothing else.
                       Assert.Equal({Color.White.ToArgb()}, Colours(canvas))
                       Assert.Equal(1S, Conf().trialDocs)
                       Assert.True(m.MenuItemSave.Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub NewDocumentOffersToSaveAndCountsAgainstTheTrial()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Dim first As PDFBuilder = Builder(m)
                       Dim dir As String = TempDir()
                       ' Answers are used in the order the forms open: Yes to keep the unsaved
                       ' document, then the save dialog, OK to the key message, OK to the trial
                       ' count, and Done for the new document's first page.
                       answers.Add(Pressing("Yes"), SaveAs(dir, "kept"), Pressing("OK"), Pressing("OK"), Pressing("Done"))
                       m.MenuItemNewPDF.PerformClick()
                       ' Seen(0) to Seen(2) come from startup, so the question raised by New is
                       ' Seen(3). The save dialog, key message and trial count follow at 4, 5 and
                       ' 6.
                       Assert.StartsWith("Unsaved Document|", answers.Seen(3))
                       Assert.True(IO.File.Exists(IO.Path.Combine(dir, "kept.pdf")))
                       ' The count is again shown before the new document is counted, so 10 - 1 =
                       ' 9 are left and trialDocs then becomes 2.
                       Assert.EndsWith("|You have 9 documents left in demonstration mode.", answers.Seen(6))
                       Assert.NotSame(first, Builder(m))
                       Assert.Equal(1S, Builder(m).getPageCount())
                       Assert.Equal(2S, Conf().trialDocs)
                       ' No discards the document unsaved, and Cancel on Add Page leaves the new
                       ' document with no page, so Save is disabled. The new document still
                       ' counts, raising trialDocs to 3.
                       answers.Add(Pressing("No"), Pressing("OK"), Pressing("OK"), Pressing("Cancel"))
                       m.MenuItemNewPDF.PerformClick()
                       Assert.Equal(0S, Builder(m).getPageCount())
                       Assert.False(m.MenuItemSave.Enabled)
                       Assert.Equal(3S, Conf().trialDocs)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TrialStopsAtTenDocuments()
        Ui.Run(Sub()
                   ' trialDocs is stored as 10 before Main starts, so the trial is already spent
                   ' when the first messages appear.
                   Dim spent As New Options With {.trialDocs = 10}
                   spent.Save()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Assert.EndsWith("|You have 0 documents left in demonstration mode.", answers.Seen(1))
                       ' With no documents left, every editing menu is disabled and trialDocs is
                       ' not raised past 10.
                       Assert.False(m.MenuItemFile.Enabled Or m.MenuItemEdit.Enabled Or m.MenuItemPage.Enabled Or m.MenuItemInsert.Enabled)
                       Assert.Equal(10S, Conf().trialDocs)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertPageAddsALandscapePageAndThumbnailsTheOneLeft()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Sub(f)
                                       Dim d As newPageDlg = f
                                       d.PageSizeDropdown.SelectedItem = "Legal"
                                       Mouse(d.LandscapeCheckBox, "Click", 0, 0)
                                       Press(d, "Done")
                                   End Sub)
                       m.MenuItemAddPage.PerformClick()
                       Assert.Equal(2S, Builder(m).getPageCount())
                       ' The new page goes after the current one, at index 1, and becomes the page
                       ' shown.
                       Assert.Same(Builder(m).GetPage(1), Page(m))
                       ' Legal is 8.5 x 14 inches and landscape swaps the sides, so width over
                       ' height is 14 / 8.5, checked to two decimal places.
                       Assert.Equal(14 / 8.5, Page(m).getWidth() / Page(m).getHeight(), 2)
                       ' The canvas is scaled down so that it fits within the screen's working
                       ' area.
                       Assert.True(m.PageCanvas.Height <= Screen.PrimaryScreen.WorkingArea.Height And m.PageCanvas.Width <= Screen.PrimaryScreen.WorkingArea.Width)
                       ' Leaving page 1 for the new page stores a thumbnail of page 1, so
                       ' m_PageImages holds a single path.
                       Dim thumbs As ArrayList = Field(m, "m_PageImages")
                       Assert.Equal(1, thumbs.Count)
                       ' Decoding from the file's bytes in memory leaves the file unlocked;
                       ' Image.FromFile would keep it open until disposed, blocking later
                       ' deletion.
                       Using thumb As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(thumbs(0))))
                           Assert.Equal(New Size(75, 75), thumb.Size)
                       End Using
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub DeletePageShowsTheFirstPageThenNothing()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' Done answers Add Page, and Yes confirms the first delete. That delete
                       ' removes the second page, which is being shown, and the first page is
                       ' shown instead.
                       answers.Add(Pressing("Done"), Pressing("Yes"))
                       m.MenuItemAddPage.PerformClick()
                       ' The thumbnail path is kept so the test can check later that deleting
                       ' every page also removes this file.
                       Dim thumb As String = CType(Field(m, "m_PageImages"), ArrayList)(0)
                       m.MenuItemPageDelete.PerformClick()
                       Assert.Equal(1S, Builder(m).getPageCount())
                       Assert.Same(Builder(m).GetPage(0), Page(m))
                       ' Answering No cancels the delete, so the page stays.
                       answers.Add(Pressing("No"))
                       m.MenuItemPageDelete.PerformClick()
                       Assert.Equal(1S, Builder(m).getPageCount())
                       answers.Add(Pressing("Yes"))
                       m.MenuItemPageDelete.PerformClick()
                       Assert.Equal(0S, Builder(m).getPageCount())
                       ' With no page left, the canvas has no image and Save is disabled.
                       Assert.Null(m.PageCanvas.Image)
                       Assert.False(m.MenuItemSave.Enabled)
                       Assert.False(IO.File.Exists(thumb))
                       ' A tap on the empty canvas selects nothing and raises no error.
                       Mouse(m.PageCanvas, "MouseDown", 10, 10)
                       Assert.Null(Layer(m))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub GoToShowsThumbnailsAndTheChosenPageWithItsLayers()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' Text is added on page 1 in green, then Done answers the Add Page dialog
                       ' for the page added next. The view dialog lists one thumbnail per page.
                       answers.Add(Text("first page", "Green"), Pressing("Done"))
                       m.MenuItemAddText.PerformClick()
                       Dim words As PDFLayer = Layer(m)
                       m.MenuItemAddPage.PerformClick()
                       answers.Add(Sub(f)
                                       Dim d As ViewPagesDlg = f
                                       Assert.Equal(2, d.PagesList.Items.Count)
                                       d.PagesList.Items(0).Selected = True
                                       Press(d, "Done")
                                   End Sub)
                       m.MenuItemChangePage.PerformClick()
                       ' Going back to page 0 shows it with its text layer selected again and its
                       ' green letters drawn.
                       Assert.Same(Builder(m).GetPage(0), Page(m))
                       Assert.Same(words, Layer(m))
                       Assert.Contains(Color.Green.ToArgb(), Colours(m.PageCanvas.Image))
                       ' A new document starts with no thumbnails, and the old ones are deleted.
                       Dim thumbs As ArrayList = Field(m, "m_PageImages")
                       ' thumbs(1) is the thumbnail made for page 2 when the view left it for page
                       ' 0.
                       Dim old As String = thumbs(1)
                       ' No discards the document, the two OKs answer the key and trial messages,
                       ' and Done answers the new first page.
                       answers.Add(Pressing("No"), Pressing("OK"), Pressing("OK"), Pressing("Done"))
                       m.MenuItemNewPDF.PerformClick()
                       ' thumbs is the list captured before New, so its count reads 0 only if
                       ' m_PageImages is cleared in place rather than replaced.
                       Assert.Equal(0, thumbs.Count)
                       Assert.False(IO.File.Exists(old))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertImageKeepsItsAspectAtTheInitialWidth()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(ChooseFile(Picture(200, 100, Color.Red)))
                       m.MenuItemAddImage.PerformClick()
                       Dim img As PDFImageLayer = Layer(m)
                       ' The image starts at the options' initial width of 75, and its height
                       ' keeps the 200 x 100 aspect: 75 x 100 / 200 = 37.5. Up to 1 more is
                       ' allowed for rounding.
                       Assert.Equal(75.0F, img.m_Width)
                       Assert.InRange(img.m_Height, 37.5F, 38.5F)
                       Assert.Contains(Color.Red.ToArgb(), Colours(m.PageCanvas.Image))
                       ' With an image layer selected, Forward is enabled but Properties is not;
                       ' the text tests below show Properties enabled.
                       Assert.True(m.MenuItemForward.Enabled And Not m.MenuItemProperties.Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertTextDrawsItAndWideCharactersEmbedFonts()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Sub(f)
                                       Dim d As TextDlg = f
                                       d.TextTextBox.Text = "Hello"
                                       d.FontDropDown.SelectedItem = "Times"
                                       d.BoldCheckBox.Checked = True
                                       d.ColorComboBox.SelectedItem = "Blue"
                                       Press(d, "Done")
                                   End Sub)
                       m.MenuItemAddText.PerformClick()
                       Dim words As PDFTextLayer = Layer(m)
                       Assert.Equal("Hello", words.GetText())
                       Assert.True(words.GetBold())
                       ' Choosing Times in the dialog gives the generic serif family.
                       Assert.Equal(FontFamily.GenericSerif.Name, words.GetFontFamily().Name)
                       Assert.Contains(Color.Blue.ToArgb(), Colours(m.PageCanvas.Image))
                       Assert.True(m.MenuItemProperties.Enabled)
                       ' Plain Latin text leaves font embedding off. Adding a text that contains Ω
                       ' turns embedding on for the whole document.
                       Assert.False(Builder(m).getEmbedFonts())
                       answers.Add(Text("Ωmega", "Black"))
                       m.MenuItemAddText.PerformClick()
                       Assert.True(Builder(m).getEmbedFonts())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertVoiceNoteAddsAnAttachmentWithItsIcon()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Dim note As String = IO.Path.Combine(TempDir(), "memo.wav")
                       IO.File.WriteAllBytes(note, {1, 2, 3})
                       ' A file is chosen through the picker, then the attachment dialog is
                       ' answered with caption memo and icon 2.
                       answers.Add(ChooseFile(note), Attach("memo", 2))
                       m.MenuItemAddVoiceNote.PerformClick()
                       Assert.Equal(PDFPage.LayerType.Attatchment, Layer(m).GetLayerType())
                       ' m_holdImage holds more than one colour once the icon is drawn on the
                       ' white page.
                       Assert.True(Colours(Field(m, "m_holdImage")).Count > 1, "the icon is drawn on the page")
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertAttachmentAddsAnyFile()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Dim file As String = IO.Path.Combine(TempDir(), "notes.txt")
                       IO.File.WriteAllText(file, "notes")
                       answers.Add(ChooseFile(file), Attach("notes", 4))
                       m.MenuItemAddFileAtt.PerformClick()
                       Assert.Equal(PDFPage.LayerType.Attatchment, Layer(m).GetLayerType())
                       ' The page has no other layers, so the attachment is also its bottom layer.
                       Assert.Same(Layer(m), Page(m).getBottomLayer())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedLayerAfterConfirming()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' After the text is added, No answers the first delete question and Yes the
                       ' second. The two delete menu items both ask for confirmation first.
                       answers.Add(Text("gone", "Red"), Pressing("No"), Pressing("Yes"))
                       m.MenuItemAddText.PerformClick()
                       m.MenuItemDelete.PerformClick()
                       Assert.NotNull(Page(m).getBottomLayer())
                       m.MenuItemDelete2.PerformClick()
                       Assert.Null(Page(m).getBottomLayer())
                       Assert.Equal({Color.White.ToArgb()}, Colours(m.PageCanvas.Image))
                       ' After the removal no layer is selected, so Delete is disabled and the
                       ' page is plain white again.
                       Assert.False(m.MenuItemDelete.Enabled)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub PropertiesEditsTheTextLayer()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' The properties dialog opens filled with the layer's current values,
                       ' including a font size of 30. Its changes replace those values: the
                       ' letters turn red and no green is left on the canvas.
                       answers.Add(Text("one", "Green"), Sub(f)
                                                           Dim d As TextDlg = f
                                                           Assert.Equal("one", d.TextTextBox.Text)
                                                           Assert.Equal("Green", d.ColorComboBox.SelectedItem)
                                                           Assert.Equal(30D, d.SizeTextBox.Value)
                                                           d.TextTextBox.Text = "two"
                                                           d.ColorComboBox.SelectedItem = "Red"
                                                           d.ItalicCheckBox.Checked = True
                                                           Press(d, "Done")
                                                       End Sub)
                       m.MenuItemAddText.PerformClick()
                       m.MenuItemProperties2.PerformClick()
                       Dim words As PDFTextLayer = Layer(m)
                       Assert.Equal("two", words.GetText())
                       Assert.True(words.GetItalic())
                       Dim shown As HashSet(Of Integer) = Colours(m.PageCanvas.Image)
                       Assert.Contains(Color.Red.ToArgb(), shown)
                       Assert.DoesNotContain(Color.Green.ToArgb(), shown)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ForwardAndBackwardMoveTheLayerInTheStack()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' The picture is added first, so the text is placed above it.
                       answers.Add(ChooseFile(Picture(100, 100, Color.Red)), Text("WWWW", "Blue"))
                       m.MenuItemAddImage.PerformClick()
                       Dim img As PDFLayer = Layer(m)
                       m.MenuItemAddText.PerformClick()
                       ' Backward moves the selected text one step down, below the picture, which
                       ' then becomes the text's next layer.
                       m.MenuItemBackward.PerformClick()
                       Assert.Same(Layer(m), Page(m).getBottomLayer())
                       Assert.Same(img, Page(m).GetNextLayer(Layer(m)))
                       ' Once the text lies under the picture, no blue shows within the leftmost
                       ' 70 columns of m_holdImage.
                       Assert.DoesNotContain(Color.Blue.ToArgb(), Colours(CType(Field(m, "m_holdImage"), Bitmap).Clone(New Rectangle(0, 0, 70, m.PageCanvas.Height), Imaging.PixelFormat.Format32bppArgb)))
                       ' Bringing the text forward again puts it back on top. The picture is left
                       ' at the bottom and the blue letters show again.
                       m.MenuItemBringForward2.PerformClick()
                       Assert.Same(img, Page(m).getBottomLayer())
                       Assert.Contains(Color.Blue.ToArgb(), Colours(m.PageCanvas.Image))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TapSelectsTheLayerAndDraggingMovesIt()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(ChooseFile(Picture(200, 100, Color.Blue)))
                       m.MenuItemAddImage.PerformClick()
                       Dim img As PDFLayer = Layer(m)
                       ' getBounds()(0) is the bottom-left corner in canvas pixels. The picture is
                       ' 75 wide and 37.5 high, from 200 x 100 at the initial width, so points
                       ' right of and above that corner within that box hit it.
                       Dim corner As Point = img.getBounds()(0)
                       ' A tap 150 right and 150 up from the corner lies outside the picture, so
                       ' it clears the selection.
                       Mouse(m.PageCanvas, "MouseDown", corner.X + 150, corner.Y - 150)
                       Assert.Null(Layer(m))
                       Assert.False(m.MenuItemDelete.Enabled)
                       Mouse(m.PageCanvas, "MouseDown", corner.X + 20, corner.Y - 10)
                       Assert.Same(img, Layer(m))
                       ' Dragging from (+20, -10) to (+60, -40) moves the corner by the same
                       ' offset, (40, -30).
                       Mouse(m.PageCanvas, "MouseMove", corner.X + 60, corner.Y - 40)
                       Mouse(m.PageCanvas, "MouseUp", corner.X + 60, corner.Y - 40)
                       Assert.Equal(New Point(corner.X + 40, corner.Y - 30), img.getBounds()(0))
                       ' The canvas holds red, a colour that the blue picture itself does not
                       ' contain.
                       Assert.Contains(Color.Red.ToArgb(), Colours(m.PageCanvas.Image))
                       Dim held As Bitmap = Field(m, "m_holdImage")
                       ' In m_holdImage the moved picture now covers (+45, -35). The point (+5,
                       ' -5) lies left of the picture's new left edge at +40, so it is white
                       ' again.
                       Assert.Equal(Color.Blue.ToArgb(), held.GetPixel(corner.X + 45, corner.Y - 35).ToArgb())
                       Assert.Equal(Color.White.ToArgb(), held.GetPixel(corner.X + 5, corner.Y - 5).ToArgb())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesEveryLayerAtTheOptionsDpiAndPassword()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       Dim dir As String = TempDir()
                       Dim note As String = IO.Path.Combine(dir, "memo.wav")
                       IO.File.WriteAllBytes(note, {1, 2, 3})
                       ' Answers follow the order the forms open: options with password pw and 144
                       ' dpi, the picture, the text, the voice note file and its dialog. Then come
                       ' Browse on the save dialog, the folder choice of dir, a bad file name, OK
                       ' to the error, and finally the name report.
                       answers.Add(Sub(f)
                                       Dim d As OptionsDlg = f
                                       d.EncryptKeyTextBox.Text = "pw"
                                       d.dpiComboBox.Text = "144"
                                       Press(d, "Done")
                                   End Sub, ChooseFile(Picture(200, 100, Color.Red)), Text("Saved words", "Black"), ChooseFile(note), Attach("memo", 3),
                                   Pressing("Browse"), Sub(f)
                                                           CType(f, SelectPathDialog).SetCurrentDir(dir)
                                                           Press(f, "Done")
                                                       End Sub,
                                   Sub(f)
                                       Dim d As SaveDlg = f
                                       Assert.Equal(dir, d.FolderTextBox.Text)
                                       ' The name bad:name is refused with an error message, and
                                       ' the save dialog opens again.
                                       d.FileTextBox.Text = "bad:name"
                                       Press(d, "Save")
                                   End Sub, Pressing("OK"), Sub(f)
                                                                Dim d As SaveDlg = f
                                                                d.FileTextBox.Text = "report"
                                                                Press(d, "Save")
                                                            End Sub)
                       m.MenuItemOptions.PerformClick()
                       m.MenuItemAddImage.PerformClick()
                       ' The picture's width in canvas pixels, read before the other layers are
                       ' added; it is used to work out the expected pixel count below.
                       Dim pixels As Single = Layer(m).m_Width
                       m.MenuItemAddText.PerformClick()
                       m.MenuItemAddVoiceNote.PerformClick()
                       m.MenuItemSave.PerformClick()
                       ' The error message is the second-to-last entry seen, because the reopened
                       ' save dialog comes last.
                       Assert.StartsWith("Invalid File Name or Path|", answers.Seen(answers.Seen.Count - 2))
                       Dim file As String = IO.Path.Combine(dir, "report.pdf")
                       Assert.Contains("Incorrect password", Poppler("pdfinfo", """" & file & """"))
                       Assert.Contains("Saved words", Poppler("pdftotext", "-upw pw """ & file & """ -"))
                       Assert.Contains("memo.wav", Poppler("pdfdetach", "-upw pw -list """ & file & """"))
                       ' The image's width in points is its pixels x 72 / page dpi; at 144 dpi it has
                       ' twice that many pixels.
                       Dim expected As Integer = CInt(CInt(pixels * 612 / Page(m).getWidth()) * 2)
                       ' pdfimages -list prints two header lines, so entry 2 of the non-empty
                       ' lines is the picture. Its fourth column is the width in pixels, and ±2
                       ' covers rounding.
                       Dim listed As String = Poppler("pdfimages", "-upw pw -list """ & file & """").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)(2)
                       Assert.InRange(CInt(listed.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(3)), expected - 2, expected + 2)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SendHandsATemporaryPdfToTheComposeScreen()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Text("sent", "Black"))
                       m.MenuItemAddText.PerformClick()
                       m.MenuItemSend.PerformClick()
                       ' Send writes the document to a temporary PDF and keeps its path in
                       ' m_SentFiles; the file must hold the text.
                       Dim sent As String = CType(Field(m, "m_SentFiles"), ArrayList)(0)
                       Assert.EndsWith(".pdf", sent)
                       Assert.Contains("sent", Poppler("pdftotext", """" & sent & """ -"))
                       ' The compose screen is shown without blocking, so it is still open and can
                       ' be found by its title among the open forms.
                       Dim compose As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "New Message")
                       ' The compose screen's only list must hold exactly the sent PDF's path.
                       Assert.Equal({sent}, All(compose).OfType(Of ListBox).Single().Items.Cast(Of String))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsAreSavedAndMetricUnitsReachTheNextPage()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Sub(f)
                                       Dim d As OptionsDlg = f
                                       ' 75 is the default initial image width, the same width the
                                       ' inserted image tests rely on.
                                       Assert.Equal(75D, d.ImageWidthTextBox.Value)
                                       d.ImageWidthTextBox.Value = 120
                                       d.dpiComboBox.Text = "200"
                                       d.MetricCheckBox.Checked = True
                                       ' SaveCheckBox makes the options persist, so Conf reads
                                       ' back the new width, the 200 dpi and metric units.
                                       d.SaveCheckBox.Checked = True
                                       Press(d, "Done")
                                   End Sub, Sub(f)
                                                Dim d As newPageDlg = f
                                                ' With metric units on, the next page dialog offers
                                                ' A4, and the page it makes has A4's 210 / 297 side
                                                ' ratio.
                                                Assert.Equal("A4", d.PageSizeDropdown.Text)
                                                Press(d, "Done")
                                            End Sub)
                       m.MenuItemOptions.PerformClick()
                       Dim saved As Options = Conf()
                       Assert.Equal({120S, 200S}, {saved.initialImageWidth, saved.imageDpi})
                       Assert.True(saved.useMetricUnits)
                       m.MenuItemAddPage.PerformClick()
                       Assert.Equal(210 / 297, Page(m).getWidth() / Page(m).getHeight(), 2)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpScreen()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Sub(f)
                                       Assert.Contains("rotate", CType(f, HelpDlg).HelpTextBox.Text)
                                       Press(f, "Done")
                                   End Sub)
                       m.MenuItemHelp.PerformClick()
                       ' The help screen is the first entry after the three startup entries.
                       Assert.StartsWith("Help|", answers.Seen(3))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutStoresTheKeyAndChecksIt()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Sub(f)
                                       Dim d As About = f
                                       ' The key typed into About is saved in the options and
                                       ' checked at once. It is refused, so the refusal message
                                       ' follows the dialog at Seen(4).
                                       Assert.Contains("www.pdf-registration.example", d.SiteLabel.Text)
                                       d.KeyTextBox.Text = "ABCD-1234"
                                       Press(d, "Done")
                                   End Sub, Pressing("OK"))
                       m.MenuItemAbout.PerformClick()
                       Assert.Equal("ABCD-1234", Conf().registrationKey)
                       Assert.StartsWith("Registration|The registration key is not valid.", answers.Seen(4))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitDeletesThumbnailsAndSentFilesThenCloses()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       answers.Add(Pressing("Done"))
                       ' Adding a page makes a thumbnail of page 1 and Send makes a temporary PDF,
                       ' so two files exist.
                       m.MenuItemAddPage.PerformClick()
                       m.MenuItemSend.PerformClick()
                       Dim files As New List(Of String)
                       files.AddRange(CType(Field(m, "m_PageImages"), ArrayList).Cast(Of String))
                       files.AddRange(CType(Field(m, "m_SentFiles"), ArrayList).Cast(Of String))
                       Assert.Equal(2, files.Count)
                       Assert.True(files.All(Function(f) IO.File.Exists(f)))
                       ' Sending does not save the document.
                       answers.Add(Pressing("No"))
                       ' Exit still asks about the unsaved document after sending. No discards it,
                       ' both files are deleted, and the main form closes and is disposed.
                       m.MenuItemExit.PerformClick()
                       Assert.StartsWith("Unsaved Document|", answers.Seen.Last())
                       Assert.False(files.Any(Function(f) IO.File.Exists(f)))
                       Assert.True(m.IsDisposed)
                   End Using
               End Sub)
    End Sub
End Class
