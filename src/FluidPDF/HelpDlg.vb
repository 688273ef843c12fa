Partial Public Class HelpDlg

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The help text is fixed. It has one paragraph for each menu and a last one on touch
        ' editing, and doubled line breaks put a blank line between paragraphs.
        HelpTextBox.Text = "File: start a new document, save it as a PDF, send it by mail, or set the options." & vbCrLf & vbCrLf & _
            "Page: insert a page, delete the page shown, or go to another page." & vbCrLf & vbCrLf & _
            "Insert: put an image, text, a voice note or an attachment on the page." & vbCrLf & vbCrLf & _
            "Edit: delete the selected item, change a text's properties, or bring it forward or send it backward." & vbCrLf & vbCrLf & _
            "Tap an item to select it and drag it to move it. Drag the round handle to rotate it, the corner handle to scale an image, and the side handles to stretch it."
    End Sub

    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        ' Done always closes with OK. Main's Help handler shows the dialog without checking its
        ' result.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub
End Class
