<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OptionsDlg
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemDone As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCancel As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EncryptKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SaveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dpiComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ImageWidthTextBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents MetricCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemDone = New System.Windows.Forms.MenuItem
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.EncryptKeyTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SaveCheckBox = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dpiComboBox = New System.Windows.Forms.ComboBox
        Me.ImageWidthTextBox = New System.Windows.Forms.NumericUpDown
        Me.MetricCheckBox = New System.Windows.Forms.CheckBox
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
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 23)
        Me.Label1.Text = "Encryption Password"
        '
        'EncryptKeyTextBox
        '
        Me.EncryptKeyTextBox.Location = New System.Drawing.Point(4, 22)
        Me.EncryptKeyTextBox.MaxLength = 32
        Me.EncryptKeyTextBox.Name = "EncryptKeyTextBox"
        Me.EncryptKeyTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.EncryptKeyTextBox.Size = New System.Drawing.Size(216, 21)
        Me.EncryptKeyTextBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 22)
        Me.Label2.Text = "Default Image Width"
        '
        'SaveCheckBox
        '
        Me.SaveCheckBox.Location = New System.Drawing.Point(4, 162)
        Me.SaveCheckBox.Name = "SaveCheckBox"
        Me.SaveCheckBox.Size = New System.Drawing.Size(164, 22)
        Me.SaveCheckBox.TabIndex = 4
        Me.SaveCheckBox.Text = "Save options as default"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 22)
        Me.Label3.Text = "Image dpi"
        '
        'dpiComboBox
        '
        Me.dpiComboBox.Items.Add("72")
        Me.dpiComboBox.Items.Add("100")
        Me.dpiComboBox.Items.Add("200")
        Me.dpiComboBox.Items.Add("300")
        Me.dpiComboBox.Location = New System.Drawing.Point(4, 107)
        Me.dpiComboBox.Name = "dpiComboBox"
        Me.dpiComboBox.Size = New System.Drawing.Size(164, 22)
        Me.dpiComboBox.TabIndex = 3
        '
        'ImageWidthTextBox
        '
        Me.ImageWidthTextBox.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ImageWidthTextBox.Location = New System.Drawing.Point(4, 60)
        Me.ImageWidthTextBox.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.ImageWidthTextBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ImageWidthTextBox.Name = "ImageWidthTextBox"
        Me.ImageWidthTextBox.Size = New System.Drawing.Size(216, 22)
        Me.ImageWidthTextBox.TabIndex = 7
        Me.ImageWidthTextBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MetricCheckBox
        '
        Me.MetricCheckBox.Location = New System.Drawing.Point(4, 137)
        Me.MetricCheckBox.Name = "MetricCheckBox"
        Me.MetricCheckBox.Size = New System.Drawing.Size(129, 20)
        Me.MetricCheckBox.TabIndex = 11
        Me.MetricCheckBox.Text = "Use Metric Units"
        '
        'OptionsDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.MetricCheckBox)
        Me.Controls.Add(Me.ImageWidthTextBox)
        Me.Controls.Add(Me.dpiComboBox)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SaveCheckBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.EncryptKeyTextBox)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "OptionsDlg"
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub
End Class
