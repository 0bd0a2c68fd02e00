' The example: does the add-in's part for the licence check. CadHost is a plain stand-in for the CAD
' program, which is not rebuilt here.
Imports Settings = MDToolsLicenseManagerSettings.Common

''' <summary>
''' A plain stand-in for the CAD program, which is not rebuilt here: it only has the main window
''' whose handle the licence check asks for.
''' </summary>
Public Class CadHost
    Public ReadOnly MainWindow As New Form With {.Text = "CAD host stand-in"}

    Public ReadOnly Property MainFrameHWND As Long
        Get
            Return MainWindow.Handle.ToInt64()
        End Get
    End Property
End Class

''' <summary>
''' Does the add-in's part: sets the shared settings, runs the load-time checks, shows the
''' license manager when none gives a licence, then runs the command-run check, the return and
''' the sync check.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        If args.Length < 5 Then
            Console.WriteLine("Usage: Example.exe LICENSE_TYPE SERVER_ID PORT FEATURE VERSION")
            Return
        End If
        Settings.LicenseType = args(0)
        Settings.ServerID = args(1)
        Settings.PortNumber = args(2)
        Settings.DesiredFeatureName = args(3)
        Settings.DesiredFeatureVersion = args(4)

        Dim host As New CadHost
        host.MainWindow.Show()
        Dim check As New MDToolsLicenseCheck
        check.Application = host

        Dim model As ClsCommonLicensing.ClientLicensingModel
        Dim licensed As Boolean = check.CheckIfLicenseIsBorrowed(model)
        Console.WriteLine("CheckIfLicenseIsBorrowed: {0} ({1})", licensed, model)
        If Not licensed Then
            licensed = check.CheckLicense(model)
            Console.WriteLine("CheckLicense: {0} ({1})", licensed, model)
        End If
        If Not licensed Then
            licensed = check.CheckIfLicenseIsAlreadyExists(model)
            Console.WriteLine("CheckIfLicenseIsAlreadyExists: {0} ({1})", licensed, model)
        End If
        If Not licensed Then
            Dim timerOption As ClsCommonLicensing.TimerOptions
            check.ShowLicenseOption(timerOption, model, True)
            Console.WriteLine("ShowLicenseOption: {0} ({1})", timerOption, model)
        End If

        Console.WriteLine("CheckLicenseOnCommandRun: {0}", check.CheckLicenseOnCommandRun())
        Console.WriteLine("ReturnLicnese: {0} ({1})", check.ReturnLicnese(model), model)
        Dim syncMessage As String = Nothing
        Dim synced As Boolean = New cSynchronization(Settings.ServerID, Settings.PortNumber).IsSyncDoneInValidInterval(syncMessage)
        Console.WriteLine("IsSyncDoneInValidInterval: {0} ({1})", synced, syncMessage)
    End Sub
End Module
