''' <summary>The two WinForms controls: the strip inside the license manager, the line on a form.</summary>
Public Class ControlTests
    ''' <summary>
    ''' OnClick is protected, so reflection raises Click directly, with no mouse or focus needed.
    ''' </summary>
    Private Shared Sub ClickOn(ByVal target As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Opens the license manager as the add-in does after load and clicks the strip twice. Hands
    ''' back the control's height before, after the first and after the second click, then the
    ''' collapsed height.
    ''' </summary>
    Private Shared Function StripHeightsInTheDialog(ByVal licenseType As String, ByVal collapsed As List(Of Boolean)) As List(Of Integer)
        Dim host As New HostWindow
        host.Window.Show()
        Dim check As MDToolsLicenseCheck = LicenseCheckTests.NewCheck(licenseType)
        check.Application = host
        Dim heights As New List(Of Integer)
        ' Registered before ShowLicenseOption, which blocks in the dialog's modal loop; the timer
        ' fires inside that loop.
        WhenShown(Function(f) TypeOf f Is LicenseManager,
            Sub(f)
                Dim box As CollapsibleGrpBox = CType(f, LicenseManager).CollapsibleGrpBox1
                ' The caller's list gathers every Collapsed event across both runs of this helper,
                ' so the second run can be checked for adding none.
                AddHandler box.Collapsed, Sub(isCollapsed) collapsed.Add(isCollapsed)
                heights.Add(box.Height)
                ' The header click is expected to collapse the strip, and the license-type label
                ' click to expand it again.
                ClickOn(box.lblHeader)
                heights.Add(box.Height)
                ClickOn(box.LblLicenseType)
                heights.Add(box.Height)
                ' The fourth entry is the height a collapsed strip should have: its header panel
                ' plus its license-type panel.
                heights.Add(box.PanelLblLicenseType.Height + box.PanelHeader.Height)
                f.Close()
            End Sub)
        ' Returns only after the action closes the manager; Nothing is passed for the ByRef
        ' results, which this helper does not read.
        check.ShowLicenseOption(Nothing, Nothing, False)
        ' Clears the shared host reference so no later test reaches this disposed window.
        Common.oApp = Nothing
        host.Window.Dispose()
        Return heights
    End Function

    <Fact>
    Public Sub StripCollapsesAndExpandsInTheLicenseManagerButNotInEvaluation()
        Dim collapsed As New List(Of Boolean)
        Dim heights As List(Of Integer) = StripHeightsInTheDialog("Network, Local", collapsed)
        ' fullHeight is the first entry and collapsedHeight the fourth, so the expected sequence
        ' is full, collapsed, full.
        Dim fullHeight As Integer = heights(0), collapsedHeight As Integer = heights(3)
        Assert.Equal({fullHeight, collapsedHeight, fullHeight}, heights.Take(3))
        Assert.NotEqual(fullHeight, collapsedHeight)
        Assert.Equal({True, False}, collapsed)
        ' With padded lower-case evaluation text the clicks are expected to leave the height
        ' unchanged and raise no Collapsed event, so the count stays 2.
        heights = StripHeightsInTheDialog(" evaluation ", collapsed)
        Assert.Equal({heights(0), heights(0), heights(0)}, heights.Take(3))
        Assert.Equal(2, collapsed.Count)
        Using box As New CollapsibleGrpBox
            Dim designedHeight As Integer = box.Height
            ' Setting Expanded on a fresh control that is already expanded must keep its designed
            ' height.
            box.Expanded = True
            Assert.Equal(designedHeight, box.Height)
        End Using
    End Sub

    <Fact>
    Public Sub GroupLineDrawsItsLineBesideTheCaption()
        Using host As New Form With {.BackColor = Color.White}
            Dim line As New GroupLine With {.Caption = "License Type", .Width = 200}
            host.Controls.Add(line)
            host.Show()
            ' Lets the form paint before the line colour changes.
            Application.DoEvents()
            line.LineColor = Color.Red
            Dim y As Integer = line.lblCaption.Top + line.lblCaption.Height \ 2
            ' Samples one pixel column 20 pixels right of the caption, starting two pixels above
            ' the caption's vertical centre.
            Dim onScreen As Point = line.PointToScreen(New Point(line.lblCaption.Width + 20, y - 2))
            Using shot As New Bitmap(1, 5)
                Using g As Graphics = Graphics.FromImage(shot)
                    g.CopyFromScreen(onScreen, Point.Empty, shot.Size)
                End Using
                ' The five ARGB values cover y-2 to y+2, so a line within two pixels of the centre
                ' is found; these are real screen pixels, so the form must not be covered.
                Dim column = Enumerable.Range(0, 5).Select(Function(i) shot.GetPixel(0, i).ToArgb()).ToList()
                Assert.Contains(Color.Red.ToArgb(), column)
            End Using
        End Using
    End Sub
End Class
