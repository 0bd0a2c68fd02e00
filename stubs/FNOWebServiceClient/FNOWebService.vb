' Stand-in for the licensing back office's web service client, which cannot be had here. It
' refuses every activation ID: each call returns Nothing and says why in ErrorMsg.
Public Class FNOWebService
    Public Function GetExpiryDate(ByVal ActivationID As String, ByRef ErrorMsg As String, ByVal Flag As Boolean) As String
        Return Refuse(ActivationID, ErrorMsg)
    End Function

    Public Function GetLicenseType(ByVal ActivationID As String, ByRef ErrorMsg As String, ByVal Flag As Boolean) As String
        Return Refuse(ActivationID, ErrorMsg)
    End Function

    Private Function Refuse(ByVal ActivationID As String, ByRef ErrorMsg As String) As String
        ErrorMsg = String.Format("Activation ID '{0}' was refused by the licensing back office.", ActivationID)
        Return Nothing
    End Function
End Class
