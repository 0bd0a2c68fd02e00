''' <summary>
''' The license manager dialog. It changes the shared timer option and model only on a choice;
''' closed any other way, the caller keeps the defaults that ShowLicenseOption set.
''' </summary>
Public Class LicenseManager

    Private Sub LicenseManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Common.AddInLoad Then
            CollapsibleGrpBox1.NetworkName = MDToolsLicenseManagerSettings.Common.LicenseType
        End If
    End Sub

    Private Sub CollapsibleGrpBox1_ContinueEvaluation() Handles CollapsibleGrpBox1.ContinueEvaluation
        ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.Evaluation
        ClsCommonLicensing.oTimerOptions = ClsCommonLicensing.TimerOptions.StopTimer
        Me.Close()
    End Sub

    Private Sub CollapsibleGrpBox1_LabelLinkClick() Handles CollapsibleGrpBox1.LabelLinkClick
        Dim licenseOptions As New LicenseOptionsMDTools
        Common.LicenseManagerShowDialog(Common.oApp, licenseOptions)
        If licenseOptions.DialogResult = DialogResult.OK Then
            Me.Close()
        End If
    End Sub
End Class
