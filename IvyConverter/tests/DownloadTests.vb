''' <summary>A video from the list to the library: download, encode, output, and pause, cancel and errors on the way.</summary>
<Collection("Client")>
Public Class DownloadTests
    Private ReadOnly form As Client = TestApp.OpenClient()

    <Fact>
    Public Sub ADownloadedVideoIsEncodedIntoTheVideosFolderAndTheLibrary()
        ShowTab(form, "newest", 5)
        ' The item is read before the click so the download manager can be asked about the same
        ' video later.
        Dim sunset As PluginBase.PluginBase.videoItem = Read(Function() Item("Sunset over the bay"))
        Run(Sub() ClickFor(form.btnDownload, "Sunset over the bay"))
        ' Downloading and then encoding put the result in VideosDir as a non-empty .mp4.
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(sunset)))
        Dim final As String = mdlDownloadManager.GetFinalPath(sunset)
        Assert.Equal(VideosDir, Path.GetDirectoryName(final))
        Assert.EndsWith(".mp4", final)
        Assert.True(New FileInfo(final).Length > 0)
        ' Completed counts only once the item has also left the queue. And doesn't short-circuit,
        ' so both conditions are evaluated on each poll.
        Assert.True(WaitUntil(Function() Status("Sunset over the bay") = "Completed" And Not mdlDownloadManager.IsInQueue(sunset)))
        Assert.Contains(final, Read(Function() mdlLibrary.getLibrary().Cast(Of mdlLibrary.libraryItem).Select(Function(i) i.filename).ToList()))
        Run(Sub()
                ' Column 3 of a row holds its status, and both summary counts are back to 0 after
                ' completion.
                Assert.Equal("Completed", Row(form.currentList, "Sunset over the bay").SubItems(3).Text)
                Assert.Equal(0, form.slSummaryList.getDownloadCount())
                Assert.Equal(0, form.slSummaryList.getEncodeCount())
            End Sub)
        ' Reloading the tab marks an already downloaded video as Previously Downloaded.
        ShowTab(form, "newest", 5)
        Assert.Equal("Previously Downloaded", Read(Function() Row(form.currentList, "Sunset over the bay").SubItems(3).Text))
        ' Watch is on while a downloaded row is selected, and off again once a Ctrl-click takes that row out
        Run(Sub()
                SelectRows(form.currentList, 0, 3)
                Assert.True(form.btnWatch.Enabled)
                ' Clears row 0's private Selected field and then invokes the list's private
                ' SelectionChanged through reflection, to mimic the Ctrl-click. Watch turns off,
                ' so the rows still selected hold no downloaded video.
                form.currentList.Items(0).GetType().GetField("Selected", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form.currentList.Items(0), False)
                GetType(GlacialComponents.Controls.GlacialList).GetMethod("SelectionChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.currentList, Nothing)
                Assert.False(form.btnWatch.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheOutputStepRenamesForThePSPAndAddsToITunes()
        ShowTab(form, "newest", 5)
        Dim harbour As PluginBase.PluginBase.videoItem = Read(Function() Item("Harbour at dawn"))
        ' PSP rename number 42 gives MAQ00042.MP4, padded to five digits, and the counter then
        ' moves on to 43.
        Settings.PSPRename = True
        Settings.PSPRenameNumber = 42
        Settings.AddToItunes = True
        Try
            Run(Sub() ClickFor(form.btnDownload, "Harbour at dawn"))
            Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(harbour)))
            Assert.Equal(Path.Combine(VideosDir, "MAQ00042.MP4"), mdlDownloadManager.GetFinalPath(harbour))
            Assert.Equal(43, Settings.PSPRenameNumber)
            ' With AddToItunes on, the renamed path is listed in iTunesLibrary.txt.
            Assert.Contains(Path.Combine(VideosDir, "MAQ00042.MP4"), File.ReadAllLines(Path.Combine(AppDir, "iTunesLibrary.txt")))
        Finally
            Settings.PSPRename = False
            Settings.AddToItunes = False
        End Try
    End Sub

    <Fact>
    Public Sub APausedDownloadResumesFromTheBytesOnDiskWithinTheDownloadLimit()
        ShowTab(form, "newest", 5)
        Dim forest As PluginBase.PluginBase.videoItem = Read(Function() Item("Forest walk"))
        ' A limit of 1 lets only one download run, so the second waits as Queued Download. The
        ' slow site keeps Forest walk running long enough to be paused.
        Settings.DownloadLimit = 1
        Dim slow As LocalWeb = SlowSite()
            Try
                Run(Sub() ClickFor(form.btnDownload, "Forest walk"))
                Assert.True(WaitUntil(Function() Status("Forest walk") = "Downloading"))
                ShowTab(form, "toprated", 2)
                Run(Sub() ClickFor(form.btnDownload, "City lights"))
                Assert.True(WaitUntil(Function() Status("City lights") = "Queued Download"))
                Assert.Equal(2, Read(Function() form.slSummaryList.getDownloadCount()))
                Run(Sub()
                        showDownloadList()
                        SelectRows(form.downloadList, form.downloadList.Items.Cast(Of GlacialComponents.Controls.GLItem).ToList().IndexOf(Row(form.downloadList, "Forest walk")))
                        form.btnDownloadPause.PerformClick()
                        ' Pause shows Paused at once on the UI thread, while the queue reports it
                        ' paused only later.
                        Assert.Equal("Paused", Status("Forest walk"))
                    End Sub)
                Assert.True(WaitUntil(Function() mdlQueues.IsDownloadPaused(forest)))
                Dim onDisk As Long = New FileInfo(mdlDownloadManager.GetDownloadPath(forest)).Length
                ' Pausing does not hand the free slot to the waiting download.
                Assert.Equal("Queued Download", Read(Function() Status("City lights")))
                Run(Sub()
                        form.btnDownloadPause.PerformClick()
                        Assert.Equal("Resuming", Status("Forest walk"))
                    End Sub)
                Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(forest)))
                ' Pairs each request with its Range header by index and keeps the non-empty
                ' headers of forest.flv requests. The resumed request must start at or past the
                ' bytes on disk: Substring(6) drops "bytes=" and TrimEnd drops the dash, so
                ' bytes=40960- gives 40960.
                Dim forestRanges As List(Of String) = slow.Requests.Select(Function(url, i) If(url.EndsWith("forest.flv"), slow.RangeHeaders(i), Nothing)).Where(Function(r) r IsNot Nothing).ToList()
                Assert.Equal(2, forestRanges.Count)
                Assert.InRange(CLng(forestRanges(1).Substring(6).TrimEnd("-"c)), onDisk, Long.MaxValue)
                Assert.True(WaitUntil(Function() Status("City lights") = "Completed"))
            Finally
                EndSlowSite(slow)
            End Try
    End Sub

    <Fact>
    Public Sub WaitingAndRunningDownloadsAreCancelledAndTheQueueIsSaved()
        ' With one download slot, Night swim waits behind Cat and the box. The Yes answer is
        ' arranged for the question that switching to the afterdark list raises.
        Settings.DownloadLimit = 1
        Dim slow As LocalWeb = SlowSite()
            Try
                ShowTab(form, "toprated", 2)
                Run(Sub() ClickFor(form.btnDownload, "Cat and the box"))
                Assert.True(WaitUntil(Function() Status("Cat and the box") = "Downloading"))
                AnswerDialog("Yes")
                Run(Sub() ClickHeaderButton(form.topList, "afterdark"))
                Assert.True(WaitUntil(Function() form.currentList.Count = 1 And Not form.loadingIndicator.Active))
                Run(Sub() ClickFor(form.btnDownload, "Night swim"))
                Assert.True(WaitUntil(Function() Status("Night swim") = "Queued Download"))
                ' SaveQueues writes both the running and the waiting download into QueueState,
                ' found here by their clip file names.
                mdlQueues.SaveQueues()
                Assert.Contains("cat.flv", Settings.QueueState)
                Assert.Contains("night.flv", Settings.QueueState)
                Run(Sub() ClickFor(form.btnCancel, "Night swim"))
                Assert.True(WaitUntil(Function() Status("Night swim") = "Cancelled"))
                Run(Sub()
                        showDownloadList()
                        SelectRows(form.downloadList, form.downloadList.Items.Cast(Of GlacialComponents.Controls.GLItem).ToList().IndexOf(Row(form.downloadList, "Cat and the box")))
                        form.btnDownloadCancel.PerformClick()
                    End Sub)
                Assert.True(WaitUntil(Function() Status("Cat and the box") = "Cancelled"))
                ' Night swim was cancelled while waiting, so freeing the slot by cancelling Cat
                ' and the box must not start it.
                Assert.False(mdlDownloadManager.IsDownloaded(Read(Function() Item("Night swim"))))
                Run(Sub()
                        ' downloadListClean takes the cancelled rows out of the download list, and
                        ' the summary count drops to 0.
                        downloadListClean()
                        Assert.Null(Row(form.downloadList, "Cat and the box"))
                        Assert.Equal(0, form.slSummaryList.getDownloadCount())
                    End Sub)
            Finally
                EndSlowSite(slow)
            End Try
    End Sub

    <Fact>
    Public Sub AMissingSourceIsUnavailableAndAMissingClipAnError()
        ShowTab(form, "newest", 5)
        ' A removed source ends as Unavailable Download and a missing clip as Error Downloading;
        ' neither stays queued or counted.
        Run(Sub() ClickFor(form.btnDownload, "A removed video", "A video without its clip"))
        Assert.True(WaitUntil(Function() Status("A removed video") = "Unavailable Download" And Status("A video without its clip") = "Error Downloading"))
        Run(Sub()
                Assert.Equal("Unavailable Download", Row(form.currentList, "A removed video").SubItems(3).Text)
                Assert.False(mdlDownloadManager.IsInQueue(Item("A video without its clip")))
                Assert.Equal(0, form.slSummaryList.getDownloadCount())
            End Sub)
    End Sub
End Class
