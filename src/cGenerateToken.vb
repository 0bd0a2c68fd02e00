''' <summary>
''' Keeps an authorization token current. IsValidToken accepts the caller's token while its expiry
''' is later than now, and otherwise gets a new one from GenerateToken. GenerateToken stores the
''' server name and port in shared fields, which GenerateTokenData then reads.
''' </summary>
Public Class cGenerateToken
    Private Shared serverName As String
    Private Shared serverPort As String

    Public Structure Token
        Public Expiary As DateTime
        Public Token As String
    End Structure

    Public Sub SetServerPortValues(ByVal vServerName As String, ByVal vServerPort As String)
        serverName = vServerName
        serverPort = vServerPort
    End Sub

    Private Shared Function GenerateToken(ByVal vServerName As String, ByVal vServerPort As String) As Token
        serverName = vServerName
        serverPort = vServerPort
        Return GenerateTokenData()

    End Function

    Private Shared Function GenerateTokenData(Optional ByRef strMsg As String = Nothing) As Token
        Dim opToken As Token = Nothing
        Dim strToken As String
        strToken = Common.VGetAuthorizationToken(serverName, serverPort)

        Dim TokenArr() As String
        Try
            TokenArr = strToken.Split("$"c)
            If Not TokenArr Is Nothing Then
                ' Only a reply with exactly three "$" parts fills the token: "D$x$T" gives expiry
                ' CDate(D) and token T, and the middle part is ignored; any other count returns
                ' the empty structure.
                If UBound(TokenArr) = 2 Then
                    opToken.Expiary = CDate(TokenArr(0))
                    opToken.Token = TokenArr(2)
                End If
                Return opToken
            End If

        Catch ex As Exception
            ' A missing reply or an unparsable date ends here, leaving a default token.
            strMsg = ex.Message
        End Try

        Return Nothing

    End Function

    Public Shared Function IsValidToken(ByVal vServerName As String, ByVal vServerPort As String, ByRef ipToken As Token) As Boolean
        Dim isValid As Boolean
        If ipToken.Expiary = Nothing Then
            isValid = False
        End If

        If ipToken.Expiary.CompareTo(Now) > 0 Then
            isValid = True
        End If

        If Not isValid Then
            ' Because the token is passed ByRef, the caller's token is replaced even when the new
            ' one is empty or already expired.
            ipToken = GenerateToken(vServerName, vServerPort)
            If ipToken.Expiary = Nothing Then
                isValid = False
            End If
            If ipToken.Expiary.CompareTo(Now) > 0 Then
                isValid = True
            End If
        End If
        Return isValid

    End Function

End Class
