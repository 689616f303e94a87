' Fetches web pages over HTTP and keeps plain replies as text files in a cache directory, named by
' a hash of the URL. GetURLCache is the entry point: it serves a cached file when one exists and
' is fresh and no cookie or post was given. Otherwise it calls GetURLActual, which downloads,
' unzips gzip replies, decodes the bytes and, for plain requests, stores the text through
' WriteCache. SetCacheDirectory must run before any cache call, since every cache path is built
' from CacheDIR.
Imports System.Text
Imports System.Net
Imports System.IO.Compression
Imports System.IO

Public Module mdlWeb
    Private CacheDIR As String
    ''' <summary>
    ''' Gates expiry in CheckCache; while True, a file past its age is deleted instead of being
    ''' reported as cached.
    ''' </summary>
    Private DeleteOldFiles As Boolean = True
    Public Sub SetCacheDirectory(ByVal Dir As String)
        CacheDIR = Dir
    End Sub
    ''' <summary>
    ''' Goes through CheckCache, which creates the directory and may itself delete an expired file
    ''' before this Delete runs; delete errors are logged, not thrown.
    ''' </summary>
    Public Sub RemoveFromCache(ByVal URL As String)
        Dim s As String = GetCacheFileName(URL)
        If CheckCache(URL) Then
            Try
                System.IO.File.Delete(s)
            Catch ex As Exception
                Log("RemoveFromCache : " & ex.ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' True only for a file that exists and is not expired. Example: with CacheExpireMinutes 60 and
    ''' a file written at 10:00, a check at 11:01 finds 11:00 &lt; 11:01, deletes the file and
    ''' returns False.
    ''' </summary>
    Private Function CheckCache(ByVal URL As String) As Boolean
        Dim s As String = GetCacheFileName(URL)

        If Not System.IO.Directory.Exists(CacheDIR) Then
            System.IO.Directory.CreateDirectory(CacheDIR)
        End If

        If System.IO.File.Exists(s) Then
            If System.IO.File.GetLastWriteTime(s).AddMinutes(ProjectSettings.Settings.CacheExpireMinutes) < Now And DeleteOldFiles Then
                System.IO.File.Delete(s)
                Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Uses the default MakeMD5 form: Base64 of the 16-byte hash is 24 characters, and stripping
    ''' '=', '+' and '/' leaves at most 22 letters and digits, so the name suits the file system.
    ''' </summary>
    Private Function GetCacheFileName(ByVal URL As String) As String
        Return CacheDIR & "\" & MakeMD5(URL) & ".srch"
    End Function
    ''' <summary>
    ''' Returns "" when no file exists; StreamReader's default UTF-8 reading matches the default
    ''' encoding StreamWriter uses in WriteCache.
    ''' </summary>
    Private Function GetCacheVersion(ByVal URL As String) As String
        Dim s As String = GetCacheFileName(URL)
        If System.IO.File.Exists(s) Then
            Using sr As New System.IO.StreamReader(s)
                Return sr.ReadToEnd
            End Using
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Any exception on the way, such as a failed directory creation, is logged and turned into "".
    ''' </summary>
    Public Function GetURLCache(ByVal URL As String, _
                                Optional ByVal EncodingUsed As System.Text.Encoding = Nothing, _
                                Optional ByVal cookie As String = "", _
                                Optional ByVal post As String = "") As String
        Try
            If CheckCache(URL) And (cookie = "" And post = "") Then
                Log("Getting From Cache: " & URL)
                Return GetCacheVersion(URL)
            Else
                GetURLCache = GetURLActual(URL, EncodingUsed, cookie, post)
            End If
        Catch ex As Exception
            Log("GetURLCache : " & ex.ToString)
            Return ""
        End Try
    End Function
  
    ''' <summary>
    ''' Overwrites any earlier file for the same URL; empty text writes nothing, so an empty reply
    ''' never leaves a cache entry.
    ''' </summary>
    Public Sub WriteCache(ByVal URL As String, ByVal ToWrite As String)
        If Len(ToWrite) > 0 Then
            Dim s As String = GetCacheFileName(URL)
            Dim sw As New System.IO.StreamWriter(s)
            sw.Write(ToWrite)
            sw.Close()
        End If
    End Sub
    ''' <summary>
    ''' Rewinds first, since the caller's stream may sit at its end; leaveOpen True keeps
    ''' CompressedObj usable after the GZipStream is disposed.
    ''' </summary>
    Private Function GetFromGZIP(ByVal CompressedObj As MemoryStream) As Byte()
        CompressedObj.Position = 0
        Using decompressStream As New GZipStream(CompressedObj, _
                              CompressionMode.Decompress, True)
            Using decompressed As New MemoryStream()
                decompressStream.CopyTo(decompressed)
                decompressStream.Close()
                Return decompressed.ToArray()
            End Using
        End Using
    End Function
    Private Function GetURLActual(ByVal Url As String, _
                                  Optional ByVal EncodingUsed As System.Text.Encoding = Nothing, _
                                  Optional ByVal cookie As String = "", _
                                  Optional ByVal post As String = "") As String
        ' Without a given encoding, bytes are decoded with the platform default, not by any
        ' charset the server names.
        If EncodingUsed Is Nothing Then EncodingUsed = Encoding.Default

        Dim holder() As Byte
        Dim ret As String = ""

        Dim client As New WebClient
        If cookie <> "" Then
            client.Headers.Add(System.Net.HttpRequestHeader.Cookie, cookie)
            client.Headers.Add(System.Net.HttpRequestHeader.AcceptEncoding, "gzip")
        End If
        client.Headers.Add(System.Net.HttpRequestHeader.AcceptEncoding, "gzip")
        client.Headers.Add(System.Net.HttpRequestHeader.UserAgent, "Mozilla/5.0 (Windows; U; Windows NT 5.1; rv:1.7.3)")
        Try
            Log("BaseFunctions GetURL: Ready to download: " & Url)
            holder = client.DownloadData(Url)
            ' String.Concat turns a missing Content-Encoding header (Nothing) into "", so Contains
            ' does not throw.
            If String.Concat(client.ResponseHeaders(System.Net.HttpResponseHeader.ContentEncoding)).Contains("gzip") Then
                holder = GetFromGZIP(New MemoryStream(holder))
            End If
            ret = EncodingUsed.GetString(holder)
            Log("BaseFunctions GetURL: Download complete: " & Url)
        Catch ex As Exception
            Log("BaseFunctions GetURL: Could not Download: " & ex.Message)
        End Try
        ' On a failed download ret is still "", and WriteCache skips it, so no empty cache file is
        ' written. A reply to a cookie or post is not cached: a plain request may get another page.
        If cookie = "" And post = "" Then WriteCache(Url, ret)

        Return ret
    End Function
    ''' <summary>
    ''' Hex mode hashes ASCII bytes and gives 32 lowercase hex digits; the default mode hashes
    ''' UTF-16 bytes, so the two modes give unrelated values for the same text. Empty input returns
    ''' "" in both.
    ''' </summary>
    Public Function MakeMD5(ByVal SourceText As String, Optional ByVal inHex As Boolean = False) As String

        If inHex = True Then
            If Len(SourceText) = 0 Then Return ""
            Dim MD5Source As New System.Text.ASCIIEncoding()
            Dim MD5Bytes As Byte() = MD5Source.GetBytes(SourceText)
            Dim MD5CSPv As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim MD5Value As Byte() = MD5CSPv.ComputeHash(MD5Bytes)
            Dim r As String = ""
            'build the Md5 hash string in hex
            For Each b As Byte In MD5Value
                r &= b.ToString("x2")
            Next b
            Return r
        Else

            If Len(SourceText) = 0 Then Return ""
            Dim MD5Source As New System.Text.UnicodeEncoding()
            Dim MD5Bytes As Byte() = MD5Source.GetBytes(SourceText)
            Dim MD5CSPv As New System.Security.Cryptography.MD5CryptoServiceProvider()
            Dim MD5Value As Byte() = MD5CSPv.ComputeHash(MD5Bytes)
            Dim RegEx As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")
            Dim r As String = Convert.ToBase64String(MD5Value)
            Return RegEx.Replace(r, "")

        End If
    End Function
End Module
