<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemInsert = New System.Windows.Forms.MenuItem
        Me.MenuItemAddImage = New System.Windows.Forms.MenuItem
        Me.MenuItemAddText = New System.Windows.Forms.MenuItem
        Me.MenuItemAddVoiceNote = New System.Windows.Forms.MenuItem
        Me.MenuItemAddFileAtt = New System.Windows.Forms.MenuItem
        Me.MenuItemAction = New System.Windows.Forms.MenuItem
        Me.MenuItemFile = New System.Windows.Forms.MenuItem
        Me.MenuItemNewPDF = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItemSave = New System.Windows.Forms.MenuItem
        Me.MenuItemSend = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItemOptions = New System.Windows.Forms.MenuItem
        Me.MenuItemEdit = New System.Windows.Forms.MenuItem
        Me.MenuItemDelete = New System.Windows.Forms.MenuItem
        Me.MenuItemProperties = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItemForward = New System.Windows.Forms.MenuItem
        Me.MenuItemBackward = New System.Windows.Forms.MenuItem
        Me.MenuItemPage = New System.Windows.Forms.MenuItem
        Me.MenuItemAddPage = New System.Windows.Forms.MenuItem
        Me.MenuItemPageDelete = New System.Windows.Forms.MenuItem
        Me.MenuItemChangePage = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItemHelp = New System.Windows.Forms.MenuItem
        Me.MenuItemAbout = New System.Windows.Forms.MenuItem
        Me.MenuItemExit = New System.Windows.Forms.MenuItem
        Me.PageCanvas = New System.Windows.Forms.PictureBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItemDelete2 = New System.Windows.Forms.MenuItem
        Me.MenuItemProperties2 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItemBringForward2 = New System.Windows.Forms.MenuItem
        Me.MenuItemSendBackward2 = New System.Windows.Forms.MenuItem
        Me.AttachmentIcons = New System.Windows.Forms.ImageList
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItemInsert)
        Me.mainMenu1.MenuItems.Add(Me.MenuItemAction)
        '
        'MenuItemInsert
        '
        Me.MenuItemInsert.MenuItems.Add(Me.MenuItemAddImage)
        Me.MenuItemInsert.MenuItems.Add(Me.MenuItemAddText)
        Me.MenuItemInsert.MenuItems.Add(Me.MenuItemAddVoiceNote)
        Me.MenuItemInsert.MenuItems.Add(Me.MenuItemAddFileAtt)
        Me.MenuItemInsert.Text = "Insert"
        '
        'MenuItemAddImage
        '
        Me.MenuItemAddImage.Enabled = False
        Me.MenuItemAddImage.Text = "Image"
        '
        'MenuItemAddText
        '
        Me.MenuItemAddText.Enabled = False
        Me.MenuItemAddText.Text = "Text"
        '
        'MenuItemAddVoiceNote
        '
        Me.MenuItemAddVoiceNote.Enabled = False
        Me.MenuItemAddVoiceNote.Text = "Voice Note"
        '
        'MenuItemAddFileAtt
        '
        Me.MenuItemAddFileAtt.Enabled = False
        Me.MenuItemAddFileAtt.Text = "Attachment"
        '
        'MenuItemAction
        '
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemFile)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemEdit)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemPage)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItem3)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemHelp)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemAbout)
        Me.MenuItemAction.MenuItems.Add(Me.MenuItemExit)
        Me.MenuItemAction.Text = "Menu"
        '
        'MenuItemFile
        '
        Me.MenuItemFile.MenuItems.Add(Me.MenuItemNewPDF)
        Me.MenuItemFile.MenuItems.Add(Me.MenuItem7)
        Me.MenuItemFile.MenuItems.Add(Me.MenuItemSave)
        Me.MenuItemFile.MenuItems.Add(Me.MenuItemSend)
        Me.MenuItemFile.MenuItems.Add(Me.MenuItem6)
        Me.MenuItemFile.MenuItems.Add(Me.MenuItemOptions)
        Me.MenuItemFile.Text = "File"
        '
        'MenuItemNewPDF
        '
        Me.MenuItemNewPDF.Text = "New Document"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "-"
        '
        'MenuItemSave
        '
        Me.MenuItemSave.Enabled = False
        Me.MenuItemSave.Text = "Save"
        '
        'MenuItemSend
        '
        Me.MenuItemSend.Enabled = False
        Me.MenuItemSend.Text = "Send"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "-"
        '
        'MenuItemOptions
        '
        Me.MenuItemOptions.Text = "Options"
        '
        'MenuItemEdit
        '
        Me.MenuItemEdit.MenuItems.Add(Me.MenuItemDelete)
        Me.MenuItemEdit.MenuItems.Add(Me.MenuItemProperties)
        Me.MenuItemEdit.MenuItems.Add(Me.MenuItem4)
        Me.MenuItemEdit.MenuItems.Add(Me.MenuItemForward)
        Me.MenuItemEdit.MenuItems.Add(Me.MenuItemBackward)
        Me.MenuItemEdit.Text = "Edit"
        '
        'MenuItemDelete
        '
        Me.MenuItemDelete.Enabled = False
        Me.MenuItemDelete.Text = "Delete"
        '
        'MenuItemProperties
        '
        Me.MenuItemProperties.Enabled = False
        Me.MenuItemProperties.Text = "Properties"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'MenuItemForward
        '
        Me.MenuItemForward.Enabled = False
        Me.MenuItemForward.Text = "Bring Forward"
        '
        'MenuItemBackward
        '
        Me.MenuItemBackward.Enabled = False
        Me.MenuItemBackward.Text = "Send Backward"
        '
        'MenuItemPage
        '
        Me.MenuItemPage.MenuItems.Add(Me.MenuItemAddPage)
        Me.MenuItemPage.MenuItems.Add(Me.MenuItemPageDelete)
        Me.MenuItemPage.MenuItems.Add(Me.MenuItemChangePage)
        Me.MenuItemPage.Text = "Page"
        '
        'MenuItemAddPage
        '
        Me.MenuItemAddPage.Text = "Insert"
        '
        'MenuItemPageDelete
        '
        Me.MenuItemPageDelete.Enabled = False
        Me.MenuItemPageDelete.Text = "Delete"
        '
        'MenuItemChangePage
        '
        Me.MenuItemChangePage.Text = "Go To"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MenuItemHelp
        '
        Me.MenuItemHelp.Text = "Help"
        '
        'MenuItemAbout
        '
        Me.MenuItemAbout.Text = "About"
        '
        'MenuItemExit
        '
        Me.MenuItemExit.Text = "Exit"
        '
        'PageCanvas
        '
        Me.PageCanvas.BackColor = System.Drawing.Color.Gainsboro
        Me.PageCanvas.ContextMenu = Me.ContextMenu1
        Me.PageCanvas.Location = New System.Drawing.Point(4, 4)
        Me.PageCanvas.Name = "PageCanvas"
        Me.PageCanvas.Size = New System.Drawing.Size(100, 100)
        Me.PageCanvas.Visible = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemDelete2)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemProperties2)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItem11)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemBringForward2)
        Me.ContextMenu1.MenuItems.Add(Me.MenuItemSendBackward2)
        '
        'MenuItemDelete2
        '
        Me.MenuItemDelete2.Enabled = False
        Me.MenuItemDelete2.Text = "Delete"
        '
        'MenuItemProperties2
        '
        Me.MenuItemProperties2.Enabled = False
        Me.MenuItemProperties2.Text = "Properties"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "-"
        '
        'MenuItemBringForward2
        '
        Me.MenuItemBringForward2.Enabled = False
        Me.MenuItemBringForward2.Text = "Bring Forward"
        '
        'MenuItemSendBackward2
        '
        Me.MenuItemSendBackward2.Enabled = False
        Me.MenuItemSendBackward2.Text = "Send Backward"
        '
        'AttachmentIcons
        '
        Me.AttachmentIcons.Images.Clear()
        Me.AttachmentIcons.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Icon))
        Me.AttachmentIcons.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Icon))
        Me.AttachmentIcons.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Icon))
        Me.AttachmentIcons.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Icon))
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.PageCanvas)
        Me.KeyPreview = True
        Me.Menu = Me.mainMenu1
        Me.Name = "Main"
        Me.Text = "FluidPDF"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItemAction As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemEdit As System.Windows.Forms.MenuItem
    Friend WithEvents PageCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents AttachmentIcons As System.Windows.Forms.ImageList
    Friend WithEvents MenuItemOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddPage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemNewPDF As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSend As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemProperties As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemForward As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemBackward As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemPageDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemChangePage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemHelp As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemInsert As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddImage As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddText As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddVoiceNote As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddFileAtt As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemDelete2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemProperties2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemBringForward2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSendBackward2 As System.Windows.Forms.MenuItem
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
End Class
