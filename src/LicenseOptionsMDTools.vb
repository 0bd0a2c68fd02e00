''' <summary>
''' The license options dialog. OK writes the chosen model, server ID and port into the shared
''' settings; Cancel changes nothing. The list holds the models in ClientLicensingModel's order.
''' </summary>
Public Class LicenseOptionsMDTools

    Private Sub LicenseOptionsMDTools_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The handlers below cast SelectedIndex straight to ClientLicensingModel, so this array's
        ' order decides which model each entry stands for.
        cboLicenseType.Items.AddRange(New Object() {Common.NetworkCloud, Common.NetworkLocal, Common.StandAlone})
        ' The stored text must equal an item exactly to select it; otherwise SelectedIndex stays
        ' -1 and the next line falls back to the first entry, which also raises
        ' SelectedIndexChanged and sets the boxes' enabled state.
        cboLicenseType.SelectedItem = MDToolsLicenseManagerSettings.Common.LicenseType
        If cboLicenseType.SelectedIndex < 0 Then cboLicenseType.SelectedIndex = 0
        txtServerID.Text = MDToolsLicenseManagerSettings.Common.ServerID
        txtPort.Text = MDToolsLicenseManagerSettings.Common.PortNumber
    End Sub

    Private Sub cboLicenseType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLicenseType.SelectedIndexChanged
        ' Only the local network model takes a port and only stand-alone takes an activation ID,
        ' so choosing the cloud entry disables both boxes.
        txtPort.Enabled = cboLicenseType.SelectedIndex = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
        txtActivationID.Enabled = cboLicenseType.SelectedIndex = ClsCommonLicensing.ClientLicensingModel.StandAlone
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim model As ClsCommonLicensing.ClientLicensingModel = cboLicenseType.SelectedIndex
        If model = ClsCommonLicensing.ClientLicensingModel.StandAlone Then
            Dim errorMsg As String = Nothing
            ' A failed validation shows the reason and exits before any setting is written or
            ' DialogResult is set, so the dialog stays open.
            If Not Common.ValidateEntitlementLicenseType(txtActivationID.Text, model, errorMsg) Then
                MsgBox(errorMsg, MsgBoxStyle.Exclamation, MDToolsLicenseManagerSettings.Common.MsgBoxCaption)
                Exit Sub
            End If
        End If
        MDToolsLicenseManagerSettings.Common.LicenseType = cboLicenseType.Text
        MDToolsLicenseManagerSettings.Common.ServerID = txtServerID.Text
        MDToolsLicenseManagerSettings.Common.PortNumber = txtPort.Text
        ClsCommonLicensing.oLicenseType = model
        ClsCommonLicensing.oTimerOptions = ClsCommonLicensing.TimerOptions.RestartTimer
        ' Setting DialogResult closes the modal dialog; LicenseManager closes itself only when it
        ' sees OK.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
