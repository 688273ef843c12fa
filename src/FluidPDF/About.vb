Partial Public Class About

    ''' <summary>
    ''' Set by SetOptions. Done writes the entered key into it and saves it, so SetOptions must be
    ''' called before the dialog is shown.
    ''' </summary>
    Private m_options As Options

    Public Sub SetOptions(ByRef op As Options)
        m_options = op
        Me.SiteLabel.Text = "Register at " & My.Resources.RegSite
        Me.KeyTextBox.Text = op.registrationKey
    End Sub

    ''' <summary>
    ''' The key is stored in the options and saved; Main checks it afterwards.
    ''' </summary>
    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        ' Spaces around the key are trimmed before it is stored and saved.
        m_options.registrationKey = Me.KeyTextBox.Text.Trim
        m_options.Save()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        ' Cancel stores and saves nothing, and the typed key is discarded.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
