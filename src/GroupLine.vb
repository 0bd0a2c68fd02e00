''' <summary>
''' A control showing a caption label followed by a horizontal line that runs to the control's right
''' edge at the label's vertical middle. The line is drawn on Paint and again whenever LineColor
''' changes.
''' </summary>
Public Class GroupLine

    Dim LColor As Color = Drawing.Color.DarkGray  'Line color
    Public Property LineColor As Color
        Get
            Return LColor
        End Get
        Set(ByVal value As Color)
            LColor = value
            ' Calling DrawLine with no arguments relies on its optional parameters.
            DrawLine()
        End Set
    End Property

    Public Property Caption As String
        Get
            Return lblCaption.Text
        End Get
        Set(ByVal value As String)
            lblCaption.Text = value
        End Set
    End Property

    Public Property TextColor As Color
        Get
            Return lblCaption.ForeColor
        End Get
        Set(ByVal value As Color)
            lblCaption.ForeColor = value
        End Set
    End Property

    Private Sub DrawLine(Optional ByVal sender As System.Object = Nothing, Optional ByVal e As System.Windows.Forms.PaintEventArgs = Nothing) Handles Me.Paint
        Dim P As Pen
        Dim G As Graphics

        P = New Pen(LColor)
        G = Me.CreateGraphics()
        ' Height / 2 gives a Double that is rounded to even on assignment. For example, Height 13
        ' and Top 4 give 6.5 + 4 = 10.5, stored as 10.
        Dim YCoord As Integer = lblCaption.Height / 2 + lblCaption.Top
        G.DrawLine(P, lblCaption.Width, YCoord, Me.Width, YCoord)

        P.Dispose()
        G.Dispose()
    End Sub

End Class
