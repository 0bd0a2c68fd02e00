Imports FlxDotNetClient

''' <summary>
''' Runs the licence check's requests through the licensing client. No member throws to its
''' caller: a failure gives False or Nothing, with infoMessage saying why.
''' </summary>
Public Class cCloudLicensingFuntions
    Private ReadOnly serverID As String

    Public Sub New(ByVal _serverID As String)
        serverID = _serverID
    End Sub

    ''' <summary>
    ''' A licensing object for the current model's trusted storage, or Nothing where none can be
    ''' made (Evaluation has no trusted storage).
    ''' </summary>
    Public Function GetNewLicensing() As ILicensing
        Try
            Return LicensingFactory.GetLicensing(Common.GetClientIdentityData(), Common.TrustedStorageFilesPath())
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function AcquireLicense(ByVal featureName As String, ByVal featureVersion As String, ByVal licensing As ILicensing, ByRef infoMessage As String) As ILicense
        Try
            infoMessage = String.Format(Common.attemptingAcquire, featureName, featureVersion)
            Dim license As ILicense = licensing.LicenseManager.Acquire(featureName, featureVersion)
            infoMessage = String.Format(Common.licenseAcquired, featureName, featureVersion)
            Return license
        Catch ex As Exception
            infoMessage = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A borrowed licence is one already in trusted storage, so no server is asked.
    ''' </summary>
    Public Function IsLicenseBorrowed(ByVal featureName As String, ByVal featureVersion As String, ByRef license As ILicense) As Boolean
        Dim infoMessage As String = Nothing
        license = AcquireLicense(featureName, featureVersion, GetNewLicensing(), infoMessage)
        Return license IsNot Nothing
    End Function

    Public Function AcivateOnlineAndCheckOut(ByVal featureName As String, ByVal featureVersion As String, ByRef infoMessage As String, ByRef license As ILicense) As Boolean
        Try
            Common.licensing = GetNewLicensing()
            Common.ResponseM = Common.licensing.SendCapabilityRequest(Common.GetURIofServer(serverID, Common.ServerPort), featureName, featureVersion, False)
            license = AcquireLicense(featureName, featureVersion, Common.licensing, infoMessage)
            Return license IsNot Nothing
        Catch ex As Exception
            infoMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the feature's licence. Only with returnOnline is the return sent to the server at
    ''' uri; otherwise nothing is returned and the result is False.
    ''' </summary>
    Public Function CheckIn(ByVal uri As String, ByVal licensing As ILicensing, ByVal featureName As String, ByVal featureVersion As String, ByVal license As ILicense, ByRef infoMessage As String, ByVal returnOnline As Boolean) As Boolean
        Try
            infoMessage = String.Format(Common.attemptingReturn, featureName, featureVersion)
            If Not returnOnline Then Return False
            licensing.SendCapabilityRequest(uri, featureName, featureVersion, True)
            infoMessage = String.Format(Common.licenseReturned, featureName, featureVersion)
            Return True
        Catch ex As Exception
            infoMessage = ex.Message
            Return False
        End Try
    End Function
End Class
