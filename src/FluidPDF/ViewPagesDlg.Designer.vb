<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ViewPagesDlg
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
    Friend WithEvents PageImageList As System.Windows.Forms.ImageList
    Friend WithEvents PagesList As System.Windows.Forms.ListView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemDone = New System.Windows.Forms.MenuItem
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem
        Me.PageImageList = New System.Windows.Forms.ImageList
        Me.PagesList = New System.Windows.Forms.ListView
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
        'PageImageList
        '
        Me.PageImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.PageImageList.ImageSize = New System.Drawing.Size(75, 75)
        '
        'PagesList
        '
        Me.PagesList.LargeImageList = Me.PageImageList
        Me.PagesList.MultiSelect = False
        Me.PagesList.Location = New System.Drawing.Point(0, 0)
        Me.PagesList.Name = "PagesList"
        Me.PagesList.Size = New System.Drawing.Size(240, 268)
        Me.PagesList.TabIndex = 0
        '
        'ViewPagesDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.PagesList)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "ViewPagesDlg"
        Me.Text = "Go To Page"
        Me.ResumeLayout(False)

    End Sub
End Class
