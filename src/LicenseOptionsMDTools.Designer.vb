<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseOptionsMDTools
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupLine1 = New CalroVan.GroupLine()
        Me.cboLicenseType = New System.Windows.Forms.ComboBox()
        Me.lblServerID = New System.Windows.Forms.Label()
        Me.txtServerID = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblActivationID = New System.Windows.Forms.Label()
        Me.txtActivationID = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GroupLine1
        '
        Me.GroupLine1.Caption = "License Type"
        Me.GroupLine1.Location = New System.Drawing.Point(12, 9)
        Me.GroupLine1.Name = "GroupLine1"
        Me.GroupLine1.Size = New System.Drawing.Size(356, 19)
        Me.GroupLine1.TabIndex = 0
        '
        'cboLicenseType
        '
        Me.cboLicenseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLicenseType.Location = New System.Drawing.Point(24, 34)
        Me.cboLicenseType.Name = "cboLicenseType"
        Me.cboLicenseType.Size = New System.Drawing.Size(200, 21)
        Me.cboLicenseType.TabIndex = 1
        '
        'lblServerID
        '
        Me.lblServerID.AutoSize = True
        Me.lblServerID.Location = New System.Drawing.Point(24, 70)
        Me.lblServerID.Name = "lblServerID"
        Me.lblServerID.Text = "Server ID:"
        '
        'txtServerID
        '
        Me.txtServerID.Location = New System.Drawing.Point(110, 67)
        Me.txtServerID.Name = "txtServerID"
        Me.txtServerID.Size = New System.Drawing.Size(258, 20)
        Me.txtServerID.TabIndex = 2
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(24, 98)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Text = "Port:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(110, 95)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(80, 20)
        Me.txtPort.TabIndex = 3
        '
        'lblActivationID
        '
        Me.lblActivationID.AutoSize = True
        Me.lblActivationID.Location = New System.Drawing.Point(24, 126)
        Me.lblActivationID.Name = "lblActivationID"
        Me.lblActivationID.Text = "Activation ID:"
        '
        'txtActivationID
        '
        Me.txtActivationID.Location = New System.Drawing.Point(110, 123)
        Me.txtActivationID.Name = "txtActivationID"
        Me.txtActivationID.Size = New System.Drawing.Size(258, 20)
        Me.txtActivationID.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(212, 160)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(293, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'LicenseOptionsMDTools
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(380, 197)
        Me.Controls.Add(Me.GroupLine1)
        Me.Controls.Add(Me.cboLicenseType)
        Me.Controls.Add(Me.lblServerID)
        Me.Controls.Add(Me.txtServerID)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblActivationID)
        Me.Controls.Add(Me.txtActivationID)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseOptionsMDTools"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupLine1 As CalroVan.GroupLine
    Friend WithEvents cboLicenseType As System.Windows.Forms.ComboBox
    Friend WithEvents lblServerID As System.Windows.Forms.Label
    Friend WithEvents txtServerID As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblActivationID As System.Windows.Forms.Label
    Friend WithEvents txtActivationID As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
