<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class newPageDlg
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
        Me.PageSizeDropdown = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WidthTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HeightTextBox = New System.Windows.Forms.TextBox()
        Me.PortraitCheckBox = New System.Windows.Forms.CheckBox()
        Me.LandscapeCheckBox = New System.Windows.Forms.CheckBox()
        Me.WidthUnitsLabel = New System.Windows.Forms.Label()
        Me.HeightUnitsLabel = New System.Windows.Forms.Label()
        Me.WidthUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HeightUpDown = New System.Windows.Forms.NumericUpDown()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItemDone)
        Me.mainMenu1.MenuItems.Add(Me.MenuItemCancel)
        '
        'MenuItemDone
        '
        Me.MenuItemDone.Text = "Done"
        '
        'MenuItemCancel
        '
        Me.MenuItemCancel.Text = "Cancel"
        '
        'PageSizeDropdown
        '
        Me.PageSizeDropdown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PageSizeDropdown.Items.Add("Letter")
        Me.PageSizeDropdown.Items.Add("Legal")
        Me.PageSizeDropdown.Items.Add("Ledger")
        Me.PageSizeDropdown.Items.Add("Custom")
        Me.PageSizeDropdown.Location = New System.Drawing.Point(73, 5)
        Me.PageSizeDropdown.Name = "PageSizeDropdown"
        Me.PageSizeDropdown.Size = New System.Drawing.Size(162, 22)
        Me.PageSizeDropdown.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 22)
        Me.Label1.Text = "Page Size:"
        '
        'WidthTextBox
        '
        Me.WidthTextBox.Location = New System.Drawing.Point(73, 31)
        Me.WidthTextBox.MaxLength = 5
        Me.WidthTextBox.Name = "WidthTextBox"
        Me.WidthTextBox.ReadOnly = True
        Me.WidthTextBox.Size = New System.Drawing.Size(54, 21)
        Me.WidthTextBox.TabIndex = 1
        Me.WidthTextBox.WordWrap = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 22)
        Me.Label2.Text = "Width:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 22)
        Me.Label3.Text = "Height:"
        '
        'HeightTextBox
        '
        Me.HeightTextBox.Location = New System.Drawing.Point(73, 62)
        Me.HeightTextBox.MaxLength = 5
        Me.HeightTextBox.Name = "HeightTextBox"
        Me.HeightTextBox.ReadOnly = True
        Me.HeightTextBox.Size = New System.Drawing.Size(54, 21)
        Me.HeightTextBox.TabIndex = 2
        Me.HeightTextBox.WordWrap = False
        '
        'PortraitCheckBox
        '
        Me.PortraitCheckBox.Checked = True
        Me.PortraitCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PortraitCheckBox.Location = New System.Drawing.Point(3, 87)
        Me.PortraitCheckBox.Name = "PortraitCheckBox"
        Me.PortraitCheckBox.Size = New System.Drawing.Size(152, 22)
        Me.PortraitCheckBox.TabIndex = 3
        Me.PortraitCheckBox.Text = "Portrait"
        '
        'LandscapeCheckBox
        '
        Me.LandscapeCheckBox.Location = New System.Drawing.Point(3, 110)
        Me.LandscapeCheckBox.Name = "LandscapeCheckBox"
        Me.LandscapeCheckBox.Size = New System.Drawing.Size(152, 21)
        Me.LandscapeCheckBox.TabIndex = 4
        Me.LandscapeCheckBox.Text = "Landscape"
        '
        'WidthUnitsLabel
        '
        Me.WidthUnitsLabel.Location = New System.Drawing.Point(152, 33)
        Me.WidthUnitsLabel.Name = "WidthUnitsLabel"
        Me.WidthUnitsLabel.Size = New System.Drawing.Size(39, 22)
        Me.WidthUnitsLabel.Text = "in."
        '
        'HeightUnitsLabel
        '
        Me.HeightUnitsLabel.Location = New System.Drawing.Point(151, 64)
        Me.HeightUnitsLabel.Name = "HeightUnitsLabel"
        Me.HeightUnitsLabel.Size = New System.Drawing.Size(40, 22)
        Me.HeightUnitsLabel.Text = "in."
        '
        'WidthUpDown
        '
        Me.WidthUpDown.Enabled = False
        Me.WidthUpDown.Location = New System.Drawing.Point(124, 30)
        Me.WidthUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WidthUpDown.Name = "WidthUpDown"
        Me.WidthUpDown.Size = New System.Drawing.Size(22, 22)
        Me.WidthUpDown.TabIndex = 8
        Me.WidthUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'HeightUpDown
        '
        Me.HeightUpDown.Enabled = False
        Me.HeightUpDown.Location = New System.Drawing.Point(124, 61)
        Me.HeightUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HeightUpDown.Name = "HeightUpDown"
        Me.HeightUpDown.Size = New System.Drawing.Size(22, 22)
        Me.HeightUpDown.TabIndex = 9
        Me.HeightUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'newPageDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 264)
        Me.ControlBox = False
        Me.Controls.Add(Me.HeightUnitsLabel)
        Me.Controls.Add(Me.WidthUnitsLabel)
        Me.Controls.Add(Me.LandscapeCheckBox)
        Me.Controls.Add(Me.PortraitCheckBox)
        Me.Controls.Add(Me.HeightTextBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.WidthTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PageSizeDropdown)
        Me.Controls.Add(Me.WidthUpDown)
        Me.Controls.Add(Me.HeightUpDown)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "newPageDlg"
        Me.Text = "Add Page"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItemDone As MenuItem
    Friend WithEvents MenuItemCancel As MenuItem
    Friend WithEvents PageSizeDropdown As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents WidthTextBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents HeightTextBox As TextBox
    Friend WithEvents PortraitCheckBox As CheckBox
    Friend WithEvents LandscapeCheckBox As CheckBox
    Friend WithEvents WidthUnitsLabel As Label
    Friend WithEvents HeightUnitsLabel As Label
    Friend WithEvents WidthUpDown As NumericUpDown
    Friend WithEvents HeightUpDown As NumericUpDown
End Class
