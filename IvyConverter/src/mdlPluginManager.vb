Option Explicit On 

Imports System.IO

''' <summary>
''' Holds the chosen plugin. currentPlugin stays Nothing until changePlugin runs.
''' </summary>
Module mdlPluginManager
    Private WithEvents currentThread As clsThread

    Public currentPlugin As PluginBase.PluginBase.BasePlugin = Nothing

    Public Sub updateSiteList()
        Dim pluginsList As Collection = PluginBase.PluginBase.getVisiblePluginList(False)
        Dim imagesFolder As String = Path.Combine(GetAppPath(), "images")

        Client.slSiteList.clear()

        For Each pluginName As String In pluginsList
            ' The icon path comes from the lowercased, trimmed name, e.g. "Site " gives
            ' images\site.png.
            Client.slSiteList.addControl(pluginName, Path.Combine(imagesFolder, pluginName.ToLower.Trim & ".png"))
        Next
        Client.slSiteList.repaint()
    End Sub

    Public Function getCurrentPlugin() As String
        If currentPlugin Is Nothing Then
            Return ""
        Else
            Return currentPlugin.getSiteName
        End If
    End Function

    Public Sub changePlugin(ByVal pluginName As String)
        ' updateTopTabs reads currentPlugin, so it must be set before the tabs are rebuilt.
        currentPlugin = PluginBase.PluginBase.getPlugin(pluginName)
        updateTopTabs()
        showCurrentList()
    End Sub

    Public Sub updateTopTabs()
        ' Expects currentPlugin to be set. Each tab button carries its tab's id.
        Dim pTopTabs As Collection = currentPlugin.getOptions()

        Client.topList.ClearButtons()
        For Each topTab As PluginBase.PluginBase.topTabs In pTopTabs
            Client.topList.AddButton(topTab.name, topTab.id)
        Next

        Client.Refresh()
    End Sub

    Private Sub CloseCurThread()
        If Not currentThread Is Nothing Then
            currentThread.StopThread()
        End If
    End Sub

    ''' <summary>
    ''' The listing calls of the main window: each runs the current plugin on currentThread (the previous one is
    ''' stopped), with the loading indicator on, and its result goes to listAdd on the UI thread.
    ''' </summary>
    Public Sub showTopTab(ByVal id As String)
        CloseCurThread()
        currentThread = New clsThread(AddressOf currentPlugin.getTopButton, id)
        StartCurThread()
    End Sub

    Public Sub showSearch(ByVal searchTerm As String)
        CloseCurThread()
        currentThread = New clsThread(AddressOf currentPlugin.getSearch, searchTerm)
        StartCurThread()
    End Sub

    Public Sub showMore()
        CloseCurThread()
        currentThread = New clsThread(AddressOf currentPlugin.getMore, CType(Client.currentList.Tag, PluginBase.PluginBase.videoListItem))
        StartCurThread()
    End Sub

    Private Sub StartCurThread()
        Client.loadingIndicator.Active = True
        listHideNoResults()
        currentThread.StartThread()
    End Sub

    Private Sub currentThread_getSearchComplete(ByVal Input As String, ByVal data As PluginBase.PluginBase.videoListItem) Handles currentThread.getSearchComplete
        CurClientForm.BeginInvoke(New listAddType(AddressOf listAddResult), data)
    End Sub

    Private Sub currentThread_getMoreComplete(ByVal Input As PluginBase.PluginBase.videoListItem, ByVal data As PluginBase.PluginBase.videoListItem) Handles currentThread.getMoreComplete
        ' more rows go after the ones shown
        data.clearExisting = False
        CurClientForm.BeginInvoke(New listAddType(AddressOf listAddResult), data)
    End Sub

    ''' <summary>A plugin that found nothing may return an empty structure: it shows as an empty list.</summary>
    Private Sub listAddResult(ByVal data As PluginBase.PluginBase.videoListItem)
        If data.videos Is Nothing Then
            data.videos = New Collection
            data.clearExisting = True
        End If
        listAdd(data)
    End Sub

    ''' <summary>
    ''' Downloads a video: its plugin looks up the source on a clsThread, then the item starts with the source's URL
    ''' and format (getSourceComplete); an item without a source is marked unavailable.
    ''' </summary>
    Public Sub startDownload(ByVal vItem As PluginBase.PluginBase.videoItem)
        If IsInQueue(vItem) Then Exit Sub
        Dim plugin As PluginBase.PluginBase.BasePlugin = PluginBase.PluginBase.getPlugin(vItem.parentSite)
        Dim sourceThread As New clsThread(AddressOf plugin.getSource, vItem)
        AddHandler sourceThread.getSourceComplete, AddressOf getSourceComplete
        sourceThread.StartThread()
    End Sub

    Private Sub getSourceComplete(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal dlFile As PluginBase.PluginBase.DownloadInfo)
        If CurClientForm.InvokeRequired Then
            CurClientForm.BeginInvoke(New clsThread.getSourceCompleteEventHandler(AddressOf getSourceComplete), vItem, dlFile)
            Exit Sub
        End If
        If dlFile.URL = "" Then
            downloadListAdd(vItem, vItem.UniqueID, vItem.name, vItem.parentSiteNice)
            listError(vItem.UniqueID, mdlDownloadManager.DownloadUnavailable)
            downloadListChangeStatus(vItem.UniqueID, mdlDownloadManager.DownloadUnavailable)
            Exit Sub
        End If
        vItem.source = dlFile.URL
        vItem.format = dlFile.format
        mdlDownloadManager.StartItem(vItem, dlFile.URL)
    End Sub
End Module
