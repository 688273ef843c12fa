' Stand-in for Microsoft.WindowsMobile.PocketOutlook of the Windows Mobile SDK, which can't be had
' here: the device's mail compose screen is a plain window that lists the message's attachments.
' Nothing is sent.
Namespace Microsoft.WindowsMobile.PocketOutlook
    ''' <summary>
    ''' a file attached to a message
    ''' </summary>
    Public Class Attachment
        Public ReadOnly FileName As String

        Public Sub New(ByVal fileName As String)
            Me.FileName = fileName
        End Sub
    End Class

    ''' <summary>
    ''' a mail message
    ''' </summary>
    Public Class EmailMessage
        Public ReadOnly Attachments As New List(Of Attachment)
    End Class

    ''' <summary>
    ''' the device's messaging program
    ''' </summary>
    Public Class MessagingApplication
        ''' <summary>
        ''' opens the compose screen for the message and returns at once
        ''' </summary>
        Public Shared Sub DisplayComposeForm(ByVal message As EmailMessage)
            Dim compose As New Form
            compose.Text = "New Message"
            Dim attachments As New ListBox
            attachments.Dock = DockStyle.Fill
            For Each att As Attachment In message.Attachments
                attachments.Items.Add(att.FileName)
            Next
            compose.Controls.Add(attachments)
            compose.Show()
        End Sub
    End Class
End Namespace
