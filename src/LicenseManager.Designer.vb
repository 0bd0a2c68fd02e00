<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenseManager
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
        Me.CollapsibleGrpBox1 = New CalroVan.CollapsibleGrpBox()
        Me.SuspendLayout()
        '
        'CollapsibleGrpBox1
        '
        Me.CollapsibleGrpBox1.Location = New System.Drawing.Point(0, 0)
        Me.CollapsibleGrpBox1.Name = "CollapsibleGrpBox1"
        Me.CollapsibleGrpBox1.Size = New System.Drawing.Size(488, 266)
        Me.CollapsibleGrpBox1.TabIndex = 0
        '
        'LicenseManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(488, 266)
        Me.Controls.Add(Me.CollapsibleGrpBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "License Manager"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CollapsibleGrpBox1 As CalroVan.CollapsibleGrpBox

End Class
