' Stand-in for the licence servers (the local licence server, the cloud instance and the
' back office), which cannot be had here. It listens on localhost at the port it is given
' (7070 by default), answers every request with 403 and a line saying that it refuses, and
' prints one line a request: method, path, and whether a Bearer token came with it.
Imports System.Net
Imports System.Text

Module Program
    Sub Main(ByVal args As String())
        Dim port As String = If(args.Length > 0, args(0), "7070")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Console.WriteLine("License server stand-in listening on http://localhost:{0}/", port)
        Dim refusal As Byte() = Encoding.UTF8.GetBytes("Refused: this license server grants no license." & vbLf)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim bearer As Boolean = If(context.Request.Headers("Authorization"), "").StartsWith("Bearer ")
            Console.WriteLine("{0} {1} bearer={2}", context.Request.HttpMethod, context.Request.RawUrl, If(bearer, "yes", "no"))
            Try
                context.Response.StatusCode = 403
                context.Response.ContentType = "text/plain"
                context.Response.OutputStream.Write(refusal, 0, refusal.Length)
                context.Response.Close()
            Catch ex As Exception
                ' The listener itself already answered a malformed request, or the client left.
            End Try
        Loop
    End Sub
End Module
