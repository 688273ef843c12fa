' Stand-in for Microsoft.WindowsCE.Forms.InputPanel of the Windows Mobile SDK, which can't be
' had here: the device's soft keyboard has nothing to show on a desktop.
Namespace Microsoft.WindowsCE.Forms
    ''' <summary>
    ''' the soft input panel; Enabled shows or hides it on the device
    ''' </summary>
    Public Class InputPanel
        Inherits System.ComponentModel.Component
        Public Property Enabled As Boolean
    End Class
End Namespace
