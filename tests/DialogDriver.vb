''' <summary>
''' Acts on a modal dialog from inside its own message loop: a timer waits until a shown form
''' matches, then hands it to the action.
''' </summary>
Friend Module DialogDriver
    Public Sub WhenShown(ByVal match As Func(Of Form, Boolean), ByVal action As Action(Of Form))
        Dim waiting As New Timer With {.Interval = 50}
        AddHandler waiting.Tick,
            Sub()
                Dim shown As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                If shown IsNot Nothing Then
                    waiting.Dispose()
                    action(shown)
                End If
            End Sub
        waiting.Start()
    End Sub
End Module

''' <summary>The CAD program's part as the tests play it: its main window's handle.</summary>
Public Class HostWindow
    Public ReadOnly Window As New Form
    Public ReadOnly Property MainFrameHWND As Long
        Get
            Return Window.Handle.ToInt64()
        End Get
    End Property
End Class
