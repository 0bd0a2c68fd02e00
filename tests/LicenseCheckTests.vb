Imports Model = CalroVan.ClsCommonLicensing.ClientLicensingModel
Imports Settings = MDToolsLicenseManagerSettings.Common

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The add-in's load and command-run checks, as the add-in calls them.</summary>
Public Class LicenseCheckTests
    Friend Shared Function NewCheck(ByVal licenseType As String, Optional ByVal serverID As String = "localhost") As MDToolsLicenseCheck
        Settings.LicenseType = licenseType
        Settings.ServerID = serverID
        Settings.PortNumber = "7070"
        Settings.DesiredFeatureName = "Demo"
        Settings.DesiredFeatureVersion = "1.0"
        Common.acquiredLicense = Nothing
        Common.licensing = Nothing
        Return New MDToolsLicenseCheck
    End Function

    <Fact>
    Public Sub LoadChecksRefuseAndHandBackTheModel()
        Dim check As MDToolsLicenseCheck = NewCheck("Network, Local")
        Dim model As Model
        Assert.False(check.CheckIfLicenseIsBorrowed(model))
        Assert.Equal(Model.NetworkLocal, model)
        Assert.False(check.CheckLicense(model))
        Assert.Equal(Model.NetworkLocal, model)
        Assert.False(check.CheckIfLicenseIsAlreadyExists(model))
        Assert.Equal(Model.NetworkLocal, model)
        ' The checks keep the licensing object they made, for later calls to use.
        Assert.NotNull(Common.licensing)
    End Sub

    <Fact>
    Public Sub EvaluationChecksRefuseWithoutLicensing()
        ' With no licence type and an empty server everything is expected to fall back to
        ' Evaluation, where no licensing object is made.
        Dim check As MDToolsLicenseCheck = NewCheck(Nothing, "")
        Dim model As Model
        Assert.False(check.CheckIfLicenseIsBorrowed(model))
        Assert.False(check.CheckLicense(model))
        Assert.False(check.CheckIfLicenseIsAlreadyExists(model))
        Assert.Equal(Model.Evaluation, model)
        Assert.Null(Common.licensing)
        Assert.False(check.ReturnLicnese(model))
    End Sub

    <Fact>
    Public Sub CommandRunAcquiresThroughTheKeptLicensingAndIsRefused()
        Dim check As MDToolsLicenseCheck = NewCheck("Network, Local")
        ' Nothing discards the ByRef model; the call leaves a licensing object that the
        ' command-run check is expected to reuse.
        check.CheckIfLicenseIsAlreadyExists(Nothing)
        Assert.False(check.CheckLicenseOnCommandRun())
        ' A refused acquire keeps no licence.
        Assert.Null(Common.acquiredLicense)
    End Sub

    <Fact>
    Public Sub ReturnAfterACheckIsRefused()
        ' Lower-case text still maps to the local network model.
        Dim check As MDToolsLicenseCheck = NewCheck("network, local")
        Dim model As Model
        check.CheckLicense(model)
        Assert.False(check.ReturnLicnese(model))
        Assert.Equal(Model.NetworkLocal, model)
    End Sub

    <Fact>
    Public Sub NewFallsBackForEmptyServerListedHostAndTypeZero()
        ' The saved instance ID is the expected fallback server; it is cleared at the end so other
        ' tests don't see it.
        CalroVan.My.MySettings.Default.LicenseInstanceID = "instance-7"
        ' "0" is expected to become Evaluation, and the empty server the instance ID.
        NewCheck("0", "")
        Assert.Equal("instance-7", Settings.ServerID)
        Assert.Equal("Evaluation", Settings.LicenseType)
        ' This padded host name is expected to be replaced by the instance ID too, while the type
        ' text stays as given.
        NewCheck("Stand-Alone", " DEV-HOST.example ")
        Assert.Equal("instance-7", Settings.ServerID)
        Assert.Equal("Stand-Alone", Settings.LicenseType)
        ' Any other server ID is kept.
        NewCheck("Stand-Alone", "server-2")
        Assert.Equal("server-2", Settings.ServerID)
        CalroVan.My.MySettings.Default.LicenseInstanceID = ""
    End Sub

    <Fact>
    Public Sub TypeMappingIgnoresCaseAndUnknownTextIsEvaluation()
        Dim model As Model
        NewCheck("NETWORK, CLOUD").CheckIfLicenseIsBorrowed(model)
        Assert.Equal(Model.NetworkCloud, model)
        NewCheck("stand-alone").CheckIfLicenseIsBorrowed(model)
        Assert.Equal(Model.StandAlone, model)
        ' Without the comma the text matches no model and is expected to give Evaluation.
        NewCheck("Network Cloud").CheckIfLicenseIsBorrowed(model)
        Assert.Equal(Model.Evaluation, model)
    End Sub
End Class
