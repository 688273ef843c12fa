Partial Public Class AttDlg

    ''' <summary>
    ''' The chosen icon, 1 to 4 in the order of the icon list (Graph, Push Pin, Paperclip, Tag).
    ''' </summary>
    Public tagIcon As Short = 1

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        IconComboBox.SelectedIndex = 0
    End Sub

    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        tagIcon = IconComboBox.SelectedIndex + 1
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
