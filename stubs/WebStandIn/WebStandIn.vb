' Stand-in for the web: the servers the program names (its update and licence servers, the video sites) can't be
' reached here, so the program reaches this small HTTP server on 127.0.0.1 as its proxy (http_proxy). It serves the
' files of <root>/<host>/<path>, the query string ignored, with byte ranges (206, Accept-Ranges) for resumed
' downloads, and 404 for anything else.
' Usage: WebStandIn.exe <port> <root>
Public Class WebStandIn
    Private Shared root As String

    Public Shared Sub Main(ByVal args() As String)
        root = Path.GetFullPath(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Web stand-in on 127.0.0.1:" & args(0) & " serving " & root)
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Answer(client)) With {.IsBackground = True}
            worker.Start()
        End While
    End Sub

    Private Shared Sub Answer(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
                Dim request As String = reader.ReadLine()
                If request Is Nothing Then Exit Sub
                Dim requestLine() As String = request.Split(" "c)
                Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim line As String = reader.ReadLine()
                While line <> ""
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then headers(line.Substring(0, colon).Trim) = line.Substring(colon + 1).Trim
                    line = reader.ReadLine()
                End While
                Dim target As String = requestLine(1)
                If Not target.StartsWith("http://") Then target = "http://" & headers("Host") & target
                Dim url As New Uri(target)
                Dim file As String = Path.GetFullPath(Path.Combine(root, url.Host, Uri.UnescapeDataString(url.AbsolutePath).TrimStart("/"c)))
                If Not file.StartsWith(root) OrElse Not IO.File.Exists(file) Then
                    Send(stream, "404 Not Found", "", Text.Encoding.ASCII.GetBytes("Not found"), 0)
                    Exit Sub
                End If
                Dim body() As Byte = IO.File.ReadAllBytes(file)
                Dim range As String = Nothing
                If headers.TryGetValue("Range", range) AndAlso range.StartsWith("bytes=") Then
                    ' Only the first number of the Range header is read, so bytes=100-199 still
                    ' gets everything from byte 100 to the end, unlike a real HTTP server, which
                    ' sends just the bytes asked for.
                    Dim start As Long = CLng(range.Substring(6).Split("-"c)(0))
                    If start >= body.Length Then
                        Send(stream, "416 Requested Range Not Satisfiable", "Content-Range: bytes */" & body.Length & vbCrLf, New Byte() {}, 0)
                    Else
                        Send(stream, "206 Partial Content", "Content-Range: bytes " & start & "-" & (body.Length - 1) & "/" & body.Length & vbCrLf, body, CInt(start))
                    End If
                Else
                    Send(stream, "200 OK", "", body, 0)
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine("Web stand-in: " & ex.Message)
        End Try
    End Sub

    Private Shared Sub Send(ByVal stream As NetworkStream, ByVal status As String, ByVal extraHeaders As String, ByVal body() As Byte, ByVal start As Integer)
        Dim head As String = "HTTP/1.1 " & status & vbCrLf & "Accept-Ranges: bytes" & vbCrLf & extraHeaders & _
            "Content-Length: " & (body.Length - start) & vbCrLf & "Connection: close" & vbCrLf & "Proxy-Connection: close" & vbCrLf & vbCrLf
        Dim headBytes() As Byte = Text.Encoding.ASCII.GetBytes(head)
        stream.Write(headBytes, 0, headBytes.Length)
        stream.Write(body, start, body.Length - start)
    End Sub
End Class
