' Stand-in for Microsoft.WindowsMobile.Forms.SelectPictureDialog of the Windows Mobile SDK, which
' can't be had here: the device's picture picker hands on to the desktop's OpenFileDialog.
Namespace Microsoft.WindowsMobile.Forms
    ''' <summary>
    ''' lets the user choose a picture file
    ''' </summary>
    Public Class SelectPictureDialog
        Public Property InitialDirectory As String = ""
        Public Property Filter As String = ""
        Public Property FileName As String = ""

        Public Function ShowDialog() As DialogResult
            Using dlg As New OpenFileDialog
                dlg.InitialDirectory = InitialDirectory
                dlg.Filter = Filter
                Dim result As DialogResult = dlg.ShowDialog()
                If result = DialogResult.OK Then FileName = dlg.FileName
                Return result
            End Using
        End Function
    End Class
End Namespace
