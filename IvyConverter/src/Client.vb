Imports System.IO
Imports ProjectSettings

''' <summary>
''' The main window: the site list and the summary list on the left; on the right the video list of the chosen
''' site, the downloads view or the library, with the buttons of each.
''' </summary>
Public Class Client
    ''' <summary>
    ''' Created in Client_Shown and closed in Client_FormClosing; it stays Nothing if the window
    ''' closes before it was shown.
    ''' </summary>
    Private WithEvents messageServer As clsMessageServer
    ''' <summary>
    ''' The calendar date of the last automate run; MinValue lets the first tick inside the set hour
    ''' run.
    ''' </summary>
    Private lastAutomateRun As Date = Date.MinValue

    Private Sub Client_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Set before anything else in Load, so the later steps that build paths from it see the
        ' application folder.
        mdlCommon.SetAppPath(Application.StartupPath)
        mdlPublic.CurClientForm = Me
        ' Logging starts only when the setting asks for it.
        If Settings.showLogInfo Then InitLogging()
        InitCache()
        Me.Text = Settings.ProjectName
        Me.Icon = getAppIcon()
        NotifyIcon.Icon = Me.Icon
        NotifyIcon.Text = Settings.ProjectName
        NotifyIcon.Visible = Settings.showInSystray
        ' The fallback thumbnail, stored under the key "default".
        thumbDefaults.Images.Add("default", Image.FromFile(Path.Combine(GetImagesFolder(), "default.png")))
        currentList.ImageList = thumbList

        listSetUp()
        downloadListSetup()
        updateSiteList()
        ' "[No Default]" is the setting's own text for no plugin; either it or an empty value
        ' shows the current list instead of switching site.
        If Settings.defaultPlugin <> "" And Settings.defaultPlugin <> "[No Default]" Then
            changePlugin(Settings.defaultPlugin)
        Else
            showCurrentList()
        End If
        ' The wizard is modal, so Load goes on only after it closes.
        If Settings.FirstRun Then Wizard.ShowDialog()
        ShowDemoDays()
        ClearCache()
        ' The update check runs on a background thread, so Load does not wait for it and the
        ' thread does not keep the process alive at exit.
        Dim updateThread As New Threading.Thread(Sub() Updates.CheckUpdates(False)) With {.IsBackground = True}
        updateThread.Start()
        ' The automate timer starts last, after the lists and sites are set up.
        tmrAutomate.Start()
    End Sub

    ''' <summary>
    ''' What calls back to the window through InvokeRequired starts once it is shown: under Mono InvokeRequired is
    ''' False until Load has returned, so callbacks during Load would run on their worker threads.
    ''' </summary>
    Private Sub Client_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RestoreQueues()
        ' The server starts only after the queue restore, so a URL sent by a second start is
        ' handled after the restored items.
        messageServer = New clsMessageServer
        messageServer.StartServer()
    End Sub

    Private Sub Client_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The queue is saved before ClearQueues empties it; the other order would store an empty
        ' queue.
        SaveQueues()
        ' Nothing when the window closes before Shown ran.
        If messageServer IsNot Nothing Then messageServer.CloseServer()
        ClearQueues()
        NotifyIcon.Visible = False
    End Sub

    ''' <summary>The queue that SaveQueues left in Settings.QueueState, put back into the queues.</summary>
    Private Sub RestoreQueues()
        ' An empty QueueState means nothing was saved.
        If Settings.QueueState = "" Then Exit Sub
        Try
            ' GenQueueSaveType is passed as an extra type so the ArrayList's elements can be read
            ' back as that type.
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ArrayList), New Type() {GetType(GenQueueSaveType)})
            Dim saved As ArrayList = CType(serializer.Deserialize(New StringReader(Settings.QueueState)), ArrayList)
            For Each savedItem As GenQueueSaveType In saved
                Dim item As New GenQueueItemType(savedItem, AddressOf mdlDownloadManager.UpdateProgress)
                ' A download item restarts from its URL. An encode item has no URL and passes
                ' dlItemURl as the third argument, the place StartLocalFile fills with an encoder
                ' profile.
                If item.Type = QueueItemType.Download Then
                    mdlDownloadManager.StartItem(item.vItem, item.dlItemURl)
                ElseIf item.Type = QueueItemType.Encode Then
                    mdlDownloadManager.StartItem(item.vItem, "", item.dlItemURl)
                End If
            Next
        Catch ex As Exception
            ' Any failure, such as malformed XML, is logged and ends the restore; items started
            ' before the failure keep running.
            Log("RestoreQueues : " & ex.ToString)
        End Try
    End Sub

    ''' <summary>An unregistered user sees the demo days and uses left; a registered one nothing.</summary>
    Public Sub ShowDemoDays()
        If RegisteredUser() Then
            lblDemo.Text = ""
        Else
            lblDemo.Text = "Demo: " & GetDemoDays() & " days and " & GetDemoUsesLeft() & " videos left"
        End If
    End Sub

#Region "Messages: a URL on the command line or from a second start"
    Private Sub messageServer_NewMessage(ByVal Message As String, ByVal Source As String) Handles messageServer.NewMessage
        ' Called on a worker thread, it re-posts itself with the same arguments to the window's
        ' thread and returns at once.
        If InvokeRequired Then
            BeginInvoke(New clsMessageServer.NewMessageType(AddressOf messageServer_NewMessage), Message, Source)
            Exit Sub
        End If
        ' the web addresses among the words; other arguments (switches) are left alone
        For Each word As String In Message.Split(New Char() {" "c, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If word.Contains("://") Then ImportURL(word) Else Log("Message : not a web address : " & word)
        Next
    End Sub

    ''' <summary>
    ''' A web address becomes an item of the site that getBaseSite names (SiteOtherPlugin when no plugin claims it)
    ''' and is downloaded; anything else is refused.
    ''' </summary>
    Public Sub ImportURL(ByVal url As String)
        url = url.Trim
        Dim parsed As Uri = Nothing
        If Not Uri.TryCreate(url, UriKind.Absolute, parsed) OrElse (parsed.Scheme <> Uri.UriSchemeHttp And parsed.Scheme <> Uri.UriSchemeHttps) Then
            MessageBox.Show("""" & url & """ is not a web address. Please enter the full address of a page with a video, starting with http://.", "Import URL", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim vItem As New PluginBase.PluginBase.videoItem
        vItem.id = url
        vItem.name = url
        ' getBaseSite picks the site from the address, and getPluginNiceName gives that site's
        ' display name.
        vItem.parentSite = getBaseSite(url)
        vItem.parentSiteNice = getPluginNiceName(vItem.parentSite)
        startDownload(vItem)
    End Sub

    ''' <summary>Local video files, each encoded into the videos folder and the library.</summary>
    Public Sub ImportFiles(ByVal files() As String)
        For Each file As String In files
            Dim vItem As New PluginBase.PluginBase.videoItem
            vItem.name = Path.GetFileNameWithoutExtension(file)
            vItem.id = file
            vItem.source = file
            vItem.parentSite = "local"
            vItem.parentSiteNice = "Local"
            ' Each file gets its own thread, so the existence check stays off the window's thread.
            Dim importThread As New clsThread(AddressOf AddLocalFile, vItem)
            importThread.StartThread()
        Next
    End Sub

    Private Sub AddLocalFile(ByVal vItem As PluginBase.PluginBase.videoItem)
        ' A missing file is only logged; the user is shown nothing.
        If Not File.Exists(vItem.source) Then
            Log("Import : no such file " & vItem.source)
            Exit Sub
        End If
        ' This runs on the import thread, so StartItem is sent to the window's thread through
        ' BeginInvoke.
        BeginInvoke(New clsThread.AddLocalFileType(AddressOf StartLocalFile), vItem)
    End Sub

    Private Sub StartLocalFile(ByVal vItem As PluginBase.PluginBase.videoItem)
        ' An empty download URL with the configured encoder profile starts the item as an encode
        ' of the local file.
        mdlDownloadManager.StartItem(vItem, "", Settings.EncoderProfile)
    End Sub
#End Region

#Region "Summary list"
    Private Sub slSummaryList_summaryDownloadsClick() Handles slSummaryList.summaryDownloadsClick
        ' The same click shows the downloads view or goes back to the video list.
        If downloadList.Visible Then showCurrentList() Else showDownloadList()
    End Sub

    Private Sub slSummaryList_summaryLibraryClick() Handles slSummaryList.summaryLibraryClick
        If LibraryCont.Visible Then
            showCurrentList()
        Else
            showLibrary()
            slSummaryList.setLibraryBTL(True)
        End If
    End Sub

    Private Sub slSummaryList_summaryOptionsClick() Handles slSummaryList.summaryOptionsClick
        Using dialog As New Options
            dialog.ShowDialog(Me)
        End Using
        ' Options' Apply and Cancel end the dialog with Hide, after which Mono leaves its owner disabled.
        Enabled = True
        ' Options may have changed showInSystray, so the tray icon is set again after the dialog.
        NotifyIcon.Visible = Settings.showInSystray
    End Sub

    Private Sub slSummaryList_summaryImportClick() Handles slSummaryList.summaryImportClick
        Using dialog As New OpenFileDialog
            dialog.Multiselect = True
            dialog.Title = "Import videos"
            dialog.Filter = "Video files|*.avi;*.mpg;*.mpeg;*.wmv;*.flv;*.mp4;*.mov;*.mkv|All files|*.*"
            If dialog.ShowDialog(Me) = DialogResult.OK Then ImportFiles(dialog.FileNames)
        End Using
    End Sub

    Private Sub slSummaryList_summaryImportURLClick() Handles slSummaryList.summaryImportURLClick
        Dim url As String = InputBox("Enter the address of a page with a video:", "Import URL")
        ' InputBox returns an empty string on Cancel, so a cancelled prompt does nothing.
        If url <> "" Then ImportURL(url)
    End Sub

    Private Sub slSummaryList_summaryHelpClick() Handles slSummaryList.summaryHelpClick
        OpenOnDesktop(mdlPublic.HelpURL)
    End Sub

    Private Sub slSummaryList_summaryAutomateClick() Handles slSummaryList.summaryAutomateClick
        Using dialog As New Automate
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub slSummaryList_summaryDVDClick() Handles slSummaryList.summaryDVDClick
        Using dialog As New DVDEncode
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub slSummaryList_summaryRegisterClick() Handles slSummaryList.summaryRegisterClick
        Using dialog As New Register
            dialog.ShowDialog(Me)
        End Using
        ' Registration may change what the summary list and the demo label show, so both are
        ' refreshed.
        slSummaryList.Invalidate()
        ShowDemoDays()
    End Sub
#End Region

#Region "Video list"
    Private Sub slSiteList_SiteClick(ByVal pluginName As String) Handles slSiteList.SiteClick
        changePlugin(pluginName)
    End Sub

    ''' <summary>A top tab's listing; a tab marked adult asks first when the adult warning is on.</summary>
    Private Sub topList_ButtonClick(ByVal ButtonText As String, ByVal buttonTag As String, ByVal SortType As ListHeader.IndicatorType) Handles topList.ButtonClick
        If Settings.adultWarn Then
            ' Tabs are matched by id against buttonTag; answering anything but Yes for an adult
            ' tab leaves the listing unchanged.
            For Each tab As PluginBase.PluginBase.topTabs In currentPlugin.getOptions()
                If tab.id = buttonTag AndAlso tab.adult AndAlso MessageBox.Show("This section may show videos for adults only. Do you want to continue?", "Adult content", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
            Next
        End If
        showTopTab(buttonTag)
    End Sub

    Private Sub SearchBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchBox.KeyDown
        If e.KeyCode = Keys.Enter AndAlso SearchBox.Text.Trim <> "" Then
            ' Suppressing the key press keeps Enter from reaching the text box once the search
            ' starts.
            e.SuppressKeyPress = True
            showSearch(SearchBox.Text.Trim)
        End If
    End Sub

    Private Sub btnFindMore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindMore.Click
        showMore()
    End Sub

    Private Sub ListHeader_ButtonClick(ByVal ButtonText As String, ByVal buttonTag As String, ByVal SortType As ListHeader.IndicatorType) Handles ListHeader.ButtonClick
        ' The up indicator means ascending.
        listSort(buttonTag, SortType = ListHeader.IndicatorType.IndicatorUp)
    End Sub

    Private Sub currentList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles currentList.SelectedIndexChanged
        listUpdateButtons()
    End Sub

    Private Sub currentList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles currentList.DoubleClick
        ' A double-click watches only when the Watch button is enabled for the selection.
        If btnWatch.Enabled Then btnWatch.PerformClick()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        For Each vItem As PluginBase.PluginBase.videoItem In listGetSelected()
            OpenOnDesktop(getPlugin(vItem.parentSite).getURLForItem(vItem.id))
        Next
    End Sub

    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownload.Click
        For Each vItem As PluginBase.PluginBase.videoItem In listGetSelected()
            startDownload(vItem)
        Next
    End Sub

    Private Sub btnPause_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPause.Click, btnDownloadPause.Click
        ' One handler serves both Pause buttons; the sender decides whether the video list's
        ' selection or the downloads view's is used.
        For Each vItem As PluginBase.PluginBase.videoItem In If(sender Is btnPause, listGetSelected(), downloadListGetSelected())
            ' Items that are not downloading are skipped.
            If IsDownloading(vItem) Then PauseDL(vItem)
        Next
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click, btnDownloadCancel.Click
        For Each vItem As PluginBase.PluginBase.videoItem In If(sender Is btnCancel, listGetSelected(), downloadListGetSelected())
            CancelItem(vItem)
        Next
    End Sub

    Private Sub btnWatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnWatch.Click, btnDownloadWatch.Click
        For Each vItem As PluginBase.PluginBase.videoItem In If(sender Is btnWatch, listGetSelected(), downloadListGetSelected())
            ' Only the first finished item in the selection is previewed.
            If IsDownloaded(vItem) Then
                Dim player As New Preview
                player.ShowPreview(GetFinalPath(vItem))
                Exit For
            End If
        Next
    End Sub
#End Region

    ''' <summary>A page, file or folder opened by the desktop's default program; a failure is logged.</summary>
    Private Sub OpenOnDesktop(ByVal target As String)
        Try
            ' Process.Start hands a web address or folder path to the desktop's default program;
            ' errors are logged, not shown.
            Process.Start(target)
        Catch ex As Exception
            Log("Open " & target & " : " & ex.Message)
        End Try
    End Sub

#Region "Downloads view"
    Private Sub downloadList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles downloadList.SelectedIndexChanged
        downloadListUpdateButtons()
    End Sub

    Private Sub btnDownloadFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadFolder.Click
        For Each vItem As PluginBase.PluginBase.videoItem In downloadListGetSelected()
            If IsDownloaded(vItem) Then
                ' Opens the folder of the first finished item only.
                OpenOnDesktop(Path.GetDirectoryName(GetFinalPath(vItem)))
                Exit For
            End If
        Next
    End Sub

    Private Sub btnDownloadClean_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDownloadClean.Click
        downloadListClean()
    End Sub
#End Region

#Region "Tray and automate"
    ' Set while a tray click restores the window: under Mono, Show() raises Resize with WindowState still Minimized.
    Private restoringFromTray As Boolean

    Private Sub Client_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Hides to the tray only when minimizing with minimizeToSystray on and no tray restore in
        ' progress.
        If WindowState = FormWindowState.Minimized AndAlso Settings.minimizeToSystray AndAlso Not restoringFromTray Then
            NotifyIcon.Visible = True
            Hide()
        End If
    End Sub

    Private Sub NotifyIcon_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NotifyIcon.MouseClick
        ' The flag stays set across Show and the WindowState change, the steps that raise Resize
        ' during a restore, and is cleared before Activate.
        restoringFromTray = True
        Show()
        WindowState = FormWindowState.Normal
        restoringFromTray = False
        Activate()
        ' After a restore, the icon stays only if showInSystray is on.
        NotifyIcon.Visible = Settings.showInSystray
    End Sub

    Private Sub tmrAutomate_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAutomate.Tick
        ' The check works at any tick rate, as long as the timer fires at least once inside the
        ' set hour.
        CheckAutomateTime(Now)
    End Sub

    ''' <summary>Runs the automate rules once a day, in the hour set in Options (Settings.AutomateTime).</summary>
    Friend Sub CheckAutomateTime(ByVal time As Date)
        ' With AutomateTime 3, a tick at 03:10 whose lastAutomateRun is yesterday runs the rules
        ' and stores today's date. A tick at 03:40 sees today's date and skips, a tick at 04:00
        ' fails the hour test, and the next run is tomorrow in hour 3.
        If time.Hour = Settings.AutomateTime AndAlso lastAutomateRun <> time.Date Then
            lastAutomateRun = time.Date
            RunAutomates()
        End If
    End Sub
#End Region
End Class
