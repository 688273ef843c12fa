Partial Public Class ViewPagesDlg

    ''' <summary>
    ''' Shows one thumbnail for each file, in page order.
    ''' </summary>
    Public Sub setPageImages(ByVal images As ArrayList)
        PagesList.Items.Clear()
        PageImageList.Images.Clear()
        For i As Integer = 0 To images.Count - 1
            ' Read through a stream so the thumbnail file is not held open.
            PageImageList.Images.Add(Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(images(i)))))
            PagesList.Items.Add("Page " & (i + 1).ToString, i)
        Next
    End Sub

    ''' <summary>
    ''' OK only with a page chosen.
    ''' </summary>
    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click, PagesList.ItemActivate
        If PagesList.SelectedIndices.Count = 0 Then Return
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
