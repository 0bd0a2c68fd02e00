Namespace Global.MDToolsLicenseManagerSettings

    ''' <summary>
    ''' The shared settings of the licence check. The add-in, the library's caller, sets them
    ''' before it creates MDToolsLicenseCheck; the license options dialog writes the chosen ones.
    ''' </summary>
    Public Class Common
        Public Shared DesiredFeatureName As String
        Public Shared DesiredFeatureVersion As String
        Public Shared MsgBoxCaption As String = "MDTools"
        Public Shared ServerID As String
        Public Shared PortNumber As String
        Public Shared LicenseType As String
        Public Shared TrustedStorageLocationFolder As String
        Public Shared LicenseEnvironment As String
    End Class

    ''' <summary>
    ''' Wraps the host's main window handle so that it can own a dialog.
    ''' </summary>
    Public Class GetWindow
        Implements IWin32Window

        Private ReadOnly hWnd As IntPtr

        Public Sub New(ByVal handle As Long)
            hWnd = New IntPtr(handle)
        End Sub

        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return hWnd
            End Get
        End Property
    End Class
End Namespace
