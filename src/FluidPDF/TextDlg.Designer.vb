Partial Class TextDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItemDone = New System.Windows.Forms.MenuItem()
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem()
        Me.TextTextBox = New System.Windows.Forms.TextBox()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItemCut = New System.Windows.Forms.MenuItem()
        Me.MenuItemCopy = New System.Windows.Forms.MenuItem()
        Me.MenuItemPaste = New System.Windows.Forms.MenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FontDropDown = New System.Windows.Forms.ComboBox()
        Me.SizeTextBox = New System.Windows.Forms.NumericUpDown()
        Me.BoldCheckBox = New System.Windows.Forms.CheckBox()
        Me.ItalicCheckBox = New System.Windows.Forms.CheckBox()
        Me.ColorComboBox = New System.Windows.Forms.ComboBox()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItemDone)
        Me.mainMenu1.MenuItems.Add(Me.MenuItemCancel)
        '
        'MenuItemDone
        '
        Me.MenuItemDone.Enabled = False
        Me.MenuItemDone.Text = "Done"
        '
        'MenuItemCancel
        '
        Me.MenuItemCancel.Text = "Cancel"
        '
        'TextTextBox
        '
        Me.TextTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextTextBox.ContextMenu = Me.ContextMenu1
        Me.TextTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextTextBox.Location = New System.Drawing.Point(4, 4)
        Me.TextTextBox.Multiline = True
        Me.TextTextBox.Name = "TextTextBox"
        Me.TextTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextTextBox.Size = New System.Drawing.Size(233, 102)
        Me.TextTextBox.TabIndex = 0
        Me.TextTextBox.WordWrap = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemCut)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemCopy)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemPaste)
        '
        'MenuItemCut
        '
        Me.MenuItemCut.Text = "Cut"
        '
        'MenuItemCopy
        '
        Me.MenuItemCopy.Text = "Copy"
        '
        'MenuItemPaste
        '
        Me.MenuItemPaste.Text = "Paste"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 175)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 22)
        Me.Label1.Text = "Size:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 114)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 22)
        Me.Label2.Text = "Font:"
        '
        'FontDropDown
        '
        Me.FontDropDown.Items.Add("Helvetica")
        Me.FontDropDown.Items.Add("Times")
        Me.FontDropDown.Items.Add("Courier")
        Me.FontDropDown.Location = New System.Drawing.Point(41, 114)
        Me.FontDropDown.Name = "FontDropDown"
        Me.FontDropDown.Size = New System.Drawing.Size(193, 22)
        Me.FontDropDown.TabIndex = 1
        '
        'SizeTextBox
        '
        Me.SizeTextBox.Location = New System.Drawing.Point(41, 172)
        Me.SizeTextBox.Maximum = New Decimal(New Integer() {150, 0, 0, 0})
        Me.SizeTextBox.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.SizeTextBox.Name = "SizeTextBox"
        Me.SizeTextBox.Size = New System.Drawing.Size(100, 22)
        Me.SizeTextBox.TabIndex = 4
        Me.SizeTextBox.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'BoldCheckBox
        '
        Me.BoldCheckBox.Location = New System.Drawing.Point(4, 140)
        Me.BoldCheckBox.Name = "BoldCheckBox"
        Me.BoldCheckBox.Size = New System.Drawing.Size(59, 20)
        Me.BoldCheckBox.TabIndex = 7
        Me.BoldCheckBox.Text = "Bold"
        '
        'ItalicCheckBox
        '
        Me.ItalicCheckBox.Location = New System.Drawing.Point(69, 140)
        Me.ItalicCheckBox.Name = "ItalicCheckBox"
        Me.ItalicCheckBox.Size = New System.Drawing.Size(72, 20)
        Me.ItalicCheckBox.TabIndex = 8
        Me.ItalicCheckBox.Text = "Italic"
        '
        'ColorComboBox
        '
        Me.ColorComboBox.Items.Add("Black")
        Me.ColorComboBox.Items.Add("Red")
        Me.ColorComboBox.Items.Add("Blue")
        Me.ColorComboBox.Items.Add("Green")
        Me.ColorComboBox.Items.Add("Yellow")
        Me.ColorComboBox.Items.Add("Orange")
        Me.ColorComboBox.Items.Add("Pink")
        Me.ColorComboBox.Items.Add("Violet")
        Me.ColorComboBox.Items.Add("Brown")
        Me.ColorComboBox.Items.Add("White")
        Me.ColorComboBox.Location = New System.Drawing.Point(148, 138)
        Me.ColorComboBox.Name = "ColorComboBox"
        Me.ColorComboBox.Size = New System.Drawing.Size(86, 22)
        Me.ColorComboBox.TabIndex = 11
        '
        'InputPanel1
        '
        Me.InputPanel1.Enabled = True
        '
        'TextDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.ColorComboBox)
        Me.Controls.Add(Me.ItalicCheckBox)
        Me.Controls.Add(Me.BoldCheckBox)
        Me.Controls.Add(Me.SizeTextBox)
        Me.Controls.Add(Me.FontDropDown)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextTextBox)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "TextDlg"
        Me.Text = "Text"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItemDone As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCancel As System.Windows.Forms.MenuItem
    Friend WithEvents TextTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FontDropDown As System.Windows.Forms.ComboBox
    Friend WithEvents SizeTextBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents BoldCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ItalicCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCut As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCopy As System.Windows.Forms.MenuItem
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
End Class
