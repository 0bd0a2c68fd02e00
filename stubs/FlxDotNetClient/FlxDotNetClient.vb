' Stand-in for the licensing client library FlxDotNetClient, which cannot be had here. It holds
' only what the add-in's licence check calls. Capability requests really go over HTTP to the
' server URI they are given, and fail with that server's answer; no licence ever reaches trusted
' storage, so every acquire fails.
Imports System.IO
Imports System.Net

Public Interface ILicense
    ReadOnly Property IsValid As Boolean
End Interface

Public Interface ICapabilityResponse
End Interface

Public Interface ILicenseManager
    Function Acquire(ByVal featureName As String, ByVal featureVersion As String) As ILicense
End Interface

Public Interface ILicensing
    ReadOnly Property LicenseManager As ILicenseManager
    Function SendCapabilityRequest(ByVal serverUri As String, ByVal featureName As String, ByVal featureVersion As String, ByVal isReturn As Boolean) As ICapabilityResponse
End Interface

Public Class LicensingFactory
    Public Shared Function GetLicensing(ByVal identityData As Byte(), ByVal trustedStoragePath As String) As ILicensing
        Return New Licensing(trustedStoragePath)
    End Function

    Private Class Licensing
        Implements ILicensing, ILicenseManager

        Private ReadOnly storagePath As String

        Public Sub New(ByVal trustedStoragePath As String)
            storagePath = trustedStoragePath
        End Sub

        Public ReadOnly Property LicenseManager As ILicenseManager Implements ILicensing.LicenseManager
            Get
                Return Me
            End Get
        End Property

        ' Licences reach trusted storage only from a processed capability response, and no
        ' server here ever sends one.
        Public Function Acquire(ByVal featureName As String, ByVal featureVersion As String) As ILicense Implements ILicenseManager.Acquire
            Throw New InvalidOperationException(String.Format("No license for feature '{0}' version '{1}' in trusted storage '{2}'.", featureName, featureVersion, storagePath))
        End Function

        Public Function SendCapabilityRequest(ByVal serverUri As String, ByVal featureName As String, ByVal featureVersion As String, ByVal isReturn As Boolean) As ICapabilityResponse Implements ILicensing.SendCapabilityRequest
            Dim operation As String = If(isReturn, "return", "checkout")
            Dim target As New UriBuilder(New Uri(serverUri))
            target.Query = "operation=" & operation & "&feature=" & Uri.EscapeDataString(featureName) & "&version=" & Uri.EscapeDataString(featureVersion)
            Dim request As WebRequest = WebRequest.Create(target.Uri)
            request.Method = "POST"
            request.ContentLength = 0
            Dim status As String
            Dim answer As String
            Try
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    status = CInt(response.StatusCode) & " " & response.StatusDescription
                    answer = New StreamReader(response.GetResponseStream()).ReadToEnd()
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Dim response As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                status = CInt(response.StatusCode) & " " & response.StatusDescription
                answer = New StreamReader(response.GetResponseStream()).ReadToEnd()
            End Try
            ' This stand-in cannot process a capability response, so every answer is a failure.
            Throw New InvalidOperationException(String.Format("Capability request ({0}) to {1} failed: {2} {3}", operation, serverUri, status, answer.Trim()))
        End Function
    End Class
End Class
