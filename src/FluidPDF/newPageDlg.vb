' Lets the user pick a page size, either a named US or ISO sheet or custom dimensions, and hands
' it back in inches through PageWidth and PageHeight. setUseMetricUnits fills the size list and
' sets the spinner ranges and m_textConv. Until it is called, the dialog works in inches. Choosing
' a size or an orientation runs UpdateForm, which writes the dimensions into the text boxes and
' spinners. Spinner changes are written back into the boxes, and box edits are filtered, capped,
' and decide whether Done is enabled. Done clamps the box values to the spinner range and, in
' metric mode, converts them to inches.
Imports REFluidPDFBuilder.SystemUtility
Public Class newPageDlg

    ''' <summary>
    ''' Named US sizes are in inches, and the A-series sizes below are in millimetres.
    ''' </summary>
    Private Const LETTER_WIDTH As Double = 8.5
    Private Const LETTER_HEIGHT As Integer = 11
    Private Const LEGAL_WIDTH As Double = 8.5
    Private Const LEGAL_HEIGHT As Integer = 14
    Private Const LEDGER_WIDTH As Integer = 11
    Private Const LEDGER_HEIGHT As Integer = 17
    Private Const A2_WIDTH As Integer = 420
    Private Const A2_HEIGHT As Integer = 594
    Private Const A3_WIDTH As Integer = 297
    Private Const A3_HEIGHT As Integer = 420
    Private Const A4_WIDTH As Integer = 210
    Private Const A4_HEIGHT As Integer = 297
    ''' <summary>
    ''' Inches per millimetre, about 1/25.4, used only when Done converts metric entries.
    ''' </summary>
    Private Const MMtoIN As Double = 0.0393700787

    Private m_useMetricUnits As Boolean = False
    ''' <summary>
    ''' Spinner steps per text-box unit: 2 in inch mode, where a spinner value of 17 shows as 8.5
    ''' in, and 1 in millimetre mode. The starting value matches the inch mode used before
    ''' setUseMetricUnits is called.
    ''' </summary>
    Private m_textConv As Single = 2
    ''' <summary>
    ''' Results read by the caller after OK, always in inches once Done has run, whatever the unit
    ''' mode.
    ''' </summary>
    Public PageWidth As Double = 0
    Public PageHeight As Double = 0

    ''' <summary>
    ''' Setting SelectedIndex raises the dropdown handler, which fills the boxes with A4 or Letter.
    ''' Custom is appended after that, so it is the last entry in both modes.
    ''' </summary>
    Public Sub setUseMetricUnits(ByVal use As Boolean)
        m_useMetricUnits = use
        PageSizeDropdown.Items.Clear()
        If m_useMetricUnits = True Then
            PageSizeDropdown.Items.Add("A2")
            PageSizeDropdown.Items.Add("A3")
            PageSizeDropdown.Items.Add("A4")
            WidthUnitsLabel.Text = "mm"
            HeightUnitsLabel.Text = "mm"
            WidthUpDown.Minimum = 1
            ' At one step per millimetre the range is 1 to 1200 mm. In inch mode the 1 to 100
            ' half-inch steps cover 0.5 to 50 in.
            WidthUpDown.Maximum = 1200
            WidthUpDown.Increment = 1
            HeightUpDown.Minimum = 1
            HeightUpDown.Maximum = 1200
            HeightUpDown.Increment = 1
            m_textConv = 1
            PageSizeDropdown.SelectedIndex = 2
        Else
            PageSizeDropdown.Items.Add("Letter")
            PageSizeDropdown.Items.Add("Legal")
            PageSizeDropdown.Items.Add("Ledger")
            WidthUnitsLabel.Text = "in"
            HeightUnitsLabel.Text = "in"
            WidthUpDown.Minimum = 1
            WidthUpDown.Maximum = 100
            WidthUpDown.Increment = 1
            HeightUpDown.Minimum = 1
            HeightUpDown.Maximum = 100
            HeightUpDown.Increment = 1
            m_textConv = 2
            PageSizeDropdown.SelectedIndex = 0
        End If
        PageSizeDropdown.Items.Add("Custom")
    End Sub

    ''' <summary>
    ''' For Custom nothing is written, so the boxes keep whatever they hold. The constants are
    ''' stored into String variables so the Custom case can reuse the boxes' text. Spinner values
    ''' are the box value times m_textConv, so Letter in portrait gives a width of 8.5 and
    ''' WidthUpDown 17.
    ''' </summary>
    Private Sub UpdateForm()

        Dim mWidth As String = "1"
        Dim mHeight As String = "1"

        Select Case PageSizeDropdown.Text
            Case "Letter"
                mWidth = LETTER_WIDTH
                mHeight = LETTER_HEIGHT
            Case "Legal"
                mWidth = LEGAL_WIDTH
                mHeight = LEGAL_HEIGHT
            Case "Ledger"
                mWidth = LEDGER_WIDTH
                mHeight = LEDGER_HEIGHT
            Case "Custom"
                mWidth = WidthTextBox.Text
                mHeight = HeightTextBox.Text
            Case "A2"
                mWidth = A2_WIDTH
                mHeight = A2_HEIGHT
            Case "A3"
                mWidth = A3_WIDTH
                mHeight = A3_HEIGHT
            Case "A4"
                mWidth = A4_WIDTH
                mHeight = A4_HEIGHT
        End Select

        If "Custom" <> PageSizeDropdown.Text Then
            ' An unchecked Portrait box means landscape, so width and height are swapped and Legal
            ' becomes 14 wide by 8.5 high.
            If PortraitCheckBox.CheckState = CheckState.Unchecked Then
                HeightTextBox.Text = mWidth
                WidthTextBox.Text = mHeight
                ' Setting Value raises ValueChanged, which rewrites the box from the spinner. A
                ' value outside Minimum and Maximum makes NumericUpDown throw, but the largest
                ' presets, 594 mm for A2 and 34 steps for Ledger, fit within it.
                WidthUpDown.Value = CDbl(mHeight) * m_textConv
                HeightUpDown.Value = CDbl(mWidth) * m_textConv
            Else
                HeightTextBox.Text = mHeight
                WidthTextBox.Text = mWidth
                WidthUpDown.Value = CDbl(mWidth) * m_textConv
                HeightUpDown.Value = CDbl(mHeight) * m_textConv
            End If
        End If

    End Sub

    ''' <summary>
    ''' The controls are first reset to the Custom state so UpdateForm runs with the spinners
    ''' enabled. Named sizes then show the orientation boxes and lock the spinners, while Custom
    ''' leaves orientation hidden and the spinners usable.
    ''' </summary>
    Private Sub PageSizeDropdown_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageSizeDropdown.SelectedIndexChanged
        LandscapeCheckBox.Visible = False
        PortraitCheckBox.Visible = False
        WidthTextBox.TabStop = True
        HeightTextBox.TabStop = True
        WidthUpDown.Enabled = True
        HeightUpDown.Enabled = True
        Call UpdateForm()
        If Me.PageSizeDropdown.Text <> "Custom" Then
            LandscapeCheckBox.Visible = True
            PortraitCheckBox.Visible = True
            WidthTextBox.TabStop = False
            HeightTextBox.TabStop = False
            WidthUpDown.Enabled = False
            HeightUpDown.Enabled = False
        End If
        Me.Refresh()
    End Sub

    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click

        ' The text is converted to Double implicitly. Done is enabled only while both boxes hold
        ' positive numbers.
        PageWidth = WidthTextBox.Text
        PageHeight = HeightTextBox.Text

        ' Clamps to the spinner range divided by m_textConv, in the boxes' units: 0.5 to 50 in,
        ' or 1 to 1200 mm.
        If PageWidth < Convert.ToSingle(WidthUpDown.Minimum) / m_textConv Then
            PageWidth = Convert.ToSingle(WidthUpDown.Minimum) / m_textConv
        End If

        If PageWidth > Convert.ToSingle(WidthUpDown.Maximum) / m_textConv Then
            PageWidth = Convert.ToSingle(WidthUpDown.Maximum) / m_textConv
        End If

        If PageHeight < Convert.ToSingle(HeightUpDown.Minimum) / m_textConv Then
            PageHeight = Convert.ToSingle(HeightUpDown.Minimum) / m_textConv
        End If

        If PageHeight > Convert.ToSingle(HeightUpDown.Maximum) / m_textConv Then
            PageHeight = Convert.ToSingle(HeightUpDown.Maximum) / m_textConv
        End If

        ' The boxes hold millimetres in metric mode, so they are converted to inches.
        If m_useMetricUnits = True Then
            ' For example, A4 at 210 x 297 mm becomes about 8.27 x 11.69 in.
            PageWidth = PageWidth * MMtoIN
            PageHeight = PageHeight * MMtoIN
        End If

        ' Setting DialogResult before closing makes ShowDialog return OK to the caller.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        ' Selecting index 0 after the designer setup raises SelectedIndexChanged, so the boxes and
        ' orientation controls start in step with the dropdown.
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PageSizeDropdown.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Keeps Portrait and Landscape opposite. Setting the other box fires its handler, which sets
    ''' this box to the state it already has, so no further event follows. UpdateForm can therefore
    ''' run twice per click.
    ''' </summary>
    Private Sub PortraitCheckBox_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortraitCheckBox.CheckStateChanged
        If PortraitCheckBox.CheckState = CheckState.Checked Then
            LandscapeCheckBox.CheckState = CheckState.Unchecked
        Else
            LandscapeCheckBox.CheckState = CheckState.Checked
        End If
        Call UpdateForm()
    End Sub

    ''' <summary>
    ''' Mirror of the Portrait handler, and either handler can start the exchange.
    ''' </summary>
    Private Sub LandscapeCheckBox_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LandscapeCheckBox.CheckStateChanged
        If LandscapeCheckBox.CheckState = CheckState.Checked Then
            PortraitCheckBox.CheckState = CheckState.Unchecked
        Else
            PortraitCheckBox.CheckState = CheckState.Checked
        End If
        Call UpdateForm()
    End Sub

    ''' <summary>
    ''' Selecting everything on focus lets typing replace the value.
    ''' </summary>
    Private Sub WidthTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidthTextBox.GotFocus
        WidthTextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Filters the text through ForceNumericString and caps it at the spinner maximum in box units,
    ''' which is 50 in or 1200 mm. It then enables Done only when both boxes hold values above zero.
    ''' </summary>
    Private Sub WidthTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidthTextBox.TextChanged
        WidthTextBox.Text = ForceNumericString(WidthTextBox.Text)
        If WidthTextBox.Text.Length > 0 Then
            Dim dTmp As Double = WidthTextBox.Text
            If dTmp > Convert.ToSingle(WidthUpDown.Maximum) / m_textConv Then
                WidthTextBox.Text = Convert.ToSingle(WidthUpDown.Maximum) / m_textConv
            End If
            ' Rewriting Text moves the caret, so it is put back at the end for continued typing.
            WidthTextBox.SelectionStart = WidthTextBox.Text.Length
            Dim width As Double = WidthTextBox.Text
            If HeightTextBox.Text.Length > 0 Then
                Dim height As Double = HeightTextBox.Text
                If width > 0 And height > 0 Then
                    MenuItemDone.Enabled = True
                Else
                    MenuItemDone.Enabled = False
                End If
            Else
                MenuItemDone.Enabled = False
            End If
        Else
            MenuItemDone.Enabled = False
        End If
    End Sub

    Private Sub HeightTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeightTextBox.GotFocus
        HeightTextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' Same steps as the width handler, with the roles of the two boxes exchanged.
    ''' </summary>
    Private Sub HeightTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeightTextBox.TextChanged
        HeightTextBox.Text = ForceNumericString(HeightTextBox.Text)
        If HeightTextBox.Text.Length > 0 Then
            Dim dTmp As Double = HeightTextBox.Text
            If dTmp > Convert.ToSingle(HeightUpDown.Maximum) / m_textConv Then
                HeightTextBox.Text = Convert.ToSingle(HeightUpDown.Maximum) / m_textConv
            End If
            HeightTextBox.SelectionStart = HeightTextBox.Text.Length
            Dim height As Double = HeightTextBox.Text
            If WidthTextBox.Text.Length > 0 Then
                Dim width As Double = WidthTextBox.Text
                If width > 0 And height > 0 Then
                    MenuItemDone.Enabled = True
                Else
                    MenuItemDone.Enabled = False
                End If
            Else
                MenuItemDone.Enabled = False
            End If
        Else
            MenuItemDone.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Left and Right step the focused box down or up by one spinner increment in box units, which
    ''' is 0.5 in or 1 mm. An empty box starts from the bound itself, so the arrow does nothing. A
    ''' step is taken only while the value is inside the bound, and a step past the maximum is
    ''' capped by the TextChanged handler.
    ''' </summary>
    Private Sub newPageDlg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Left Then
            If HeightTextBox.Focused Then
                Dim dValue As Double = Convert.ToSingle(HeightUpDown.Minimum) / m_textConv
                If HeightTextBox.Text.Length > 0 Then
                    dValue = HeightTextBox.Text
                End If
                If dValue > Convert.ToSingle(HeightUpDown.Minimum) / m_textConv Then
                    dValue -= Convert.ToSingle(HeightUpDown.Increment) / m_textConv
                    HeightTextBox.Text = dValue
                    HeightTextBox.SelectionStart = 0
                    ' Selecting the new value lets repeated arrows or typing replace it.
                    HeightTextBox.SelectAll()
                End If
            ElseIf WidthTextBox.Focused Then
                Dim dValue As Double = Convert.ToSingle(WidthUpDown.Minimum) / m_textConv
                If WidthTextBox.Text.Length > 0 Then
                    dValue = WidthTextBox.Text
                End If
                If dValue > Convert.ToSingle(WidthUpDown.Minimum) / m_textConv Then
                    dValue -= Convert.ToSingle(WidthUpDown.Increment) / m_textConv
                    WidthTextBox.Text = dValue
                    WidthTextBox.SelectionStart = 0
                    WidthTextBox.SelectAll()
                End If
            End If
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Right Then
            If HeightTextBox.Focused Then
                Dim dValue As Double = Convert.ToSingle(HeightUpDown.Maximum) / m_textConv
                If HeightTextBox.Text.Length > 0 Then
                    dValue = HeightTextBox.Text
                End If
                If dValue < Convert.ToSingle(HeightUpDown.Maximum) / m_textConv Then
                    dValue += Convert.ToSingle(HeightUpDown.Increment) / m_textConv
                    HeightTextBox.Text = dValue
                    HeightTextBox.SelectionStart = 0
                    HeightTextBox.SelectAll()
                End If
            ElseIf WidthTextBox.Focused Then
                Dim dValue As Double = Convert.ToSingle(WidthUpDown.Maximum) / m_textConv
                If WidthTextBox.Text.Length > 0 Then
                    dValue = WidthTextBox.Text
                End If
                If dValue < Convert.ToSingle(WidthUpDown.Maximum) / m_textConv Then
                    dValue += Convert.ToSingle(WidthUpDown.Increment) / m_textConv
                    WidthTextBox.Text = dValue
                    WidthTextBox.SelectionStart = 0
                    WidthTextBox.SelectAll()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts spinner steps back to box units, so 23 steps in inch mode show as 11.5. Writing the
    ''' box raises its TextChanged handler, which refreshes Done.
    ''' </summary>
    Private Sub WidthUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WidthUpDown.ValueChanged
        WidthTextBox.Text = Convert.ToSingle(WidthUpDown.Value) * (1 / m_textConv)
    End Sub

    ''' <summary>
    ''' Same conversion for height, so 297 steps in millimetre mode show as 297.
    ''' </summary>
    Private Sub HeightUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeightUpDown.ValueChanged
        HeightTextBox.Text = Convert.ToSingle(HeightUpDown.Value) * (1 / m_textConv)
    End Sub

End Class
