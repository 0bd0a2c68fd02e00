''' <summary>The two WinForms controls, shown on a form as a dialog shows them.</summary>
Public Class ControlTests
    Private Shared Sub ClickOn(ByVal target As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StripCollapsesAndExpandsOnAClickButNotInEvaluation()
        Using host As New Form
            Dim box As New CollapsibleGrpBox
            host.Controls.Add(box)
            host.Show()
            Dim fullHeight As Integer = box.Height
            Dim collapsed As New List(Of Boolean)
            AddHandler box.Collapsed, Sub(isCollapsed) collapsed.Add(isCollapsed)
            box.NetworkName = "Network, Local"
            ClickOn(box.lblHeader)
            Assert.Equal(box.PanelLblLicenseType.Height + 30, box.Height)
            ClickOn(box.LblLicenseType)
            Assert.Equal(fullHeight, box.Height)
            Assert.Equal({True, False}, collapsed)
            box.NetworkName = " evaluation "
            ClickOn(box.lblHeader)
            Assert.Equal(fullHeight, box.Height)
        End Using
    End Sub

    <Fact>
    Public Sub GroupLineDrawsItsLineBesideTheCaption()
        Using host As New Form With {.BackColor = Color.White}
            Dim line As New GroupLine With {.Caption = "License Type", .Width = 200}
            host.Controls.Add(line)
            host.Show()
            Application.DoEvents()
            line.LineColor = Color.Red
            Dim y As Integer = line.lblCaption.Top + line.lblCaption.Height \ 2
            Dim onScreen As Point = line.PointToScreen(New Point(line.lblCaption.Width + 20, y - 2))
            Using shot As New Bitmap(1, 5)
                Using g As Graphics = Graphics.FromImage(shot)
                    g.CopyFromScreen(onScreen, Point.Empty, shot.Size)
                End Using
                Dim column = Enumerable.Range(0, 5).Select(Function(i) shot.GetPixel(0, i).ToArgb()).ToList()
                Assert.Contains(Color.Red.ToArgb(), column)
            End Using
        End Using
    End Sub
End Class
