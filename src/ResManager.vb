Namespace Global.VestLocalization

    ''' <summary>
    ''' Reads the library's localized strings from its VestLocalization resource.
    ''' </summary>
    Public Class ResManager
        Private Shared ReadOnly Resources As New Global.System.Resources.ResourceManager("CalroVan.VestLocalization", GetType(ResManager).Assembly)

        Public Function GetString(ByVal name As String) As String
            Return Resources.GetString(name)
        End Function
    End Class
End Namespace
