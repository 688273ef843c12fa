''' <summary>
''' lets the user walk the folders and pick one; ".." goes up a folder, choosing a folder goes
''' into it
''' </summary>
Partial Public Class SelectPathDialog
    Private Const UP_ITEM As String = ".."
    Private m_currentDir As String = ""
    ''' <summary>
    ''' list only folders, no files
    ''' </summary>
    Public FoldersOnly As Boolean = False
    ''' <summary>
    ''' the chosen folder, set by Done
    ''' </summary>
    Public SelectedPath As String = ""

    Public Sub SetCurrentDir(ByVal path As String)
        m_currentDir = path
        PathLabel.Text = path
        PathList.Items.Clear()
        If Not IO.Directory.GetParent(path) Is Nothing Then
            PathList.Items.Add(UP_ITEM)
        End If
        For Each folder As String In IO.Directory.GetDirectories(path)
            PathList.Items.Add(IO.Path.GetFileName(folder))
        Next
        If Not FoldersOnly Then
            For Each file As String In IO.Directory.GetFiles(path)
                PathList.Items.Add(IO.Path.GetFileName(file))
            Next
        End If
    End Sub

    ''' <summary>
    ''' the full path of the selected folder, or Nothing when "..", a file or nothing is selected
    ''' </summary>
    Private Function SelectedFolder() As String
        If PathList.SelectedItem Is Nothing OrElse PathList.SelectedItem = UP_ITEM Then Return Nothing
        Dim folder As String = IO.Path.Combine(m_currentDir, PathList.SelectedItem)
        If IO.Directory.Exists(folder) Then Return folder
        Return Nothing
    End Function

    ''' <summary>
    ''' go into the chosen folder, or up for ".."; files are left alone
    ''' </summary>
    Private Sub PathList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PathList.DoubleClick
        Dim folder As String = SelectedFolder()
        If PathList.SelectedItem = UP_ITEM Then
            SetCurrentDir(IO.Directory.GetParent(m_currentDir).FullName)
        ElseIf folder IsNot Nothing Then
            SetCurrentDir(folder)
        End If
    End Sub

    Private Sub SelectPathDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then PathList_DoubleClick(sender, e)
    End Sub

    ''' <summary>
    ''' the selected folder, else the folder being shown
    ''' </summary>
    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        SelectedPath = If(SelectedFolder(), m_currentDir)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
