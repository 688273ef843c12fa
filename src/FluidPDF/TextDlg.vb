''' <summary>
''' Collects a text string and its font family, size, bold, italic and color for the caller through
''' a form that closes with a DialogResult of OK or Cancel. A caller primes the form with the Set
''' methods, each of which writes both a public field and the matching control, then shows the form
''' and reads the public fields back. Only Done copies the controls back into the fields, clamping
''' the size and mapping the color name to a Color on the way; Cancel leaves the fields as they were
''' last set. A context menu offers cut, copy and paste on the text box through the clipboard.
''' </summary>
Public Class TextDlg

    ''' <summary>
    ''' Default point size, kept until SetFontSize or Done replaces it.
    ''' </summary>
    Public TextFontSize As Short = 10
    Public TextFontFamily As FontFamily = FontFamily.GenericSansSerif
    Public Bold = False
    Public Italic = False
    Public TextString As String
    Public TextColor As System.Drawing.Color
    Public Sub New()
        MyBase.New()

        'This call is required by the form designer.
        InitializeComponent()
        ' Starting both lists at their first entry gives Done's color lookup and the font handler
        ' a defined selection even if the user changes nothing.
        FontDropDown.SelectedIndex = 0
        ColorComboBox.SelectedIndex = 0
    End Sub

    Private Sub FontDropDown_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontDropDown.SelectedValueChanged
        ' Only these three names change the family; any other text leaves the previous family in
        ' place.
        Select Case FontDropDown.Text
            Case "Helvetica"
                TextFontFamily = FontFamily.GenericSansSerif
            Case "Times"
                TextFontFamily = FontFamily.GenericSerif
            Case "Courier"
                TextFontFamily = FontFamily.GenericMonospace
        End Select
    End Sub

    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        TextString = TextTextBox.Text
        ' Text is converted to Short here, then clamped to the control's Minimum and Maximum.
        TextFontSize = Val(SizeTextBox.Text)
        Bold = BoldCheckBox.Checked
        Italic = ItalicCheckBox.Checked
        If TextFontSize > SizeTextBox.Maximum Then TextFontSize = SizeTextBox.Maximum
        If TextFontSize < SizeTextBox.Minimum Then TextFontSize = SizeTextBox.Minimum
        ' Any item outside the ten names, or no selection, falls through to Black.
        Select Case ColorComboBox.SelectedItem
            Case "Black"
                TextColor = Color.Black
            Case "Brown"
                TextColor = Color.Brown
            Case "White"
                TextColor = Color.White
            Case "Blue"
                TextColor = Color.Blue
            Case "Green"
                TextColor = Color.Green
            Case "Red"
                TextColor = Color.Red
            Case "Yellow"
                TextColor = Color.Yellow
            Case "Orange"
                TextColor = Color.Orange
            Case "Violet"
                TextColor = Color.Violet
            Case "Pink"
                TextColor = Color.Pink
            Case Else
                TextColor = Color.Black
        End Select
        ' Setting DialogResult before Close lets the caller tell Done from Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub SetFont(ByVal f As FontFamily)
        ' A family other than the three generic ones leaves the dropdown where it was but is still
        ' stored below.
        Select Case f.Name
            Case FontFamily.GenericSansSerif.Name
                FontDropDown.SelectedIndex = 0
            Case FontFamily.GenericSerif.Name
                FontDropDown.SelectedIndex = 1
            Case FontFamily.GenericMonospace.Name
                FontDropDown.SelectedIndex = 2
        End Select
        ' Assigned after the dropdown change, so f wins over whatever the change handler may have
        ' set.
        TextFontFamily = f
    End Sub

    Public Sub SetFontSize(ByVal size As Single)
        SizeTextBox.Text = size
        ' The Single is rounded to the nearest Short with halves going to even, so 11.5 gives 12
        ' and 10.5 gives 10.
        TextFontSize = CType(size, Short)
    End Sub

    Public Sub SetText(ByVal t As String)
        TextTextBox.Text = t
        TextString = t
    End Sub

    Public Sub SetBold(ByVal val As Boolean)
        Bold = val
        BoldCheckBox.Checked = val
    End Sub
    Public Sub SetItalic(ByVal val As Boolean)
        Italic = val
        ItalicCheckBox.Checked = val
    End Sub

    Public Sub SetColor(ByVal val As Color)
        ' Color equality also compares how the value was made, so a color built from the same ARGB
        ' values as Color.Red does not match and is shown as Black.
        Select Case val
            Case Color.Black
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Black")
            Case Color.White
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("White")
            Case Color.Brown
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Brown")
            Case Color.Pink
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Pink")
            Case Color.Green
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Green")
            Case Color.Blue
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Blue")
            Case Color.Red
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Red")
            Case Color.Yellow
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Yellow")
            Case Color.Orange
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Orange")
            Case Color.Violet
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Violet")
            Case Else
                ColorComboBox.SelectedIndex = ColorComboBox.Items.IndexOf("Black")
        End Select
    End Sub

    Private Sub TextTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextTextBox.TextChanged
        ' After any edit, Done can only be clicked while the box holds text.
        If TextTextBox.Text.Length > 0 Then
            MenuItemDone.Enabled = True
        Else
            MenuItemDone.Enabled = False
        End If
    End Sub

    Private Sub MenuItemPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemPaste.Click
        ' The selection is replaced by the clipboard text: with "abcdef", start 2 and length 2,
        ' the result is "ab", then the pasted text, then "ef".
        TextTextBox.Text = TextTextBox.Text.Substring(0, TextTextBox.SelectionStart) + Clipboard.GetDataObject.GetData(DataFormats.Text) + TextTextBox.Text.Substring(TextTextBox.SelectionStart + TextTextBox.SelectionLength)
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' The items are reset each time the menu opens, so they follow the clipboard and selection
        ' of that moment.
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = True Then
            MenuItemPaste.Enabled = True
        Else
            MenuItemPaste.Enabled = False
        End If
        If TextTextBox.SelectionLength > 0 Then
            MenuItemCut.Enabled = True
            MenuItemCopy.Enabled = True
        Else
            MenuItemCut.Enabled = False
            MenuItemCopy.Enabled = False
        End If
    End Sub

    Private Sub MenuItemCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCut.Click
        ' Copy runs first because replacing Text below changes the selection it reads.
        MenuItemCopy_Click(sender, e)
        TextTextBox.Text = TextTextBox.Text.Substring(0, TextTextBox.SelectionStart) + TextTextBox.Text.Substring(TextTextBox.SelectionStart + TextTextBox.SelectionLength)
    End Sub

    Private Sub MenuItemCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCopy.Click
        ' Copies just the selected span, which Cut then removes from the box.
        Clipboard.SetDataObject(TextTextBox.Text.Substring(TextTextBox.SelectionStart, TextTextBox.SelectionLength))
    End Sub

End Class
