''' <summary>The library view and the imports: local files, a URL, a URL from a second start, a DVD title.</summary>
<Collection("Client")>
Public Class LibraryTests
    Private ReadOnly form As Client = TestApp.OpenClient()

    ''' <summary>
    ''' Makes a two-second test clip with ffmpeg: a 160x120, 15 fps test pattern in FLV1 with a sine
    ''' tone in MP3 at 22050 Hz. Six hex digits of a GUID make the name unique, and -shortest ends
    ''' the clip with the shorter input.
    ''' </summary>
    Private Function NewClip(ByVal name As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), name & "-" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".flv")
        Process.Start("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=2:size=160x120:rate=15 -f lavfi -i sine=duration=2 -shortest -c:v flv1 -c:a mp3 -ar 22050 """ & file & """").WaitForExit()
        Return file
    End Function

    ''' <summary>
    ''' Imported files are looked up as video items whose id is the file path and whose site is
    ''' local.
    ''' </summary>
    Private Function Local(ByVal file As String) As PluginBase.PluginBase.videoItem
        Return New PluginBase.PluginBase.videoItem With {.id = file, .parentSite = "local"}
    End Function

    ''' <summary>
    ''' Finds the library tile whose Tag is the file path, or Nothing when no tile shows it.
    ''' </summary>
    Private Function Tile(ByVal file As String) As LibraryItemBox
        Return form.LibraryCont.libraryView.itemPanel.Controls.OfType(Of LibraryItemBox).FirstOrDefault(Function(t) CStr(t.Tag) = file)
    End Function

    <Fact>
    Public Sub ImportedFilesAreEncodedIntoTheLibraryAndItsTilesWatchedRenamedRemovedAndDeleted()
        Dim first As String = NewClip("Beach")
        Dim second As String = NewClip("Garden")
        ' The third path doesn't exist, and the assertion below checks that it gets no row at all.
        Run(Sub() form.ImportFiles({first, second, Path.Combine(Path.GetTempPath(), "no-such-file.flv")}))
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(Local(first)) And mdlDownloadManager.IsDownloaded(Local(second))))
        Dim beach As String = mdlDownloadManager.GetFinalPath(Local(first))
        Dim garden As String = mdlDownloadManager.GetFinalPath(Local(second))
        ' Both encoded files must appear in the library, matched by their final paths.
        Assert.True(WaitUntil(Function() mdlLibrary.getLibrary().Cast(Of mdlLibrary.libraryItem).Count(Function(i) i.filename = beach Or i.filename = garden) = 2))
        Assert.Null(Read(Function() Status("no-such-file")))

        Run(Sub()
                ' Clicking this point of the summary list opens the library view, which must hold
                ' one tile per library entry.
                ClickAt(form.slSummaryList, 20, 165)
                Assert.True(form.LibraryCont.Visible)
                Assert.Equal(mdlLibrary.getLibraryCount(), form.LibraryCont.libraryView.itemPanel.Controls.OfType(Of LibraryItemBox).Count)
                Dim beachTile As LibraryItemBox = Tile(beach)
                beachTile.RenameEntryToolStripMenuItem.PerformClick()
                beachTile.nameTextBox.Text = "Beach at noon"
                ' nameChanging is called with an Enter key, as if the user confirmed the typed
                ' name, and the library entry takes the new name.
                beachTile.nameChanging(Nothing, New KeyEventArgs(Keys.Enter))
                Assert.Equal("Beach at noon", mdlLibrary.getLibrary().Cast(Of mdlLibrary.libraryItem).First(Function(i) i.filename = beach).name)
                beachTile.WatchVideoToolStripMenuItem.PerformClick()
                ' Watch opens a Preview form, which is closed again at once.
                Dim player As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is Preview)
                Assert.NotNull(player)
                player.Close()
            End Sub)
        ' Remove and Delete both ask first. Remove takes the tile away but keeps the file, while
        ' Delete completely also removes the file from disk.
        AnswerDialog("Yes")
        Run(Sub() Tile(beach).RemoveEntryToolStripMenuItem.PerformClick())
        Assert.True(WaitUntil(Function() Tile(beach) Is Nothing))
        Assert.True(File.Exists(beach))
        AnswerDialog("Yes")
        Run(Sub() Tile(garden).DeleteCompletelyMenuItem.PerformClick())
        Assert.True(WaitUntil(Function() Tile(garden) Is Nothing))
        Assert.False(File.Exists(garden))
        ' Switches back to the list view so later tests start there.
        Run(Sub() showCurrentList())
    End Sub

    <Fact>
    Public Sub FilesDroppedOnTheLibraryJoinItAndItsPagesShowEachItemOnce()
        Dim clip As String = NewClip("Drop")
        Dim dropped As New List(Of String)
        ' One clip is copied 100 times under unique names, more than the 99 tiles of the first
        ' page, so the library needs a second page.
        For i As Integer = 1 To 100
            dropped.Add(Path.Combine(Path.GetDirectoryName(clip), "drop-" & Guid.NewGuid.ToString("N") & ".flv"))
            File.Copy(clip, dropped.Last)
        Next
        Run(Sub()
                ClickAt(form.slSummaryList, 20, 165)
                ' text dragged over the library is refused
                Dim text As New DragEventArgs(New DataObject(DataFormats.Text, "just text"), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
                GetType(Control).GetMethod("OnDragEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.LibraryCont.libraryView, New Object() {text})
                Assert.Equal(DragDropEffects.None, text.Effect)
                Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, dropped.ToArray()), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link)
                GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.LibraryCont.libraryView, New Object() {drop})
                ' The library may already hold entries from other tests, so page sizes are
                ' compared with the library count rather than with 100.
                Dim count As Integer = mdlLibrary.getLibraryCount()
                Assert.Equal(2, form.LibraryCont.page.maxPage)
                Dim firstTiles As List(Of LibraryItemBox) = form.LibraryCont.libraryView.itemPanel.Controls.OfType(Of LibraryItemBox).ToList()
                Dim firstPage As List(Of String) = firstTiles.Select(Function(t) CStr(t.Tag)).ToList()
                form.LibraryCont.page.goForwards()
                Dim secondPage As List(Of String) = form.LibraryCont.libraryView.itemPanel.Controls.OfType(Of LibraryItemBox).Select(Function(t) CStr(t.Tag)).ToList()
                ' the page change disposed every tile of the first page and kept the "No Videos" label
                Assert.True(firstTiles.All(Function(t) t.IsDisposed))
                Assert.False(form.LibraryCont.libraryView.noVideos.IsDisposed)
                Assert.Contains(form.LibraryCont.libraryView.noVideos, form.LibraryCont.libraryView.itemPanel.Controls.Cast(Of Control))
                Assert.Equal(99, firstPage.Count)
                ' The two pages share no item, together show every library entry, and include
                ' every dropped file.
                Assert.Empty(firstPage.Intersect(secondPage))
                Assert.Equal(count, firstPage.Count + secondPage.Count)
                Assert.Subset(firstPage.Concat(secondPage).ToHashSet(), dropped.ToHashSet())
                showCurrentList()
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportURLDownloadsThroughThePluginThatClaimsItAndRefusesAnythingElse()
        ' The page URL is expected to be claimed by the plugin named other, and its download is
        ' found by the URL as id.
        Dim page As New PluginBase.PluginBase.videoItem With {.id = "http://blog.example/holiday.html", .parentSite = "other"}
        Run(Sub() form.ImportURL("http://blog.example/holiday.html"))
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(page)))
        Dim rows As Integer = Read(Function() form.downloadList.Count)
        AnswerDialog("OK")
        ' Text that isn't a URL is refused with a message the OK answer dismisses, and no row is
        ' added.
        Run(Sub() form.ImportURL("holiday clip"))
        Assert.Equal(rows, Read(Function() form.downloadList.Count))
    End Sub

    <Fact>
    Public Sub AURLFromASecondStartIsDownloaded()
        Dim watch As New PluginBase.PluginBase.videoItem With {.id = "http://videos.example/watch/rain.html", .parentSite = "example"}
        ' The message client passes a command line to the running instance, as a second start
        ' would, and the URL is downloaded through the example plugin.
        Assert.True(New clsMessageClient().SendMessage("--minimized http://videos.example/watch/rain.html"))
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(watch)))
        ' a second server finding every port of its range taken stores no port of its own
        Dim taken As New List(Of Sockets.TcpListener)
        ' Occupies ports 55555 to 55570 on the loopback address; ports already in use fail to bind
        ' and are skipped.
        For port As Integer = 55555 To 55570
            Try
                taken.Add(New Sockets.TcpListener(IPAddress.Loopback, port))
                taken.Last.Start()
            Catch
            End Try
        Next
        Dim stored As Long = New clsMessageClient().GetPort()
        Try
            ' With the whole range taken, a new server stores no port, so the client still reads
            ' the port stored before.
            Call New clsMessageServer().StartServer()
            Assert.Equal(stored, New clsMessageClient().GetPort())
        Finally
            taken.ForEach(Sub(l) l.Stop())
        End Try
    End Sub

    <Fact>
    Public Sub ADVDTitleIsQueuedForEncodingWithItsProfile()
        ' An encoder limit of 0 keeps the DVD title waiting as Queued Encode, so its queue entry
        ' can be saved and checked.
        Settings.EncoderLimit = 0
        Try
            Run(Sub() mdlDownloadManager.AddDVD("Holiday DVD", 2, "default,mpeg4,16:9", "Auto Detect", "128", True))
            Assert.Equal("Queued Encode", Read(Function() Status("Holiday DVD - Title 2")))
            mdlQueues.SaveQueues()
            ' The profile string is kept as the item's URL and the format is dvdquick. Once &quot;
            ' is turned back into quotes, the arguments carry the title number, the audio id 128
            ' and a frame cap.
            Assert.Contains("<dlItemURl>default,mpeg4,16:9</dlItemURl>", Settings.QueueState)
            Assert.Contains("<format>dvdquick</format>", Settings.QueueState)
            Assert.Contains("dvd://2"" -aid 128 -frames ""3000", Settings.QueueState.Replace("&quot;", """"))
            ' The row's Tag is the queued video item that CancelItem takes.
            Run(Sub() mdlQueues.CancelItem(CType(Row(form.downloadList, "Holiday DVD - Title 2").Tag, PluginBase.PluginBase.videoItem)))
            Assert.Equal("Cancelled", Read(Function() Status("Holiday DVD - Title 2")))
        Finally
            Settings.EncoderLimit = 1
        End Try
    End Sub

    <Fact>
    Public Sub ADVDFolderTitleChosenInTheDVDDialogIsEncodedAtTheProfilesSizeAndTheQuickTestStopsAtItsFrameLimit()
        ' the drive "X:\" is a DVD-Video folder "X:" in the application folder, where the program runs mplayer
        Dim folder As String = Path.Combine(AppDir, "X:")
        ' Two PAL DVD titles are made, 130 and 3 seconds long, each a 352x288 test pattern with a
        ' tone.
        Dim title As String = Path.Combine(Path.GetTempPath(), "ivy-dvd-" & Guid.NewGuid.ToString("N") & ".mpg")
        Dim shortTitle As String = title & "-short.mpg"
        For Each made As KeyValuePair(Of String, Integer) In New Dictionary(Of String, Integer) From {{title, 130}, {shortTitle, 3}}
            Process.Start("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=" & made.Value & ":size=352x288:rate=25 -f lavfi -i sine=duration=" & made.Value & " -target pal-dvd -s 352x288 -b:v 500k """ & made.Key & """").WaitForExit()
        Next
        ' dvdauthor first adds both titles, with VIDEO_FORMAT=PAL giving the format, and then -T
        ' writes the table of contents. Reading standard error to the end waits for each run's
        ' output to finish.
        Dim author As New ProcessStartInfo("dvdauthor", "-o """ & folder & """ -t """ & title & """ -t """ & shortTitle & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        author.EnvironmentVariables("VIDEO_FORMAT") = "PAL"
        Process.Start(author).StandardError.ReadToEnd()
        author.Arguments = "-o """ & folder & """ -T"
        Process.Start(author).StandardError.ReadToEnd()
        Try
            ' The click runs on a background thread because the test has to drive the DVD dialog
            ' while that click's Run call is still in progress. The thread is joined after Encode
            ' is clicked.
            Dim opened As New Thread(Sub() Run(Sub() ClickAt(form.slSummaryList, 20, 145))) With {.IsBackground = True}
            opened.Start()
            Assert.True(WaitUntil(Function() Application.OpenForms.OfType(Of DVDEncode)().Any(Function(f) f.Visible)))
            Dim dialog As DVDEncode = Read(Function() Application.OpenForms.OfType(Of DVDEncode)().First())
            Run(Sub()
                    ' X:\ is added to the drive list by hand, and selecting it loads the folder's
                    ' titles into the title list.
                    dialog.driveList.Items.Add("X:\")
                    dialog.driveList.SelectedItem = "X:\"
                End Sub)
            Assert.True(WaitUntil(Function() dialog.titleSelect.Enabled And dialog.titleSelect.Items.Count > 1, 20))
            Assert.False(Read(Function() dialog.noDVDLbl.Visible))
            ' the shortest title's preview plays to its end, twice: the dialog answers after its player ended, and
            ' Play starts a new one
            Run(Sub() dialog.titleSelect.SelectedItem = dialog.titleSelect.Items.Cast(Of String).Single(Function(t) t.Contains(" - 3s")))
            Assert.True(WaitUntil(Function() dialog.btnPlay.Enabled, 20))
            For Each play As Integer In {1, 2}
                ' Play is clicked through the protected OnClick. Each poll asks the UI thread
                ' whether Pause is visible and fails if no answer comes within 10 seconds; the
                ' preview has ended once Pause is hidden.
                Run(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog.btnPlay, {EventArgs.Empty}))
                Dim ended As Boolean = False
                For i As Integer = 1 To 100
                    Dim asked As IAsyncResult = dialog.BeginInvoke(New Func(Of Boolean)(Function() dialog.btnPause.Visible))
                    Assert.True(asked.AsyncWaitHandle.WaitOne(10000), "the dialog no longer answers")
                    ended = Not CBool(dialog.EndInvoke(asked))
                    If ended Then Exit For
                    Thread.Sleep(200)
                Next
                Assert.True(ended)
            Next
            Run(Sub()
                    dialog.dvdname.Text = "Test DVD"
                    dialog.titleSelect.SelectedItem = dialog.titleSelect.Items.Cast(Of String).Single(Function(t) t.Contains(" - 130s"))
                End Sub)
            ' Encode becomes enabled after the long title is chosen, and the OK answer is arranged
            ' for the message Encode raises.
            Assert.True(WaitUntil(Function() dialog.goEncode.Enabled, 20))
            AnswerDialog("OK")
            Run(Sub() dialog.goEncode.PerformClick())
            opened.Join()
            Dim dvd As PluginBase.PluginBase.videoItem = Read(Function() CType(Row(form.downloadList, "Test DVD - Title 1").Tag, PluginBase.PluginBase.videoItem))
            Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(dvd), 180))
            Dim probe As New ProcessStartInfo("ffprobe", "-v error -select_streams v -show_entries stream=width,height:format=duration -of csv=p=0 """ & mdlDownloadManager.GetFinalPath(dvd) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Dim info() As String = Process.Start(probe).StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' ffprobe prints the video stream's width,height first and then the format's duration.
            ' The result must be 320x180 and last between 110 and 121 seconds, less than the
            ' 130-second title.
            Assert.Equal("320,180", info(0))
            Assert.InRange(Val(info(1)), 110, 121)
        Finally
            Directory.Delete(folder, True)
            File.Delete(title)
            File.Delete(shortTitle)
        End Try
    End Sub
End Class
