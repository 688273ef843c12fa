Partial Public Class OptionsDlg

    ''' <summary>
    ''' This is the caller's Options object, set by SetOptions. Done writes edits straight into it,
    ''' so SetOptions must run before Done is clicked.
    ''' </summary>
    Private m_options As Options

    ''' <summary>
    ''' Copies the current values into the controls, with the Short values converted implicitly to
    ''' text.
    ''' </summary>
    Public Sub SetOptions(ByRef op As Options)
        m_options = op
        Me.ImageWidthTextBox.Text = op.initialImageWidth
        Me.EncryptKeyTextBox.Text = op.encryptionKey
        Me.dpiComboBox.Text = op.imageDpi
        Me.MetricCheckBox.Checked = op.useMetricUnits
    End Sub

    Private Sub MenuItemDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDone.Click
        m_options.encryptionKey = Me.EncryptKeyTextBox.Text
        ' Val parses the leading number of the text, so dpi text "150dpi" gives 150. Non-numeric
        ' or empty text gives 0, which the clamps below raise to the minimum.
        m_options.initialImageWidth = Val(Me.ImageWidthTextBox.Text)
        m_options.imageDpi = Val(Me.dpiComboBox.Text)
        m_options.useMetricUnits = Me.MetricCheckBox.Checked
        ' Clamping happens after assignment, so out-of-range entries are corrected in the shared
        ' object rather than rejected.
        If m_options.initialImageWidth > ImageWidthTextBox.Maximum Then m_options.initialImageWidth = ImageWidthTextBox.Maximum
        If m_options.initialImageWidth < ImageWidthTextBox.Minimum Then m_options.initialImageWidth = ImageWidthTextBox.Minimum
        If m_options.imageDpi > 300 Then m_options.imageDpi = 300
        If m_options.imageDpi < 72 Then m_options.imageDpi = 72
        ' Without the save box checked, the changes live only in memory for as long as this
        ' Options object does.
        If Me.SaveCheckBox.Checked Then
            m_options.Save()
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub EncryptKeyTextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncryptKeyTextBox.GotFocus
        ' Selecting all lets a typed key replace the old one at once.
        Me.EncryptKeyTextBox.SelectAll()
    End Sub

    Private Sub OptionsDlg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' While the width box has focus, Left and Right step it by its Increment. Left steps only
        ' when the value exceeds Increment, so with Increment 5 a value of 5 stays 5.
        If e.KeyCode() = Windows.Forms.Keys.Left AndAlso ImageWidthTextBox.Focused Then
            Dim newVal As Short
            newVal = Val(ImageWidthTextBox.Text)
            If newVal > ImageWidthTextBox.Increment Then
                newVal = newVal - ImageWidthTextBox.Increment
                ImageWidthTextBox.Text = newVal
            End If
        End If
        If e.KeyCode() = Windows.Forms.Keys.Right AndAlso ImageWidthTextBox.Focused Then
            Dim newVal As Short
            newVal = Val(ImageWidthTextBox.Text)
            ' Right steps only while the value is below Maximum, so it can pass Maximum by up to
            ' one Increment until Done clamps it.
            If newVal < ImageWidthTextBox.Maximum Then
                newVal = newVal + ImageWidthTextBox.Increment
                ImageWidthTextBox.Text = newVal
            End If
        End If
    End Sub
End Class
