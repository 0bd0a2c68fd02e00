Imports CalroVan.cGenerateToken
Imports System.Web.Script.Serialization
Imports System.IO
Imports System.Net

''' <summary>
''' Class to Get the records pending for syncronization and also LAST Sync-Update time..
''' </summary>
Public Class cSynchronization

    Dim ServerHostID As String 'Server PC IP address
    Dim ServerPort As String 'Server Port to be connected
    '---------------------------------------------------------------------------------------
    ' Method Name           :   New
    '--------------------------------------------------------------------------------------
    Public Sub New(_ServerIntanceID As String, _ServerPort As String)
        ServerHostID = _ServerIntanceID
        ServerPort = _ServerPort
    End Sub
    '---------------------------------------------------------------------------------------
    ' Method Name           :   GetSyncURL Function
    ' Return Type           :   String         
    ' Parameters Required   :   ServerHostID, ServerPort   
    '--------------------------------------------------------------------------------------
    Private Function GetSyncURL(ServerHostID As String, ServerPort As String) As String
        Dim strNLRSyncURL As String
        Dim strServerInstance As String = GetServerInstanceID()
        strNLRSyncURL = Common.GetSync_URI(ServerHostID, ServerPort, strServerInstance)
        Return strNLRSyncURL
    End Function

    ''' <summary>
    ''' Function to get last LastSync time from the Sync JSON
    ''' </summary>
    Public Function GetServerLastSyncTime(Optional ByRef strErrormsg As String = Nothing) As DateTime
        ' GetSyncURL first asks the server for its instance ID, so each call makes two HTTP
        ' requests. A network failure in either one is not caught here and reaches the caller.
        Dim urisync As New Uri(GetSyncURL(ServerHostID, ServerPort))
        Dim Response = GETResponse(urisync, ServerHostID, ServerPort)
        ' Response is an Object, so statuscode and status are resolved at run time.
        If Response.statuscode = HttpStatusCode.OK Then 'Success
            Dim sr As StreamReader
            ' With ASCII decoding, any byte above 0x7F in the body is read as '?'.
            sr = New IO.StreamReader(CType(Response, HttpWebResponse).GetResponseStream(), System.Text.Encoding.ASCII)
            Dim pageContent As String = sr.ReadToEnd
            sr.Close()
            Response.Close()
            Try
                Dim SyncJS As New JavaScriptSerializer
                Dim SyncObject As SyncResponse
                SyncObject = SyncJS.Deserialize(Of SyncResponse)(pageContent)
                Dim NLRLastSyncTime As Date = SyncObject.lastSyncTime 'Last Server Sync Time
                Dim NLRLastUpdateTime As Date = SyncObject.lastUpdateTime 'Last Server record update time
                ' Returns the later of the two times. For example, a sync at 10:00 and an update
                ' at 10:05 returns 10:05.
                If NLRLastUpdateTime > NLRLastSyncTime Then
                    Return NLRLastUpdateTime
                Else
                    Return NLRLastSyncTime
                End If
            Catch ex As Exception
                ' Nothing for a Date is Date.MinValue, and strErrormsg tells why the reply could not
                ' be read.
                strErrormsg = ex.Message
                Return Nothing
            End Try
        Else
            strErrormsg = Response.status
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Function to get last LastSync time from the Sync JSON with total records pending for Sync.
    ''' </summary>
    Public Function GetServerLastSyncTimeAndCount(ByRef PendingSyncCount As Integer, Optional ByRef strErrormsg As String = Nothing) As DateTime
        Dim urisync As New Uri(GetSyncURL(ServerHostID, ServerPort))
        Dim Response = GETResponse(urisync, ServerHostID, ServerPort)
        If Response.statuscode = HttpStatusCode.OK Then 'Success
            Dim sr As StreamReader
            sr = New IO.StreamReader(CType(Response, HttpWebResponse).GetResponseStream(), System.Text.Encoding.ASCII)
            Dim pageContent As String = sr.ReadToEnd
            sr.Close()
            Response.Close()
            Try
                Dim SyncJS As New JavaScriptSerializer
                Dim SyncObject As SyncResponse
                SyncObject = SyncJS.Deserialize(Of SyncResponse)(pageContent)
                Dim NLRLastSyncTime As Date = SyncObject.lastSyncTime 'Last Server Sync Time
                Dim NLRLastUpdateTime As Date = SyncObject.lastUpdateTime 'Last Server record update time
                ' This is set only after the reply is read. If reading throws, the caller's
                ' variable keeps whatever value it already held.
                PendingSyncCount = SyncObject.recordsPendingSync 'Get pending sync count
                If NLRLastUpdateTime > NLRLastSyncTime Then
                    Return NLRLastUpdateTime
                Else
                    Return NLRLastSyncTime
                End If
            Catch ex As Exception
                ' A reply that cannot be read reaches IsSyncDoneInValidInterval as its error.
                Throw
            End Try
        Else
            strErrormsg = Response.status
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Function to check the last sync time and return True or flase, False if the last sync wasmore than the settings interval
    ''' </summary>
    Public Function IsSyncDoneInValidInterval(Optional ByRef strErrormsg As String = Nothing) As Boolean
        Dim ServerSyncLastTime As Date
        Dim IsPendingSyncZero As Integer
        ' Exceptions from the web requests, such as a WebException, and from reading the sync
        ' reply are caught here and not in GetServerLastSyncTimeAndCount.
        Try
            ServerSyncLastTime = GetServerLastSyncTimeAndCount(IsPendingSyncZero, strErrormsg) 'Pass string to get any error messages
        Catch ex As Exception
            If strErrormsg IsNot Nothing Then
                strErrormsg = strErrormsg + vbNewLine + ex.Message 'Additional exception message, apart from failure message..
            Else
                strErrormsg = ex.Message
            End If
            ' Leaving here returns False, the default value for Boolean.
            Exit Function
        End Try
        Try
            Dim CurrentTime As Date
            CurrentTime = Now()
            Dim TimeDifference As TimeSpan
            TimeDifference = CurrentTime.Subtract(ServerSyncLastTime)
            ' The check passes when elapsed time is strictly below MaxSycnInterval, or when no
            ' records are pending. For example, with a 30 minute interval and a last sync 20
            ' minutes ago, it returns True. A zero pending count passes even when the date is
            ' Date.MinValue.
            If (Common.MaxSycnInterval.CompareTo(TimeDifference) > 0 OrElse IsPendingSyncZero = 0) Then
                ' Every other outcome, including an exception in this block, ends the function and
                ' returns False.
                Return True 'Last nlr sync interval less than settings interval
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Function to make webrequest..
    ''' </summary>
    Private Function GETResponse(uri As Uri, ServerHostID As String, ServerPort As String)
        Dim request As WebRequest
        request = WebRequest.Create(uri)
        request.Method = "GET"
        request.ContentType = "application/json"
        ' The Authorization header is added only when IsValidToken succeeds. Otherwise the request
        ' is sent without it.
        If IsValidToken(ServerHostID, ServerPort, Auth_Token) Then
            request.PreAuthenticate = True
            request.Headers.Add("Authorization", "Bearer " & Auth_Token.Token)
        End If
        Dim response = request.GetResponse()
        Return response
    End Function

    ''' <summary>
    ''' This overload behaves like the one above, but uses the ServerHostID and ServerPort fields
    ''' instead of parameters.
    ''' </summary>
    Private Function GETResponse(uri As Uri)
        Dim request As WebRequest
        request = WebRequest.Create(uri)
        request.Method = "GET"
        request.ContentType = "application/json"
        If IsValidToken(ServerHostID, ServerPort, Auth_Token) Then
            request.PreAuthenticate = True
            request.Headers.Add("Authorization", "Bearer " & Auth_Token.Token)
        End If
        Dim response = request.GetResponse()
        Return response
    End Function
    'Function get server instance ID
    ''' <summary>
    ''' Function to get server instance.
    ''' </summary>
    Private Function GetServerInstanceID() As String
        Dim serverinstanceuri As Uri = getInstanceURI()

        ' This request is outside the Try, so a failed connection propagates to the caller.
        Dim llsResponse = GETResponse(serverinstanceuri)
        Dim sr As StreamReader
        sr = New IO.StreamReader(CType(llsResponse, HttpWebResponse).GetResponseStream(), System.Text.Encoding.ASCII)
        Dim llspageContent As String = sr.ReadToEnd
        sr.Close()
        llsResponse.Close()

        Try
            Dim LLSSerializerObj As New JavaScriptSerializer
            Dim LLSObject As LLSInfo
            LLSObject = LLSSerializerObj.Deserialize(Of LLSInfo)(llspageContent)
            ' An empty ID is treated as missing and gives Nothing. If LLS is absent, the resulting
            ' exception is caught and also gives Nothing.
            If Not LLSObject.LLS.serverInstanceID = "" Then
                Return LLSObject.LLS.serverInstanceID
            End If
        Catch ex As Exception
            Return Nothing
        End Try

        Return Nothing

    End Function

    'Get uri for instance
    ''' <summary>
    ''' Function to get server instance URI
    ''' </summary>
    Private Function getInstanceURI() As Uri
        Dim serverinstanceURLstr As String = Common.ServerInstance_URI(ServerHostID, ServerPort)
        Dim serverinstanceuri As New Uri(serverinstanceURLstr)

        Return serverinstanceuri

    End Function

    'classes to store Sync json
    Private Class SyncResponse
        Public Property id As Integer 'Serverid
        Public Property ready As Boolean
        Public Property suspended As Boolean
        Public Property requestId As String 'Unique Request id
        Public Property hostUUID As String 'Host Lock ID
        Public Property maintenanceEndTime As Date 'endtime
        Public Property tenantId As String
        Public Property serverInstanceId As String 'HostLock server Instance ID
        Public Property pendingDeletion As Boolean
        Public Property enterpriseId As String
        Public Property publisherName As String
        Public Property lastSyncTime As Date 'Last Sync time
        Public Property lastUpdateTime As Date 'Last Updated time
        Public Property lastUpdateHostid As Lastupdatehostid
        Public Property failOverRole As String
        Public Property identityName As String
        Public Property recordsPendingSync As Integer 'Pending Records count
    End Class
    Private Class Lastupdatehostid
        Public Property hostidValue As String
        Public Property hostidType As String
    End Class
    'Server llsInfo Objects json classes
    Private Class LLSInfo
        Public Property LLS As LLS
    End Class
    Private Class LLS
        Public Property version As String
        Public Property buildDate As Date
        Public Property buildVersion As String
        Public Property branch As String
        Public Property patch As String
        Public Property fneBuildVersion As String
        Public Property serverInstanceID As String
        Public Property database As Database
        Public Property security As String
        Public Property httpAuth As String
    End Class

    Private Class Database
        Public Property connectionCheck As String
    End Class
End Class
