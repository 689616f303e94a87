' Downloads a URL into a file on a worker thread, resuming from the bytes already on disk with an
' HTTP range request, and reports progress and a final status through the delegate given to the
' constructor. StartToFile sets the target and starts beginDataTransfer, which opens or appends
' the file through CheckFileStream, gets the response from establishRequest, then copies buffers
' to the file until the stream ends or a pause is set. The flags downloading, paused, completed
' and userCancel are shared between the caller's thread and the worker, and decide which final
' status the worker's Finally block reports.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports PluginBase.PluginBase
Public Class clsDownload
    Dim gDownloadFrom As String
    Dim gDownloadTo As String
    ''' <summary>
    ''' Total expected length; -1 means unknown, and it is set from the reply length plus the bytes
    ''' already on disk.
    ''' </summary>
    Dim sizeOfData As Long = -1
    ''' <summary>
    ''' Also the offset sent as the range start by establishRequest, and it grows with every write.
    ''' </summary>
    Dim currentSize As Long = 0 'can't be more than 2gb or could be a problem!
    Dim dlFile As Stream
    Public downloading, paused As Boolean
    Dim completed As Boolean = False
    ''' <summary>
    ''' Set by CancelDownload; checked when the worker starts and in its Finally so a cancel is
    ''' reported as DownloadCancelled rather than as an error.
    ''' </summary>
    Dim userCancel As Boolean
    Dim downloadThread As Thread
    ''' <summary>
    ''' Called with p_CallData, a status, a percent and a progress object, both for progress and for
    ''' the final status, mostly from the worker thread.
    ''' </summary>
    Dim p_CallOnChange As UpdateProgressDelegate
    Dim p_CallData As videoItem
    ''' <summary>
    ''' Only stores the settings; nothing is requested until StartToFile.
    ''' </summary>
    Public Sub New(ByVal URL As String, ByVal updateFunction As UpdateProgressDelegate, ByVal updateData As videoItem, Optional ByVal IsStream As Boolean = False)
        p_CallOnChange = updateFunction
        p_CallData = updateData
        gDownloadFrom = URL
        downloading = False
    End Sub

    Public Sub StartToFile(ByVal File As String)
        Log("Download from " & gDownloadFrom & " to " & File)
        gDownloadTo = File
        startDownload()
    End Sub

    ''' <summary>
    ''' An existing target is appended to and its length taken as already downloaded, with the total
    ''' reset to unknown so the next reply sets it; once a stream is open this does nothing, so a
    ''' resume keeps the stream left open by a pause.
    ''' </summary>
    Public Sub CheckFileStream()
        If dlFile Is Nothing Then
            If File.Exists(gDownloadTo) Then
                currentSize = FileLen(gDownloadTo)
                sizeOfData = -1
                dlFile = File.Open(gDownloadTo, FileMode.Append)
            Else
                dlFile = File.Create(gDownloadTo)
                Log("Truncating HERE 1")
            End If
        End If
    End Sub

    ''' <summary>
    ''' While the worker runs, the flags are set and the thread aborted, and the worker's Finally
    ''' then closes the file and reports the cancel; abort failures are ignored.
    ''' </summary>
    Public Sub CancelDownload()
        If downloading Then
            userCancel = True
            downloading = False
            Try
                downloadThread.Abort()
            Catch ex As Exception
            End Try
        Else
            ' Also before any start, or before the worker has opened the file: the worker then
            ' sees userCancel and ends without downloading.
            userCancel = True
            ' No worker Finally will run here, so a stream kept open by a pause is closed and the
            ' cancel is reported directly from the caller's thread.
            If dlFile IsNot Nothing Then dlFile.Close()
            p_CallOnChange(p_CallData, UpdateProgressStatusType.DownloadCancelled, 0, Nothing)
        End If
    End Sub

    Private Sub startDownload()
        downloadThread = New Thread(New ThreadStart(AddressOf beginDataTransfer))
        downloadThread.Start()
    End Sub

    ''' <summary>
    ''' Static locals keep their values between calls, so bytes accumulate until more than 500 ms
    ''' have passed; the speed is then bytes per millisecond, averaged with clsAverager over the
    ''' last ten measurements, for example 300000 bytes in 600 ms gives 500; between measurements
    ''' the last value is returned.
    ''' </summary>
    Private Function CalculateSpeed(ByVal addBytes As Long) As Long
        Static lastCheck As DateTime = Now
        Static lastSpeed As Long = 0
        Static bytesSinceCheck As Long = 0
        Static averager As New clsAverager

        ' At least 1 ms, so the division below never divides by zero.
        Dim elapsed As Long = Math.Max(1, Now.Subtract(lastCheck).TotalMilliseconds)
        bytesSinceCheck += addBytes
        If elapsed > 500 Then
            lastSpeed = bytesSinceCheck / elapsed
            bytesSinceCheck = 0
            lastCheck = Now
            lastSpeed = averager.GetAverage(CInt(lastSpeed))
        End If
        Return lastSpeed
    End Function

    Private Sub beginDataTransfer()
        ' A finished or cancelled download is never restarted by resume.
        If completed Or userCancel Then Exit Sub
        downloading = True
        Dim res As System.Net.HttpWebResponse = Nothing
        Try
            Dim bufferSize As Integer = ProjectSettings.Settings.downloadBufferSize
            Dim buffer() As Byte
            Dim bytesRead As Integer
            Dim updateFreq As Integer = ProjectSettings.Settings.downloadUpdateFreq
            Dim updateCounter As Integer = 0
            ' This array has bufferSize + 1 elements, but each Read fills at most bufferSize of
            ' them.
            buffer = New Byte(bufferSize) {}
            ' Starts at 1 so the loop runs at least once.
            bytesRead = 1
            Dim speed As Long = 0

            CheckFileStream()
            res = establishRequest()
            ' A reply without a length (chunked) leaves the size unknown, -1.
            If sizeOfData = -1 And res.ContentLength <> -1 Then
                ' Must follow establishRequest, which may have reset currentSize to 0; for example
                ' 4000 bytes on disk and a 6000-byte reply give 10000.
                sizeOfData = res.ContentLength + currentSize
            End If

            ' The first call on this instance starts the speed clock.
            CalculateSpeed(0)
            While bytesRead > 0 And Not paused
                bytesRead = res.GetResponseStream().Read(buffer, 0, bufferSize)
                speed = CalculateSpeed(bytesRead)
                dlFile.Write(buffer, 0, bytesRead)
                currentSize += bytesRead
                ' A report goes out on the first buffer, then every updateFreq + 1 buffers; with
                ' updateFreq 4 that is buffers 1, 6, 11 and so on.
                updateCounter -= 1
                If updateCounter < 0 Then
                    updateCounter = updateFreq
                    ' This avoids dividing by zero when the length is empty; an unknown length gives 0 %.
                    If sizeOfData = 0 Then sizeOfData = 1
                    Dim progress As dlProgressChanged
                    ' For example 2500 of 10000 bytes gives 25.
                    Dim percent As Integer = If(sizeOfData = -1, 0, CInt(currentSize / sizeOfData * 100))
                    progress = New dlProgressChanged(percent, currentSize, sizeOfData, speed)
                    If Not paused Then
                        p_CallOnChange(p_CallData, UpdateProgressStatusType.Downloading, percent, progress)
                    End If
                End If
            End While
            dlFile.Flush()
            checkDownloadComplete()
        Catch ae As Threading.ThreadAbortException
            Log("Download Thread is ending")
        Catch we As WebException
            If we.Response IsNot Nothing Then we.Response.Close()
            ' A server answers this way when the requested start is at or past the end of the
            ' file, so the file on disk is taken as whole.
            If we.Message.Contains("Requested Range Not Satisfiable") Then
                Log("File already complete..")
                completed = True
            Else
                Log("Download error : " & we.ToString)
            End If
        Catch ex As Exception

        Finally
            downloading = False
            ' A paused download keeps its stream open and reports nothing, so a later resume
            ' appends to the same file.
            If Not paused Then
                If dlFile IsNot Nothing Then dlFile.Close()
                If userCancel Then
                    p_CallOnChange(p_CallData, UpdateProgressStatusType.DownloadCancelled, 0, Nothing)
                Else
                    If completed Then
                        p_CallOnChange(p_CallData, UpdateProgressStatusType.DownloadComplete, 0, Nothing)
                    Else
                        p_CallOnChange(p_CallData, UpdateProgressStatusType.DownloadError, 0, Nothing)
                    End If
                End If
            End If
            ' Last, as closing may wait: a resume started meanwhile must not change what was decided above.
            If res IsNot Nothing Then res.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Requests the bytes from currentSize on; ranges count as supported if the server sends
    ''' Accept-Ranges or Content-Range in bytes, or answers 206.
    ''' </summary>
    Private Function establishRequest() As System.Net.HttpWebResponse
        Dim req As System.Net.HttpWebRequest = System.Net.WebRequest.Create(gDownloadFrom)
        req.AddRange(CInt(currentSize))
        req.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 5.1; en-US; rv:1.8.0.6) Gecko/20060111 Firefox/1.5.0.6"
        Dim res As System.Net.HttpWebResponse
        Dim supportsRange As Boolean

        res = req.GetResponse
        If res.Headers(HttpResponseHeader.AcceptRanges) IsNot Nothing AndAlso res.Headers(HttpResponseHeader.AcceptRanges) = "bytes" Then
            supportsRange = True
        End If

        If res.Headers(HttpResponseHeader.ContentRange) IsNot Nothing AndAlso res.Headers(HttpResponseHeader.ContentRange).StartsWith("bytes") Then
            supportsRange = True
        End If

        If res.StatusCode = HttpStatusCode.PartialContent Then
            supportsRange = True
        End If

        If supportsRange = False Then
            Log("server does not allow range1111")
        End If

        ' A whole file (no range honoured) as long as the one on disk: the file is already there.
        If res.StatusCode <> HttpStatusCode.PartialContent And res.ContentLength = currentSize Then
            completed = True
            res.Close()
            ' The generic Catch in beginDataTransfer takes this exception, and because completed
            ' is set its Finally reports DownloadComplete.
            Throw New Exception
        End If

        'if server does not allow partial content, then truncate and start from start
        If supportsRange = False Then
            ' Reopening with FileMode.Create empties the file, and the zeroed size makes the whole
            ' reply be written from the start.
            dlFile.Close()
            dlFile = File.Open(gDownloadTo, FileMode.Create)
            currentSize = 0
        End If

        Return res
    End Function

    Private Sub checkDownloadComplete()
        ' With an unknown length the end of the stream, unless paused, is the end of the file.
        If sizeOfData = currentSize Or (sizeOfData = -1 And Not paused) Then completed = True
    End Sub

    ''' <summary>
    ''' Acts as a toggle: while running, it sets paused and aborts the worker; while paused and
    ''' idle, it clears the flag and starts a new worker that resumes from currentSize; a worker
    ''' that is still ending makes the request be ignored.
    ''' </summary>
    Public Sub pauseDownload()
        If downloading And Not paused Then
            paused = True
            downloadThread.Abort()
        ElseIf paused And Not downloading Then
            paused = False
            If Not downloading Then
                downloadThread = New Thread(New ThreadStart(AddressOf beginDataTransfer))
                downloadThread.Start()
            End If
        Else
            Log("Ignoring pause request, currently in a process")
        End If
    End Sub

    ''' <summary>
    ''' A snapshot sent with each Downloading report: percent, bytes on disk, total size (-1 when
    ''' unknown) and speed in bytes per millisecond.
    ''' </summary>
    Public Class dlProgressChanged
        Inherits EventArgs
        Public percentage As Integer
        Public totalSize, ReceivedSize, speed As Long
        Sub New(ByVal p_percent As Integer, ByVal p_received As Long, ByVal p_totalSize As Long, ByVal p_speed As Long)
            percentage = p_percent
            ReceivedSize = p_received
            totalSize = p_totalSize
            speed = p_speed
        End Sub
    End Class
    
End Class
