Imports System.Net

''' <summary>A web server on 127.0.0.1 (a free port) serving a small page with links for every path; it logs each request and stops when disposed.</summary>
Public NotInheritable Class LocalPages
    Implements IDisposable

    Public ReadOnly Url As String
    Public ReadOnly Requests As New Collections.Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly listener As New HttpListener()

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Url = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(Url)
        listener.Start()
        listener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    Private Sub Serve(ByVal result As IAsyncResult)
        Try
            Dim context As HttpListenerContext = listener.EndGetContext(result)
            listener.BeginGetContext(AddressOf Serve, Nothing)
            Requests.Enqueue(context.Request.HttpMethod & " " & context.Request.Url.AbsolutePath)
            Dim body As Byte() = Text.Encoding.UTF8.GetBytes("<html><head><title>Page</title></head><body><a href=""/a.html"">A</a> <a href=""" & Url & "b.html"">B</a></body></html>")
            context.Response.ContentType = "text/html"
            ' A length, as a plain file server sends it: the client then keeps the connection until
            ' its reader is closed.
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Catch ex As ObjectDisposedException
        Catch ex As HttpListenerException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
