''' <summary>
''' The rules the jobs rest on: the dialogs' sizes, clamps and checks, and the saved options.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Writes the saved-options file one field at a time. LoadingOptionsClampsWidthAndDpi expects
    ''' to read back the width, dpi, encryption key, registration key, trial count and metric flag,
    ''' so this write order must match what Options.Load reads.
    ''' </summary>
    Private Shared Sub WriteConf(ByVal width As Short, ByVal dpi As Short)
        ' File.Create throws if the folder is missing, so the folder is created first; creating a
        ' folder that already exists is harmless.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ConfPath()))
        Using w As New IO.BinaryWriter(IO.File.Create(ConfPath()))
            w.Write(width)
            w.Write(dpi)
            w.Write("key")
            w.Write("reg")
            ' The S suffix makes this a Short, so BinaryWriter writes two bytes, the size Load
            ' expects for the trial count.
            w.Write(3S)
            w.Write(True)
        End Using
    End Sub

    <Fact>
    Public Sub NewPageDialogSizesOrientationUnitsAndClamps()
        Ui.Run(Sub()
                   Dim d As New newPageDlg
                   ' Imperial units are forced first, so the default Letter page shows as 8.5 by
                   ' 11 inches.
                   d.setUseMetricUnits(False)
                   Assert.Equal({"8.5", "11"}, {d.WidthTextBox.Text, d.HeightTextBox.Text})
                   d.PageSizeDropdown.SelectedItem = "Legal"
                   ' Landscape clears Portrait and swaps the sides, so Legal's 8.5 by 14 becomes
                   ' 14 by 8.5.
                   Mouse(d.LandscapeCheckBox, "Click", 0, 0)
                   Assert.False(d.PortraitCheckBox.Checked)
                   Assert.Equal({"14", "8.5"}, {d.WidthTextBox.Text, d.HeightTextBox.Text})
                   ' Portrait is restored before Ledger is picked, so Ledger is checked unswapped
                   ' at 11 by 17.
                   Mouse(d.PortraitCheckBox, "Click", 0, 0)
                   d.PageSizeDropdown.SelectedItem = "Ledger"
                   Assert.Equal({"11", "17"}, {d.WidthTextBox.Text, d.HeightTextBox.Text})
                   d.PageSizeDropdown.SelectedItem = "Custom"
                   Assert.True(d.WidthUpDown.Enabled)
                   ' Text that is not a plain number still ends up as 50 in the box, which is the
                   ' largest width accepted.
                   d.WidthTextBox.Text = "6x0"
                   Assert.Equal("50", d.WidthTextBox.Text)
                   ' On Done, 0.2 is raised to 0.5, the smallest size accepted in inches.
                   d.HeightTextBox.Text = "0.2"
                   Press(d, "Done")
                   Assert.Equal({50.0, 0.5}, {d.PageWidth, d.PageHeight})
                   ' With a side left empty, Done is disabled instead of guessing a size.
                   d.HeightTextBox.Text = ""
                   Assert.False(d.MenuItemDone.Enabled)
                   ' Switching to metric resets the page to A4 and shows millimetres.
                   d.setUseMetricUnits(True)
                   Assert.Equal({"A4", "mm", "210", "297"}, {d.PageSizeDropdown.Text, d.WidthUnitsLabel.Text, d.WidthTextBox.Text, d.HeightTextBox.Text})
                   Press(d, "Done")
                   ' PageWidth stays in inches whatever the display units: 210 mm / 25.4 ≈ 8.268
                   ' in, compared to three decimals.
                   Assert.Equal(210 / 25.4, d.PageWidth, 3)
                   Assert.Equal(297 / 25.4, d.PageHeight, 3)
                   d.PageSizeDropdown.SelectedItem = "Custom"
                   ' 10 mm is 0.394 in, below the 0.5 in floor seen above, yet it passes through
                   ' unchanged, so that floor does not bind for metric entry.
                   d.WidthTextBox.Text = "10"
                   Press(d, "Done")
                   Assert.Equal(10 / 25.4, d.PageWidth, 3)
               End Sub)
    End Sub

    <Fact>
    Public Sub ArrowKeysStepTheFocusedBox()
        Ui.Run(Sub()
                   Dim d As New newPageDlg
                   ' The dialog is shown so that Focus can take effect, because a WinForms control
                   ' that is not visible cannot take focus.
                   d.Show()
                   d.PageSizeDropdown.SelectedItem = "Custom"
                   d.WidthTextBox.Focus()
                   ' Right steps the focused box up by 0.5: Letter's 8.5 becomes 9.
                   Key(d, Keys.Right)
                   Assert.Equal("9", d.WidthTextBox.Text)
                   d.HeightTextBox.Focus()
                   ' Left steps the height down by the same 0.5: 11 becomes 10.5.
                   Key(d, Keys.Left)
                   Assert.Equal("10.5", d.HeightTextBox.Text)
                   d.Dispose()
                   Dim o As New OptionsDlg
                   o.SetOptions(New Options)
                   o.Show()
                   ' Focus can fail until the new window has been activated, so the test retries
                   ' and pumps messages for up to five seconds.
                   Dim until As DateTime = DateTime.Now.AddSeconds(5)
                   Do Until o.ImageWidthTextBox.Focused Or DateTime.Now > until
                       o.ImageWidthTextBox.Focus()
                       Application.DoEvents()
                   Loop
                   ' The image width steps by 5: a fresh Options gives 75, Right gives 80, and two
                   ' Lefts give 70.
                   Key(o, Keys.Right)
                   Assert.Equal("80", o.ImageWidthTextBox.Text)
                   Key(o, Keys.Left)
                   Key(o, Keys.Left)
                   Assert.Equal("70", o.ImageWidthTextBox.Text)
                   ' The width control holds a single inner TextBox, and that box is cleared
                   ' directly.
                   All(o.ImageWidthTextBox).OfType(Of TextBox).Single().Text = ""
                   Key(o, Keys.Right)
                   ' From an empty box, Right gives 5, so a blank counts as zero before the step
                   ' is added.
                   Assert.Equal("5", o.ImageWidthTextBox.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub TextDialogClampsTheSizeAndMapsTheTenColours()
        Ui.Run(Sub()
                   Dim d As New TextDlg
                   ' Done stays disabled until the text box holds something.
                   Assert.False(d.MenuItemDone.Enabled)
                   d.TextTextBox.Text = "x"
                   Assert.True(d.MenuItemDone.Enabled)
                   ' The font size is clamped on Done to between 2 and 150: 400 becomes 150 and 1
                   ' becomes 2.
                   d.SizeTextBox.Text = "400"
                   Press(d, "Done")
                   Assert.Equal(150S, d.TextFontSize)
                   d.SizeTextBox.Text = "1"
                   Press(d, "Done")
                   Assert.Equal(2S, d.TextFontSize)
                   Assert.Equal(10, d.ColorComboBox.Items.Count)
                   ' Each of the ten names is pushed through SetColor and read back through Done.
                   ' This checks both that the combo box selects the matching item and that
                   ' TextColor maps back to the same named Color.
                   For Each name As String In d.ColorComboBox.Items
                       d.SetColor(Color.FromName(name))
                       Assert.Equal(name, d.ColorComboBox.SelectedItem)
                       Press(d, "Done")
                       Assert.Equal(Color.FromName(name), d.TextColor)
                   Next
                   ' Selecting from index 1 for two characters cuts "bc" and leaves "ad". Pasting
                   ' at index 2 then inserts "bc", giving "adbc".
                   d.TextTextBox.Text = "abcd"
                   d.TextTextBox.Select(1, 2)
                   d.MenuItemCut.PerformClick()
                   Assert.Equal("ad", d.TextTextBox.Text)
                   d.TextTextBox.Select(2, 0)
                   d.MenuItemPaste.PerformClick()
                   Assert.Equal("adbc", d.TextTextBox.Text)
                   ' The generic monospace family is shown in the font drop-down as "Courier".
                   d.SetFont(FontFamily.GenericMonospace)
                   Assert.Equal("Courier", d.FontDropDown.Text)
                   ' An emptied size box is clamped too.
                   d = New TextDlg
                   d.TextTextBox.Text = "x"
                   ' An emptied size box falls to the lower bound of 2 rather than failing.
                   All(d.SizeTextBox).OfType(Of TextBox).Single().Text = ""
                   Press(d, "Done")
                   Assert.Equal(2S, d.TextFontSize)
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsDialogClampsAndSavesOnlyWhenAsked()
        Ui.Run(Sub()
                   Dim op As New Options
                   Dim d As New OptionsDlg
                   d.SetOptions(op)
                   ' A dpi of 50 is raised to 72 on Done, and with the save box unchecked no file
                   ' is written.
                   d.dpiComboBox.Text = "50"
                   Press(d, "Done")
                   Assert.Equal(72S, op.imageDpi)
                   Assert.False(IO.File.Exists(ConfPath()))
                   d = New OptionsDlg
                   d.SetOptions(op)
                   ' A dpi of 400 is lowered to 300. Because the save box is checked, a fresh
                   ' Options that loads from disk sees 300.
                   d.dpiComboBox.Text = "400"
                   d.SaveCheckBox.Checked = True
                   Press(d, "Done")
                   Dim saved As New Options
                   saved.Load()
                   Assert.Equal(300S, saved.imageDpi)
                   ' An emptied width box and a dpi that is no number are clamped.
                   d = New OptionsDlg
                   d.SetOptions(op)
                   ' SetOptions writes back into the same op object. An empty width becomes 1, and
                   ' dpi text that is no number becomes 72.
                   All(d.ImageWidthTextBox).OfType(Of TextBox).Single().Text = ""
                   d.dpiComboBox.Text = "abc"
                   Press(d, "Done")
                   Assert.Equal({1S, 72S}, {op.initialImageWidth, op.imageDpi})
               End Sub)
    End Sub

    <Fact>
    Public Sub LoadingOptionsClampsWidthAndDpi()
        Ui.Run(Sub()
                   ' Loading clamps the width to 1 through 200 and the dpi to 72 through 300: 500
                   ' becomes 200 and 10 becomes 72, while the other fields come back as written.
                   WriteConf(500, 10)
                   Dim op As New Options
                   op.Load()
                   Assert.Equal({200S, 72S, 3S}, {op.initialImageWidth, op.imageDpi, op.trialDocs})
                   Assert.Equal({"key", "reg"}, {op.encryptionKey, op.registrationKey})
                   Assert.True(op.useMetricUnits)
                   ' Reloading into the same object overwrites it: 0 becomes 1 and 1000 becomes
                   ' 300.
                   WriteConf(0, 1000)
                   op.Load()
                   Assert.Equal({1S, 300S}, {op.initialImageWidth, op.imageDpi})
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveDialogAddsPdfAndRefusesForbiddenCharacters()
        Ui.Run(Sub()
                   ' The one queued answer presses OK on the message box raised by the refused
                   ' name, and Seen keeps that box's text.
                   Using answers As New Answers(Pressing("OK"))
                       Dim d As New SaveDlg
                       ' Save stays disabled while the folder is empty, even when a file name is
                       ' given.
                       d.FolderTextBox.Text = ""
                       d.FileTextBox.Text = "a"
                       Assert.False(d.MenuItemSave.Enabled)
                       d.FolderTextBox.Text = "/tmp"
                       ' A ".PDF" ending in any letter case is kept as typed, and the dialog
                       ' closes with OK.
                       d.FileTextBox.Text = "a.PDF"
                       Assert.True(d.MenuItemSave.Enabled)
                       Press(d, "Save")
                       Assert.Equal("a.PDF", d.FileTextBox.Text)
                       Assert.Equal(DialogResult.OK, d.DialogResult)
                       ' The trailing space is trimmed and ".pdf" is appended, because ".txt" is
                       ' not a PDF ending: "x.txt " becomes "x.txt.pdf".
                       d.FileTextBox.Text = "x.txt "
                       Press(d, "Save")
                       Assert.Equal("x.txt.pdf", d.FileTextBox.Text)
                       ' DialogResult is reset so the next check shows that the refusal left it at
                       ' None.
                       d.DialogResult = DialogResult.None
                       ' A slash in the file name is refused with a message, and the dialog stays
                       ' open.
                       d.FileTextBox.Text = "dir/x"
                       Press(d, "Save")
                       answers.Wait()
                       Assert.Equal(DialogResult.None, d.DialogResult)
                       Assert.StartsWith("Invalid File Name or Path|", answers.Seen(0))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CanvasHandlesRotateInStepsScaleWithAspectAndStretch()
        Ui.Run(Sub()
                   Using answers As New Answers
                       Dim m As Main = StartMain(answers)
                       ' The answers are used in order: the file choice of a 200 by 100 red
                       ' picture feeds Add Image, and the blue "on top" text feeds Add Text later
                       ' on.
                       answers.Add(ChooseFile(Picture(200, 100, Color.Red)), Text("on top", "Blue"))
                       m.MenuItemAddImage.PerformClick()
                       Dim img As REFluidPDFBuilder.PDFImageLayer = Layer(m)
                       Dim b As Point() = img.getBounds()
                       ' The knob sits 10 pixels above the top-left corner.
                       Mouse(m.PageCanvas, "MouseDown", b(0).X, b(0).Y - CInt(img.m_Height) - 10)
                       ' Dragging the knob by this offset leaves the rotation at exactly 45, so
                       ' rotation moves in steps rather than following the mouse freely.
                       Mouse(m.PageCanvas, "MouseMove", b(0).X - 50, b(0).Y - 48)
                       Mouse(m.PageCanvas, "MouseUp", b(0).X - 50, b(0).Y - 48)
                       Assert.Equal(45S, img.m_rotation)
                       ' The rotation is undone so the bounds are axis-aligned for the resize
                       ' drags that follow.
                       img.RotateLayer(-45)
                       b = img.getBounds()
                       Dim ratio As Single = img.m_Width / img.m_Height
                       ' Dragging corner b(2) scales both sides together: the width lands at 150
                       ' to 152 and the 2:1 ratio holds to one decimal.
                       Mouse(m.PageCanvas, "MouseDown", b(2).X, b(2).Y)
                       Mouse(m.PageCanvas, "MouseMove", b(0).X + 150, b(0).Y - 30)
                       Assert.InRange(img.m_Width, 150, 152)
                       Assert.Equal(ratio, img.m_Width / img.m_Height, 1)
                       b = img.getBounds()
                       ' Dragging the middle of the b(2)-b(3) edge changes only the width. Aiming
                       ' 200 pixels out gives 202, while the height is unchanged.
                       Mouse(m.PageCanvas, "MouseDown", (b(2).X + b(3).X) \ 2, (b(2).Y + b(3).Y) \ 2)
                       Dim height As Single = img.m_Height
                       Mouse(m.PageCanvas, "MouseMove", b(0).X + 200, b(0).Y - 5)
                       Assert.Equal({202.0F, height}, {img.m_Width, img.m_Height})
                       b = img.getBounds()
                       ' Dragging the middle of the b(1)-b(2) edge changes only the height. Aiming
                       ' 80 up gives 82, while the width stays 202.
                       Mouse(m.PageCanvas, "MouseDown", (b(1).X + b(2).X) \ 2, (b(1).Y + b(2).Y) \ 2)
                       Mouse(m.PageCanvas, "MouseMove", b(0).X + 5, b(0).Y - 80)
                       Assert.Equal({202.0F, 82.0F}, {img.m_Width, img.m_Height})
                       Mouse(m.PageCanvas, "MouseUp", b(0).X + 5, b(0).Y - 80)
                       ' The picture fills the stretched layer down to its bottom-right corner.
                       Dim drawn As Bitmap = Field(m, "m_holdImage")
                       Assert.Equal(Color.Red.ToArgb(), drawn.GetPixel(b(3).X - 2, b(3).Y - 2).ToArgb())
                       m.MenuItemAddText.PerformClick()
                       Dim words As REFluidPDFBuilder.PDFTextLayer = Layer(m)
                       ' A click where the image and the new text overlap selects the text layer,
                       ' which was added last.
                       Mouse(m.PageCanvas, "MouseDown", b(0).X + 3, b(0).Y - 3)
                       Assert.Same(words, Layer(m))
                       b = words.getBounds()
                       ' Dragging the text's side edge sets its width to exactly 120, with no
                       ' 2-pixel offset.
                       Mouse(m.PageCanvas, "MouseDown", (b(2).X + b(3).X) \ 2, (b(2).Y + b(3).Y) \ 2)
                       Mouse(m.PageCanvas, "MouseMove", b(0).X + 120, b(0).Y)
                       Assert.Equal(120.0F, words.m_Width)
                       ' Narrowed until it wraps, the outline keeps the text's height after the redraw.
                       height = words.m_Height
                       Mouse(m.PageCanvas, "MouseMove", b(0).X + 40, b(0).Y)
                       Mouse(m.PageCanvas, "MouseUp", b(0).X + 40, b(0).Y)
                       b = words.getBounds()
                       Assert.True(words.m_Height > height, "narrow text wraps onto more lines")
                       Assert.Equal(CInt(words.m_Height) - 1, b(0).Y - b(1).Y)
                   End Using
               End Sub)
    End Sub
End Class
