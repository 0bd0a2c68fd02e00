Imports System.Collections.Concurrent
Imports System.Net
Imports Settings = MDToolsLicenseManagerSettings.Common

''' <summary>Starts the licence server stand-in on port 7070 and stops it after the tests.</summary>
Public Class LicenseServerProcess
    Implements IDisposable

    Private ReadOnly server As Process
    ''' <summary>
    ''' Thread-safe queue of the lines the server prints, fed by a background reader and drained by
    ''' the tests with timeouts.
    ''' </summary>
    Public ReadOnly Requests As New BlockingCollection(Of String)

    Public Sub New()
        Dim start As New ProcessStartInfo("mono", "LicenseServer.exe 7070") With {
            .UseShellExecute = False, .RedirectStandardOutput = True,
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        server = Process.Start(start)
        ' Blocks until the listener has started, so no test sends a request before the server is
        ' up.
        Assert.StartsWith("License server stand-in listening", server.StandardOutput.ReadLine())
        ' Reading the rest on another task keeps the pipe from filling and blocking the server;
        ' the loop ends when the process exits and ReadLine gives Nothing.
        Threading.Tasks.Task.Run(
            Sub()
                Dim line As String = server.StandardOutput.ReadLine()
                Do While line IsNot Nothing
                    Requests.Add(line)
                    line = server.StandardOutput.ReadLine()
                Loop
            End Sub)
    End Sub

    ''' <summary>The next request line the server printed, skipping any before it.</summary>
    Public Function NextRequest(ByVal startsWith As String) As String
        Dim line As String = Nothing
        ' Each take waits up to five seconds; lines that don't match are dropped, and Nothing
        ' comes back after five quiet seconds.
        Do While Requests.TryTake(line, 5000)
            If line.StartsWith(startsWith) Then Return line
        Loop
        Return Nothing
    End Function

    ''' <summary>Drops the lines of earlier tests' requests.</summary>
    Public Sub Forget()
        Dim line As String = Nothing
        ' Empties the queue until it has been quiet for 200 milliseconds.
        Do While Requests.TryTake(line, 200)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit makes sure the process has ended, and its port is free, before the fixture
        ' is gone.
        server.Kill()
        server.WaitForExit()
    End Sub
End Class

''' <summary>The sync check, the token and the licence requests against the server stand-in.</summary>
Public Class ServerTests
    Implements IClassFixture(Of LicenseServerProcess)

    ''' <summary>
    ''' The class fixture, one instance shared by every test in this class.
    ''' </summary>
    Private ReadOnly server As LicenseServerProcess

    Public Sub New(ByVal server As LicenseServerProcess)
        Me.server = server
        ' Runs before each test, so NextRequest sees only this test's requests.
        server.Forget()
    End Sub

    <Fact>
    Public Sub SyncCheckIsRefusedWithTheServersAnswerAndSendsTheToken()
        Dim msg As String = Nothing
        Assert.False(New cSynchronization("localhost", "7070").IsSyncDoneInValidInterval(msg))
        Assert.Contains("403", msg)
        ' The sync check is expected to GET /instance with a Bearer token.
        Assert.Equal("GET /instance bearer=yes", server.NextRequest("GET"))
        ' Without a message argument these calls are expected to throw WebException instead of
        ' returning.
        Assert.Throws(Of WebException)(Function() New cSynchronization("localhost", "7070").GetServerLastSyncTime())
        Assert.Throws(Of WebException)(Function() New cSynchronization("localhost", "7070").GetServerLastSyncTimeAndCount(0))
    End Sub

    <Fact>
    Public Sub SyncCheckFailsWithAMessageWhenTheReplyCannotBeRead()
        Using listener As New HttpListener
            ' A separate listener on 7071 answers with an HTML page that the sync check cannot
            ' read as its reply.
            listener.Prefixes.Add("http://localhost:7071/")
            listener.Start()
            Threading.Tasks.Task.Run(
                Sub()
                    Dim page As Byte() = Text.Encoding.ASCII.GetBytes("<html>Service Unavailable</html>")
                    Try
                        ' Serves until the Using block closes the listener; GetContext then throws
                        ' and the catch ends the task.
                        Do
                            Dim context As HttpListenerContext = listener.GetContext()
                            context.Response.OutputStream.Write(page, 0, page.Length)
                            context.Response.Close()
                        Loop
                    Catch ex As Exception
                        ' The listener was closed at the end of the test.
                    End Try
                End Sub)
            Dim msg As String = Nothing, lastSyncMsg As String = Nothing
            Assert.False(New cSynchronization("localhost", "7071").IsSyncDoneInValidInterval(msg))
            Assert.False(String.IsNullOrEmpty(msg))
            ' The overload with a message is expected to give Date.MinValue and a reason.
            Assert.Equal(Date.MinValue, New cSynchronization("localhost", "7071").GetServerLastSyncTime(lastSyncMsg))
            Assert.False(String.IsNullOrEmpty(lastSyncMsg))
        End Using
    End Sub

    <Fact>
    Public Sub SyncCheckWithoutServerGivesTheUriError()
        Dim msg As String = Nothing
        ' An empty server ID is expected to give an error that mentions the URI.
        Assert.False(New cSynchronization("", "7070").IsSyncDoneInValidInterval(msg))
        Assert.Contains("URI", msg)
    End Sub

    <Fact>
    Public Sub EmptyTokenIsReplacedByOneValidForAnHour()
        Dim token As cGenerateToken.Token
        ' An empty token is expected to be replaced by one that expires about an hour from now;
        ' the 59 to 61 minute window allows for time spent in the call.
        Assert.True(cGenerateToken.IsValidToken("localhost", "7070", token))
        Assert.InRange(token.Expiary, Now.AddMinutes(59), Now.AddMinutes(61))
        Assert.False(String.IsNullOrEmpty(token.Token))
    End Sub

    <Fact>
    Public Sub CheckOutAndReturnReachTheServerAndAreRefused()
        Dim check As MDToolsLicenseCheck = LicenseCheckTests.NewCheck("Network, Local")
        Dim model As ClsCommonLicensing.ClientLicensingModel
        Assert.False(check.CheckLicense(model))
        ' The query comes from SendCapabilityRequest: operation, then the escaped feature and
        ' version; bearer=no because that request sets no Authorization header.
        Assert.Equal("POST /capability?operation=checkout&feature=Demo&version=1.0 bearer=no", server.NextRequest("POST"))
        ' The return is still sent after a refused checkout, this time with operation=return.
        Assert.False(check.ReturnLicnese(model))
        Assert.Equal("POST /capability?operation=return&feature=Demo&version=1.0 bearer=no", server.NextRequest("POST"))
    End Sub

    <Fact>
    Public Sub CheckOutGivesTheServersRefusalAsInfoMessage()
        Dim msg As String = Nothing
        Dim license As FlxDotNetClient.ILicense = Nothing
        ' No check is built here, so the model and port that the call reads are set directly.
        ClsCommonLicensing.oLicenseType = ClsCommonLicensing.ClientLicensingModel.NetworkLocal
        Common.ServerPort = "7070"
        Assert.False(New cCloudLicensingFuntions("localhost").AcivateOnlineAndCheckOut("Demo", "1.0", msg, license))
        ' SendCapabilityRequest throws with the server's status and body, and
        ' AcivateOnlineAndCheckOut passes that message on in msg.
        Assert.Contains("403", msg)
        Assert.Contains("grants no license", msg)
        Assert.Null(license)
    End Sub
End Class
