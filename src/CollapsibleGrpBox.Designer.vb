<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.ComponentModel.Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design", GetType(System.ComponentModel.Design.IDesigner))> _
Partial Class CollapsibleGrpBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CollapsibleGrpBox))
        Me.lblNetworkType = New System.Windows.Forms.Label()
        Me.PanelHeader = New System.Windows.Forms.Panel()
        Me.lblLicenseHeader = New System.Windows.Forms.Label()
        Me.BtnContinue = New System.Windows.Forms.Button()
        Me.PanelLblLicenseType = New System.Windows.Forms.Panel()
        Me.LblExpandIcon = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LblLicenseType = New System.Windows.Forms.Label()
        Me.lblLinkChangeLicense = New System.Windows.Forms.LinkLabel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.PanelControls = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelHeader.SuspendLayout()
        Me.PanelLblLicenseType.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNetworkType
        '
        Me.lblNetworkType.AutoSize = True
        Me.lblNetworkType.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.lblNetworkType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetworkType.Location = New System.Drawing.Point(89, 33)
        Me.lblNetworkType.Name = "lblNetworkType"
        Me.lblNetworkType.Size = New System.Drawing.Size(0, 15)
        Me.lblNetworkType.TabIndex = 7
        '
        'PanelHeader
        '
        Me.PanelHeader.BackColor = System.Drawing.SystemColors.Control
        Me.PanelHeader.Controls.Add(Me.lblLicenseHeader)
        Me.PanelHeader.Controls.Add(Me.BtnContinue)
        Me.PanelHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelHeader.Location = New System.Drawing.Point(0, 0)
        Me.PanelHeader.Name = "PanelHeader"
        Me.PanelHeader.Size = New System.Drawing.Size(488, 30)
        Me.PanelHeader.TabIndex = 8
        '
        'lblLicenseHeader
        '
        Me.lblLicenseHeader.AutoSize = True
        Me.lblLicenseHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseHeader.Location = New System.Drawing.Point(3, 7)
        Me.lblLicenseHeader.Name = "lblLicenseHeader"
        Me.lblLicenseHeader.Size = New System.Drawing.Size(138, 15)
        Me.lblLicenseHeader.TabIndex = 10
        Me.lblLicenseHeader.Text = "License currently in use:"
        Me.lblLicenseHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnContinue
        '
        Me.BtnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnContinue.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnContinue.Location = New System.Drawing.Point(357, 3)
        Me.BtnContinue.Name = "BtnContinue"
        Me.BtnContinue.Size = New System.Drawing.Size(122, 25)
        Me.BtnContinue.TabIndex = 11
        Me.BtnContinue.Text = "Continue"
        Me.BtnContinue.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BtnContinue.UseVisualStyleBackColor = False
        Me.BtnContinue.Visible = False
        '
        'PanelLblLicenseType
        '
        Me.PanelLblLicenseType.BackColor = System.Drawing.Color.White
        Me.PanelLblLicenseType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelLblLicenseType.Controls.Add(Me.LblExpandIcon)
        Me.PanelLblLicenseType.Controls.Add(Me.LblLicenseType)
        Me.PanelLblLicenseType.Controls.Add(Me.lblLinkChangeLicense)
        Me.PanelLblLicenseType.Controls.Add(Me.lblHeader)
        Me.PanelLblLicenseType.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelLblLicenseType.Location = New System.Drawing.Point(0, 30)
        Me.PanelLblLicenseType.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelLblLicenseType.Name = "PanelLblLicenseType"
        Me.PanelLblLicenseType.Size = New System.Drawing.Size(488, 50)
        Me.PanelLblLicenseType.TabIndex = 9
        '
        'LblExpandIcon
        '
        Me.LblExpandIcon.BackColor = System.Drawing.Color.Transparent
        Me.LblExpandIcon.ImageKey = "expand.ico"
        Me.LblExpandIcon.ImageList = Me.ImageList1
        Me.LblExpandIcon.Location = New System.Drawing.Point(4, 13)
        Me.LblExpandIcon.Name = "LblExpandIcon"
        Me.LblExpandIcon.Size = New System.Drawing.Size(26, 23)
        Me.LblExpandIcon.TabIndex = 12
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "up.ico")
        Me.ImageList1.Images.SetKeyName(1, "down.ico")
        Me.ImageList1.Images.SetKeyName(2, "collapse.ico")
        Me.ImageList1.Images.SetKeyName(3, "expand.ico")
        '
        'LblLicenseType
        '
        Me.LblLicenseType.AutoSize = True
        Me.LblLicenseType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLicenseType.Location = New System.Drawing.Point(121, 16)
        Me.LblLicenseType.Name = "LblLicenseType"
        Me.LblLicenseType.Size = New System.Drawing.Size(90, 15)
        Me.LblLicenseType.TabIndex = 10
        Me.LblLicenseType.Text = "Network, Cloud"
        '
        'lblLinkChangeLicense
        '
        Me.lblLinkChangeLicense.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLinkChangeLicense.BackColor = System.Drawing.Color.Transparent
        Me.lblLinkChangeLicense.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinkChangeLicense.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lblLinkChangeLicense.Location = New System.Drawing.Point(353, 18)
        Me.lblLinkChangeLicense.Name = "lblLinkChangeLicense"
        Me.lblLinkChangeLicense.Size = New System.Drawing.Size(125, 17)
        Me.lblLinkChangeLicense.TabIndex = 9
        Me.lblLinkChangeLicense.TabStop = True
        Me.lblLinkChangeLicense.Text = "Change License Type"
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.White
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(32, 16)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(92, 15)
        Me.lblHeader.TabIndex = 8
        Me.lblHeader.Text = " License Type:1"
        '
        'PanelControls
        '
        Me.PanelControls.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PanelControls.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControls.Location = New System.Drawing.Point(0, 80)
        Me.PanelControls.Margin = New System.Windows.Forms.Padding(5)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(488, 186)
        Me.PanelControls.TabIndex = 10
        '
        'CollapsibleGrpBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.PanelControls)
        Me.Controls.Add(Me.PanelLblLicenseType)
        Me.Controls.Add(Me.PanelHeader)
        Me.Controls.Add(Me.lblNetworkType)
        Me.Name = "CollapsibleGrpBox"
        Me.Size = New System.Drawing.Size(488, 266)
        Me.PanelHeader.ResumeLayout(False)
        Me.PanelHeader.PerformLayout()
        Me.PanelLblLicenseType.ResumeLayout(False)
        Me.PanelLblLicenseType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblNetworkType As System.Windows.Forms.Label
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents lblLicenseHeader As System.Windows.Forms.Label
    Friend WithEvents PanelLblLicenseType As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblLinkChangeLicense As System.Windows.Forms.LinkLabel
    Friend WithEvents PanelControls As System.Windows.Forms.Panel
    Friend WithEvents LblLicenseType As System.Windows.Forms.Label
    Friend WithEvents BtnContinue As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LblExpandIcon As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
