''' <summary>
''' helpers for the device: memory, numeric input and the device's ID
''' </summary>
Public Class SystemUtility
    ''' <summary>
    ''' free memory below this many bytes is too little to draw pages and save documents
    ''' </summary>
    Private Const MIN_FREE_MEMORY As ULong = 8 * 1024 * 1024

    ''' <summary>
    ''' return true if enough memory is free, else tell the user memory is low
    ''' </summary>
    Public Shared Function isMemoryAvailable() As Boolean
        If My.Computer.Info.AvailablePhysicalMemory >= MIN_FREE_MEMORY Then
            Return True
        End If
        MsgBox("Memory is low. Close other programs and try again.", MsgBoxStyle.Exclamation, "Low Memory")
        Return False
    End Function

    ''' <summary>
    ''' keep the digits and the first decimal point, "8a.5.1" gives "8.51"; what is returned is
    ''' empty or a number
    ''' </summary>
    Public Shared Function ForceNumericString(ByVal s As String) As String
        Dim point As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim result As New Text.StringBuilder
        Dim hasPoint As Boolean = False
        For Each ch As Char In s
            If ch >= "0"c And ch <= "9"c Then
                result.Append(ch)
            ElseIf ch = point And Not hasPoint Then
                result.Append(ch)
                hasPoint = True
            End If
        Next
        If result.ToString() = point Then Return ""
        Return result.ToString()
    End Function

    ''' <summary>
    ''' this machine's ID for the program prog
    ''' </summary>
    Public Function getDeviceID(ByVal prog As String) As String
        Using sha As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
            Dim hash As Byte() = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName & "|" & prog))
            Return BitConverter.ToString(hash).Replace("-", "")
        End Using
    End Function
End Class
