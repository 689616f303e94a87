''' <summary>
''' Test helper: an HTTP listener on 127.0.0.1 that also acts as every request's proxy (WebRequest.DefaultWebProxy),
''' so the code's host names reach it and nothing leaves the machine. Files are served from Pages with byte ranges.
''' </summary>
Public Class LocalWeb
    Implements IDisposable
    ''' <summary>
    ''' The port comes from the probe in the constructor, and both the listener prefix and the
    ''' default proxy address use it.
    ''' </summary>
    Public ReadOnly Port As Integer
    Public ReadOnly Pages As New Dictionary(Of String, Byte())
    Public ReadOnly Requests As New List(Of String)
    Public ReadOnly RangeHeaders As New List(Of String)
    ''' <summary>Each request's query and body, in the order of Requests.</summary>
    Public ReadOnly Queries As New List(Of String)
    Public ReadOnly Bodies As New List(Of String)
    ''' <summary>Milliseconds to wait after each 4 KiB sent, to keep a download running.</summary>
    Public Delay As Integer = 0
    ''' <summary>Sends the files chunked, with no Content-Length.</summary>
    Public Chunked As Boolean = False
    Private ReadOnly listener As New HttpListener

    Public Sub New()
        ' Binding to port 0 makes the system pick a free port; the probe is stopped right away so
        ' HttpListener can take that number.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The wildcard host matches any Host header, so proxied requests for outside host names
        ' are accepted.
        listener.Prefixes.Add("http://*:" & Port & "/")
        listener.Start()
        ' This is process-wide, so every WebRequest without its own proxy comes here until Dispose
        ' clears it.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Port)
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub Add(ByVal url As String, ByVal text As String)
        Pages(url) = System.Text.Encoding.UTF8.GetBytes(text)
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ' GetContext throws once Dispose closes the listener, and that ends the serving
                ' thread.
                ctx = listener.GetContext()
            Catch
                Exit Sub
            End Try
            ' Each request runs on the thread pool, so a slow delayed download does not hold up
            ' the others.
            ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
        End While
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim raw As String = ctx.Request.RawUrl
        ' A proxied request carries an absolute RawUrl, while a direct one has only the path, so
        ' the Host header is put in front.
        If Not raw.StartsWith("http") Then raw = "http://" & ctx.Request.Headers("Host") & raw
        Dim url As String = New Uri(raw).GetLeftPart(UriPartial.Path)
        ' The lock keeps the four lists in step, so index i in each describes the same request.
        SyncLock Requests
            Requests.Add(url)
            RangeHeaders.Add(ctx.Request.Headers("Range"))
            Queries.Add(New Uri(raw).Query)
            Bodies.Add(New IO.StreamReader(ctx.Request.InputStream).ReadToEnd())
        End SyncLock
        Dim body As Byte() = Nothing
        Try
            If Not Pages.TryGetValue(url, body) Then
                ctx.Response.StatusCode = 404
                ctx.Response.Close()
                Exit Sub
            End If
            Dim start As Integer = 0
            Dim range As String = ctx.Request.Headers("Range")
            ctx.Response.AddHeader("Accept-Ranges", "bytes")
            If range IsNot Nothing AndAlso range.StartsWith("bytes=") Then
                ' Only the start is read, so bytes=1000-1999 on a 5000-byte page gives 206,
                ' Content-Range bytes 1000-4999/5000 and 4000 bytes.
                start = CInt(range.Substring(6).Split("-"c)(0))
                If start >= body.Length Then
                    ctx.Response.StatusCode = 416
                    ctx.Response.Close()
                    Exit Sub
                End If
                ctx.Response.StatusCode = 206
                ctx.Response.AddHeader("Content-Range", "bytes " & start & "-" & (body.Length - 1) & "/" & body.Length)
            End If
            ' When chunked, no Content-Length is set and the client sees the end only when the
            ' response closes.
            If Chunked Then ctx.Response.SendChunked = True Else ctx.Response.ContentLength64 = body.Length - start
            Dim pos As Integer = start
            While pos < body.Length
                ' A 10000-byte page goes out as 4096, 4096 and 1808 bytes, with Delay applied
                ' after each block.
                Dim n As Integer = Math.Min(4096, body.Length - pos)
                ctx.Response.OutputStream.Write(body, pos, n)
                pos += n
                If Delay > 0 Then Thread.Sleep(Delay)
            End While
            ctx.Response.Close()
        Catch
            Try
                ' Abort resets the connection after a failure, such as a client leaving
                ' mid-download, and its own errors are ignored.
                ctx.Response.Abort()
            Catch
            End Try
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = Nothing
        listener.Close()
    End Sub
End Class
