''' <summary>
''' Collects a PDF file name and a destination folder, and closes with OK only when the name passes
''' a character check. Save is enabled only while both text boxes hold text, and Browse fills the
''' folder box from a folder picker.
''' </summary>
Public Class SaveDlg

    Private Sub FileTextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileTextBox.GotFocus
        FileTextBox.SelectAll()
    End Sub

    ''' <summary>
    ''' One handler serves both boxes, so editing either one re-evaluates whether Save is available.
    ''' </summary>
    Private Sub FileTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileTextBox.TextChanged, FolderTextBox.TextChanged
        If FileTextBox.Text.Length > 0 And FolderTextBox.Text.Length > 0 Then
            MenuItemSave.Enabled = True
        Else
            MenuItemSave.Enabled = False
        End If
    End Sub

    Private Sub MenuItemSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSave.Click
        ' Trimming comes first so that "report.pdf " gets no second extension; the
        ' case-insensitive check also keeps "A.PDF" as it is.
        FileTextBox.Text = FileTextBox.Text.Trim
        If Not FileTextBox.Text.ToLower.EndsWith(".pdf") Then
            FileTextBox.Text = FileTextBox.Text & ".pdf"
        End If
        ' On failure the dialog stays open, showing the trimmed name with its added extension.
        If FileTextBox.Text.IndexOfAny("\/"":<>|?*".ToCharArray) <> -1 Then
            MsgBox("File name or path cannot contain the following characters: \""/:<>|?*", MsgBoxStyle.Exclamation, "Invalid File Name or Path")

        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MenuItemBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemBrowse.Click
        Dim sDlg As New REFluidPDFBuilder.SelectPathDialog
        sDlg.FoldersOnly = True
        sDlg.Text = "Select Folder"
        sDlg.SetCurrentDir(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        If sDlg.ShowDialog() = DialogResult.OK Then
            ' Setting the folder raises TextChanged, which updates whether Save is enabled.
            FolderTextBox.Text = sDlg.SelectedPath
        End If
    End Sub

    Private Sub FolderTextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderTextBox.GotFocus
        FolderTextBox.SelectAll()
    End Sub

End Class
