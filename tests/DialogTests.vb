Imports Model = CalroVan.ClsCommonLicensing.ClientLicensingModel
Imports Timers = CalroVan.ClsCommonLicensing.TimerOptions
Imports Settings = MDToolsLicenseManagerSettings.Common

''' <summary>The license manager and options dialogs, opened as the add-in opens them.</summary>
Public Class DialogTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test has its own host window, disposed
    ''' afterwards.
    ''' </summary>
    Private ReadOnly host As New HostWindow
    ''' <summary>
    ''' Passed ByRef to ShowLicenseOption; each test starts with both at the enum's default value.
    ''' </summary>
    Private timerOption As Timers
    Private model As Model

    Public Sub New()
        ' Shown so its handle exists and it can own the dialogs.
        host.Window.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the shared host reference so later tests don't use this disposed window.
        Common.oApp = Nothing
        host.Window.Dispose()
    End Sub

    ''' <summary>
    ''' Matchers handed to WhenShown to pick out the manager or the options dialog among the open
    ''' forms.
    ''' </summary>
    Private Function Manager(ByVal f As Form) As Boolean
        Return TypeOf f Is LicenseManager
    End Function

    Private Function Options(ByVal f As Form) As Boolean
        Return TypeOf f Is LicenseOptionsMDTools
    End Function

    <Fact>
    Public Sub AtAddInLoadContinueGivesEvaluationOverTheHostWindow()
        Dim check As MDToolsLicenseCheck = LicenseCheckTests.NewCheck("Network, Local")
        check.Application = host
        Dim header As String = Nothing, owner As Form = Nothing, continueShown As Boolean
        ' Registered before the blocking ShowLicenseOption call; the action runs inside the
        ' dialog's modal loop.
        WhenShown(AddressOf Manager,
            Sub(f)
                Dim box As CollapsibleGrpBox = CType(f, LicenseManager).CollapsibleGrpBox1
                header = box.lblLicenseHeader.Text
                continueShown = box.BtnContinue.Visible
                owner = f.Owner
                ' Expected to raise ContinueEvaluation, whose handler writes Evaluation and
                ' StopTimer and closes the manager.
                box.BtnContinue.PerformClick()
            End Sub)
        ' True is the load-time path, where the evaluation header and the continue button are
        ' expected.
        check.ShowLicenseOption(timerOption, model, True)
        Assert.Equal("Could not find a license. Use MDTools in evaluation mode.", header)
        Assert.True(continueShown)
        ' The manager is expected to be owned by the host window, reached through the handle
        ' MainFrameHWND gives.
        Assert.Same(host.Window, owner)
        Assert.Equal(Timers.StopTimer, timerOption)
        Assert.Equal(Model.Evaluation, model)
    End Sub

    <Fact>
    Public Sub ClosingTheManagerChangesNothing()
        Dim check As MDToolsLicenseCheck = LicenseCheckTests.NewCheck("Network, Local")
        ' A leftover RestartTimer shows that the DoNothing expected below comes from
        ' ShowLicenseOption resetting the option, not from a stale shared value.
        ClsCommonLicensing.oTimerOptions = Timers.RestartTimer
        WhenShown(AddressOf Manager, Sub(f) f.Close())
        check.ShowLicenseOption(timerOption, model, True)
        Assert.Equal(Timers.DoNothing, timerOption)
        Assert.Equal(Model.Evaluation, model)
    End Sub

    <Fact>
    Public Sub ChangeLicenseTypeToCloudRestartsTheTimerAndTheNextCheckUsesTheServer()
        Dim check As MDToolsLicenseCheck = LicenseCheckTests.NewCheck("Network, Local")
        ' continueShown and portEnabled start True so that the False assertions prove the values
        ' were actually read.
        Dim strip As String = Nothing, continueShown As Boolean = True, shownType As String = Nothing, shownServer As String = Nothing, portEnabled As Boolean = True
        WhenShown(AddressOf Manager,
            Sub(f)
                Dim box As CollapsibleGrpBox = CType(f, LicenseManager).CollapsibleGrpBox1
                strip = box.LblLicenseType.Text
                continueShown = box.BtnContinue.Visible
                ' Registered from inside the manager before the link click, because that click
                ' opens the options dialog modally and blocks.
                WhenShown(AddressOf Options,
                    Sub(o)
                        Dim dialog As LicenseOptionsMDTools = CType(o, LicenseOptionsMDTools)
                        shownType = dialog.cboLicenseType.Text
                        shownServer = dialog.txtServerID.Text
                        ' Raises SelectedIndexChanged, which disables the port box for the cloud
                        ' model.
                        dialog.cboLicenseType.SelectedItem = "Network, Cloud"
                        portEnabled = dialog.txtPort.Enabled
                        dialog.txtServerID.Text = "instance-42"
                        dialog.btnOK.PerformClick()
                    End Sub)
                ' OnLinkClicked is protected; raising it with the first link is expected to reach
                ' the manager's LabelLinkClick handler, which opens the options dialog and closes
                ' the manager after OK.
                GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box.lblLinkChangeLicense, {New LinkLabelLinkClickedEventArgs(box.lblLinkChangeLicense.Links(0))})
            End Sub)
        ' False is the path after load: the strip is expected to show the current type and to hide
        ' the continue button.
        check.ShowLicenseOption(timerOption, model, False)
        Assert.Equal("Network, Local", strip)
        Assert.False(continueShown)
        Assert.Equal("Network, Local", shownType)
        Assert.Equal("localhost", shownServer)
        Assert.False(portEnabled)
        ' OK wrote RestartTimer, the cloud model and the combo text into the shared state.
        Assert.Equal(Timers.RestartTimer, timerOption)
        Assert.Equal(Model.NetworkCloud, model)
        Assert.Equal("Network, Cloud", Settings.LicenseType)
        ' Built without NewCheck, so it reads the settings exactly as OK left them.
        Dim nextCheck As New MDToolsLicenseCheck
        nextCheck.CheckIfLicenseIsBorrowed(model)
        Assert.Equal(Model.NetworkCloud, model)
        ' A server ID that is neither empty nor the listed host is expected to survive the new
        ' check's construction.
        Assert.Equal("instance-42", Settings.ServerID)
    End Sub

    <Fact>
    Public Sub StandAloneActivationIsRefusedAndTheOptionsStayOpen()
        ' No check is created here, so the settings are set directly; the caption identifies the
        ' message box.
        Settings.LicenseType = "Network, Local"
        Settings.ServerID = "localhost"
        Settings.MsgBoxCaption = "MDTools test"
        Dim caption As String = Nothing, stillOpen As Boolean
        WhenShown(AddressOf Options,
            Sub(o)
                Dim dialog As LicenseOptionsMDTools = CType(o, LicenseOptionsMDTools)
                dialog.cboLicenseType.SelectedItem = "Stand-Alone"
                dialog.txtActivationID.Text = "ACT-1"
                ' Matches the next form that is neither this dialog nor the host window, which the
                ' test takes to be the validation message box.
                WhenShown(Function(f) Not Options(f) AndAlso f IsNot host.Window,
                    Sub(box)
                        caption = box.Text
                        box.Close()
                    End Sub)
                ' The refusal's message box opens modally; the inner timer closes it, so
                ' PerformClick returns.
                dialog.btnOK.PerformClick()
                ' Still visible because btnOK_Click left before setting DialogResult.
                stillOpen = dialog.Visible
                dialog.btnCancel.PerformClick()
            End Sub)
        Dim dialogShown As New LicenseOptionsMDTools
        ' Opened with no owner, the same way LicenseManager opens it; the call returns once Cancel
        ' closes the dialog.
        Common.LicenseManagerShowDialog(Nothing, dialogShown)
        Assert.Equal("MDTools test", caption)
        Assert.True(stillOpen)
        Assert.Equal(DialogResult.Cancel, dialogShown.DialogResult)
        ' The refused OK and the Cancel left the licence type as it was set above.
        Assert.Equal("Network, Local", Settings.LicenseType)
    End Sub
End Class
