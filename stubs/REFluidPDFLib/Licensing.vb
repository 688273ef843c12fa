' Stand-in for the maker's licence check in REFluidPDFLib, which can't be had here.
' No key is made for it: every key is refused.

''' <summary>
''' checks a registration key against a device
''' </summary>
Public Class LicMgr
    Public Function IsLicenseValid(ByVal deviceID As String, ByVal key As String) As Boolean
        Return False
    End Function
End Class
