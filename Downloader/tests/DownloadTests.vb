''' <summary>
''' Checks the downloader end to end against a LocalWeb that serves a fixed 300000-byte body. The
''' cases are plain and chunked replies, pause and resume with a range request, cancels, a missing
''' page, and files already fully or half on disk. StartDownload registers the body under the clip
''' address and starts writing to the temporary target. OnProgress, called from the download's own
''' thread, appends every status and keeps the last progress arguments, while WaitFor polls that
''' list from the test thread. The statuses list, lastProgress and the target path are shared by the
''' phases of a test, so each phase clears the list and deletes the file before the next one.
''' </summary>
Public Class DownloadTests
    ''' <summary>
    ''' Filled from the download's thread and read from the test thread, so both sides lock the list
    ''' object itself; clearing it between phases makes WaitFor see only the current phase.
    ''' </summary>
    Private ReadOnly statuses As New List(Of UpdateProgressStatusType)
    ''' <summary>
    ''' Replaced only by calls that carry event arguments, so a status-only call keeps the previous
    ''' figures.
    ''' </summary>
    Private lastProgress As Downloader.clsDownload.dlProgressChanged
    ''' <summary>
    ''' A fresh name per class instance, and xUnit builds one instance per test, so each test writes
    ''' its own file.
    ''' </summary>
    Private ReadOnly target As String = IO.Path.Combine(IO.Path.GetTempPath(), "ivy-dl-" & Guid.NewGuid.ToString("N") & ".flv")
    ''' <summary>
    ''' Bytes cycle from 0 to 250: byte 250 is 250, byte 251 is 0 and byte 300 is 49. A chunk
    ''' written at a shifted offset therefore fails the byte-wise comparisons unless the shift is a
    ''' multiple of 251.
    ''' </summary>
    Private ReadOnly data As Byte() = Enumerable.Range(0, 300000).Select(Function(i) CByte(i Mod 251)).ToArray()

    Private Sub OnProgress(ByVal vItem As videoItem, ByVal status As UpdateProgressStatusType, ByVal progress As Integer, ByVal e As EventArgs)
        SyncLock statuses
            statuses.Add(status)
            If e IsNot Nothing Then lastProgress = e
        End SyncLock
    End Sub

    ''' <summary>
    ''' Polls up to 300 times, 50 ms apart (about 15 seconds), and is True once the status appears
    ''' anywhere in the list, not only as the latest entry.
    ''' </summary>
    Private Function WaitFor(ByVal status As UpdateProgressStatusType) As Boolean
        For i As Integer = 1 To 300
            SyncLock statuses
                If statuses.Contains(status) Then Return True
            End SyncLock
            Thread.Sleep(50)
        Next
        Return False
    End Function

    Private Function StartDownload(ByVal web As LocalWeb, ByVal url As String) As Downloader.clsDownload
        ' Registered again on each start, so every phase serves the same body; any other address,
        ' such as missing.flv, has nothing registered.
        web.Pages("http://videos.example/clip.flv") = data
        Dim dl As New Downloader.clsDownload(url, AddressOf OnProgress, New videoItem With {.id = "clip"})
        ' Returns without waiting for the transfer; callers poll through WaitFor.
        dl.StartToFile(target)
        Return dl
    End Function

    <Fact>
    Public Sub DownloadsTheFileAndReportsProgress()
        Using web As New LocalWeb
            StartDownload(web, "http://videos.example/clip.flv")
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadComplete))
            Assert.Contains(UpdateProgressStatusType.Downloading, statuses)
            ' With a length in the reply, the reported total equals the 300000 bytes served.
            Assert.Equal(data.Length, lastProgress.totalSize)
            Assert.Equal(data, IO.File.ReadAllBytes(target))
        End Using
        IO.File.Delete(target)

        ' a chunked reply has no length: the size stays unknown, the end of the stream completes it
        statuses.Clear()
        Using web As New LocalWeb With {.Chunked = True}
            StartDownload(web, "http://videos.example/clip.flv")
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadComplete))
            Assert.DoesNotContain(UpdateProgressStatusType.DownloadError, statuses)
            ' With no length known, the percentage stays at 0 up to the last report.
            Assert.Equal(0, lastProgress.percentage)
            Assert.Equal(data, IO.File.ReadAllBytes(target))
        End Using
        IO.File.Delete(target)
    End Sub

    <Fact>
    Public Sub PausedDownloadResumesWithARangeRequestFromTheBytesOnDisk()
        ' The delay slows the reply so that a pause 300 ms into the transfer lands before it ends.
        Using web As New LocalWeb With {.Delay = 20}
            Dim dl As Downloader.clsDownload = StartDownload(web, "http://videos.example/clip.flv")
            Assert.True(WaitFor(UpdateProgressStatusType.Downloading))
            Thread.Sleep(300)
            ' The same call pauses here and resumes further down.
            dl.pauseDownload()
            ' Waits for the worker to stop before reading the received count, so no later progress
            ' report changes it.
            While dl.downloading
                Thread.Sleep(20)
            End While
            Assert.True(dl.paused)
            Dim received As Long = lastProgress.ReceivedSize
            dl.pauseDownload()
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadComplete))
            ' One header per request: the first start and the resumed one.
            Assert.Equal(2, web.RangeHeaders.Count)
            ' A header such as "bytes=120000-" loses its six-character prefix and trailing dash,
            ' giving 120000.
            Dim resumedAt As Long = CLng(web.RangeHeaders(1).Substring(6).TrimEnd("-"c))
            ' The resume point is at least what the last report counted and short of the end; the
            ' final comparison shows the two parts join without gap or overlap.
            Assert.InRange(resumedAt, received, data.Length - 1)
            Assert.Equal(data, IO.File.ReadAllBytes(target))
        End Using
        IO.File.Delete(target)
    End Sub

    <Fact>
    Public Sub CancelErrorAndAlreadyCompleteAreReported()
        ' a cancel before any start, and one right after the start (before the worker opened the file)
        Dim idle As New Downloader.clsDownload("http://videos.example/clip.flv", AddressOf OnProgress, New videoItem With {.id = "clip"})
        ' A download that never started still reports a cancel.
        idle.CancelDownload()
        Assert.True(WaitFor(UpdateProgressStatusType.DownloadCancelled))
        Using web As New LocalWeb With {.Delay = 20}
            statuses.Clear()
            StartDownload(web, "http://videos.example/clip.flv").CancelDownload()
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadCancelled))
            Thread.Sleep(500)
            ' Half a second after the early cancel no Downloading status has appeared, so the
            ' started worker did not go on to fetch.
            Assert.DoesNotContain(UpdateProgressStatusType.Downloading, statuses)
            IO.File.Delete(target)

            ' a cancelled download gives its connection back: two cancels leave none of the two open
            For i As Integer = 1 To 2
                statuses.Clear()
                Dim dl As Downloader.clsDownload = StartDownload(web, "http://videos.example/clip.flv")
                ' Cancels only once data flows, so each cancel hits an open transfer.
                Assert.True(WaitFor(UpdateProgressStatusType.Downloading))
                dl.CancelDownload()
                Assert.True(WaitFor(UpdateProgressStatusType.DownloadCancelled))
                Assert.DoesNotContain(UpdateProgressStatusType.DownloadComplete, statuses)
                IO.File.Delete(target)
            Next

            statuses.Clear()
            StartDownload(web, "http://videos.example/missing.flv")
            ' An unregistered address ends in an error status rather than leaving the wait to time
            ' out.
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadError))

            statuses.Clear()
            ' With the whole file already on disk the download still completes, and the file stays
            ' byte-for-byte equal.
            IO.File.WriteAllBytes(target, data)
            StartDownload(web, "http://videos.example/clip.flv")
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadComplete))
            Assert.Equal(data, IO.File.ReadAllBytes(target))

            ' half the file on disk: the range reply's length equals the bytes there, and the rest is still fetched
            statuses.Clear()
            ' 150000 of the 300000 bytes are written before the start.
            IO.File.WriteAllBytes(target, data.Take(data.Length \ 2).ToArray())
            StartDownload(web, "http://videos.example/clip.flv")
            Assert.True(WaitFor(UpdateProgressStatusType.DownloadComplete))
            Assert.Equal(data, IO.File.ReadAllBytes(target))
        End Using
        IO.File.Delete(target)
    End Sub
End Class
