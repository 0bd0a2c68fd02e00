' A user control with a clickable license-type strip above a header, which collapses to just those
' two bands or restores its saved full height. Clicks on the strip, the header, the expand icon or
' the license-type label toggle Expanded and raise Collapsed, unless the shown license type equals
' Common.Eval. Mouse-enter handlers turn the strip grey and set PanelLblLicenseTypeMouseHover,
' which the link and icon paint handlers read to decide whether to draw a white border.
' PanelClicked keeps the grey look on mouse leave after an odd number of accepted clicks. The link
' and Continue button only forward their clicks as LabelLinkClick and ContinueEvaluation.
Imports VestLocalization

Partial Public Class CollapsibleGrpBox
    Inherits UserControl

    '------------------ VARIABLES ---------------------------------------
    Private varExpanded As Boolean = True
    ''' <summary>
    ''' Full height restored on expand; 0 means it has not been captured yet.
    ''' </summary>
    Private maxHeight As Integer = 0
    Private varHideIcon As Boolean = False
    Private ResManager As VestLocalization.ResManager
    ''' <summary>
    ''' Makes the link placement in Load run once, even if Load fires again.
    ''' </summary>
    Private Firsttime As Boolean = True

    Public Event Collapsed(ByVal IsCollapsed As Boolean)

    ''' <summary>
    ''' Flips on every accepted click; while true, leaving the strip keeps the grey hover colours.
    ''' </summary>
    Private PanelClicked As Boolean = False
    ''' <summary>
    ''' True from a mouse enter until a strip mouse leave with PanelClicked false; while true the
    ''' link and icon skip their white border.
    ''' </summary>
    Private PanelLblLicenseTypeMouseHover As Boolean = False

#Region "Properties"
    Public Event LabelLinkClick()
    Public Event ContinueEvaluation()
    ''' <summary>
    ''' Reads and writes the license-type label text, the same text the click handler compares with
    ''' Common.Eval.
    ''' </summary>
    Public Property NetworkName() As String
        Get
            Return LblLicenseType.Text
        End Get
        Set(ByVal value As String)
            LblLicenseType.Text = value
        End Set
    End Property

    Public Property HideIcon() As Boolean
        Get
            Return varHideIcon
        End Get
        Set(ByVal value As Boolean)
            varHideIcon = value
            ' Only setting true clears the icon; setting false leaves the image as it is until
            ' Expanded next sets index 0 or 1. Image list errors are swallowed.
            If varHideIcon Then
                Try
                    LblExpandIcon.ImageIndex = -1
                    LblExpandIcon.ImageKey = "None"
                Catch ex As Exception
                End Try

            End If
        End Set
    End Property

    Public Property Expanded() As Boolean
        Get
            Return varExpanded
        End Get
        Set(ByVal value As Boolean)
            ' The full height is saved only when it is still 0, at the first collapse, so later
            ' resizes do not change the height restored on expand. Expanding before any collapse
            ' keeps the current height. The collapsed height is the type strip plus PanelHeader,
            ' both as scaled. At 96 DPI that is 50 + 30 = 80, where PanelControls starts.
            varExpanded = value
            If varExpanded Then
                If maxHeight > 0 Then Me.Height = maxHeight
                LblExpandIcon.ImageIndex = 0
            Else
                If maxHeight <= 0 Then maxHeight = Me.Height
                Me.Height = PanelLblLicenseType.Height + PanelHeader.Height
                LblExpandIcon.ImageIndex = 1
            End If
            Me.Refresh()

        End Set
    End Property

    Public Property CaptionBackColor() As System.Drawing.Color
        Get
            Return lblHeader.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            lblHeader.BackColor = value
        End Set
    End Property
    Public Property GroupBackColor() As System.Drawing.Color
        Get
            Return Me.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.BackColor = value
        End Set
    End Property
#End Region

    Private Sub CollapsibleGroupBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResManager = New VestLocalization.ResManager

        lblHeader.BorderStyle = BorderStyle.None
        lblHeader.BackColor = Color.White

        ToolTip1.SetToolTip(BtnContinue, ResManager.GetString("ContinueEvaluation"))

        If Firsttime Then
            ' Moves the link to 353,17 scaled for DPI; at 120 DPI the factor is 1.25, giving
            ' 441.25 and 21.25, which become 441 and 21 as pixel coordinates.
            lblLinkChangeLicense.Location = New Point(ChangeDimValueAccordingToDPI(353, Me), ChangeDimValueAccordingToDPI(17, Me))
            Firsttime = False
        End If

    End Sub
    Private Sub lblHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHeader.Click, PanelLblLicenseType.Click, LblExpandIcon.Click, LblLicenseType.Click
        ' Compared upper-cased and trimmed; on a match the click does nothing at all, not even
        ' flipping PanelClicked.
        If LblLicenseType.Text.ToUpper.Trim <> Common.Eval.ToUpper.Trim Then
            ' With HideIcon set, clicks still flip PanelClicked but the height never changes.
            If Not HideIcon Then
                Expanded = Not varExpanded
                ' The argument is true when the control has just been collapsed.
                RaiseEvent Collapsed(Not Expanded)
            End If
            PanelClicked = Not PanelClicked
        End If

    End Sub
    Private Sub CollapsibleGroupBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the strip as wide as the control, so its painted border follows resizes.
        PanelLblLicenseType.Width = Me.Width
    End Sub

    Private Sub lblHeader_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHeader.MouseEnter, PanelLblLicenseType.MouseEnter, lblLinkChangeLicense.MouseEnter, LblLicenseType.MouseEnter
        ' A hidden icon means no hover highlighting.
        If Me.varHideIcon Then Exit Sub
        PanelLblLicenseType.BorderStyle = BorderStyle.None
        lblHeader.BackColor = Color.LightGray
        PanelLblLicenseType.BackColor = Color.LightGray
        lblLinkChangeLicense.BackColor = Color.LightGray
        PanelLblLicenseType.Cursor = Cursors.Hand
        lblHeader.Cursor = Cursors.Hand
        PanelLblLicenseTypeMouseHover = True
    End Sub

    Private Sub PanelLblLicenseType_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelLblLicenseType.MouseLeave
        ' Colours revert only when PanelClicked is false, but cursors always revert. Only the
        ' strip's leave is handled, so leaving through the header or link alone does not reset
        ' them.
        If PanelClicked = False Then
            lblHeader.BorderStyle = BorderStyle.None
            lblHeader.BackColor = Color.White

            PanelLblLicenseType.BorderStyle = BorderStyle.FixedSingle
            PanelLblLicenseType.BackColor = Color.White
            lblLinkChangeLicense.BackColor = Color.White
            PanelLblLicenseTypeMouseHover = False
        End If
        PanelLblLicenseType.Cursor = Cursors.Default
        lblHeader.Cursor = Cursors.Default
    End Sub


    Private Sub lblLinkChangeLicense_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblLinkChangeLicense.LinkClicked
        RaiseEvent LabelLinkClick()
    End Sub

    Private Sub PanelLblLicenseType_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelLblLicenseType.Paint
        ' Clears the border style on every paint and draws a one-pixel light grey rectangle
        ' instead, which overrides the FixedSingle set on mouse leave; width-1 and height-1 keep
        ' the right and bottom edges inside the client area.
        PanelLblLicenseType.BorderStyle = BorderStyle.None
        e.Graphics.DrawRectangle(Pens.LightGray, 0, 0, PanelLblLicenseType.Width - 1, PanelLblLicenseType.Height - 1)
    End Sub

    Private Sub lblLinkChangeLicense_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblLinkChangeLicense.Paint
        ' The white border blends into the white background and is skipped while hovered, so the
        ' grey shows edge to edge.
        If PanelLblLicenseTypeMouseHover = False Then
            e.Graphics.DrawRectangle(Pens.White, 0, 0, lblLinkChangeLicense.Width - 1, lblLinkChangeLicense.Height - 1)
        End If
    End Sub
    Private Sub LblExpandIcon_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LblExpandIcon.Paint
        If PanelLblLicenseTypeMouseHover = False Then
            e.Graphics.DrawRectangle(Pens.White, 0, 0, LblExpandIcon.Width - 1, LblExpandIcon.Height - 1)
        End If
    End Sub

    Private Sub BtnContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnContinue.Click
        RaiseEvent ContinueEvaluation()
    End Sub

    ''' <summary>
    ''' The same highlighting as lblHeader_MouseEnter, applied when the pointer enters the icon.
    ''' </summary>
    Private Sub LblExpandIcon_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblExpandIcon.MouseEnter
        If Me.varHideIcon Then Exit Sub
        PanelLblLicenseType.BorderStyle = BorderStyle.None
        lblHeader.BackColor = Color.LightGray
        PanelLblLicenseType.BackColor = Color.LightGray
        lblLinkChangeLicense.BackColor = Color.LightGray
        PanelLblLicenseType.Cursor = Cursors.Hand
        lblHeader.Cursor = Cursors.Hand
        PanelLblLicenseTypeMouseHover = True
    End Sub

    ''' <summary>
    ''' Scales a 96-DPI value by the control's DPI: at 144 DPI the factor is 1.5, so 10 becomes 15.
    ''' A Nothing control returns the value unchanged; if creating the graphics throws, the
    ''' exception is swallowed and the result is 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As UserControl) As Double
        Try
            If Not CurrentForm Is Nothing Then
                Dim screen As System.Drawing.Graphics
                screen = CurrentForm.CreateGraphics()
                ' Only the horizontal DPI is read, and the same factor is used for both x and y
                ' values.
                Dim nDpiFactor As Double = screen.DpiX / 96.0F
                ChangeDimValueAccordingToDPI = Value * nDpiFactor
                screen.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Exception
        Finally

        End Try

    End Function
End Class
