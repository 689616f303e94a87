' Stand-in site plugin: the program's site plugins are separate downloads that can't be had, so this one implements
' PluginBase.BasePlugin for the stand-in video site served by the web stand-in (stubs/www/videos.example). Its pages
' hold one <div class="video"> a video, a "next" link to the following page, and a watch page a video whose
' <source> names the clip.
Public Class SiteexamplePlugin : Implements BasePlugin
    Private Const Site As String = "http://videos.example/"

    Public Function getSiteName() As String Implements BasePlugin.getSiteName
        Return "example"
    End Function

    Public Function getNiceName() As String Implements BasePlugin.getNiceName
        Return "Example Videos"
    End Function

    Public Function checkSiteOriginates(ByVal url As String) As Boolean Implements BasePlugin.checkSiteOriginates
        Return url.ToLower.TrimEnd("/"c).EndsWith("videos.example")
    End Function

    Public Function getList(ByVal url As String) As videoListItem Implements BasePlugin.getList
        Return ReadList(url, True)
    End Function

    Public Function getList(ByVal item As videoListItem) As videoListItem Implements BasePlugin.getList
        Return ReadList(item.baseURL, True)
    End Function

    Public Function getTopButton(ByVal id As String) As videoListItem Implements BasePlugin.getTopButton
        Return ReadList(Site & "list/" & id & ".html", True)
    End Function

    Public Function getSearch(ByVal searchterm As String) As videoListItem Implements BasePlugin.getSearch
        Return ReadList(Site & "search/" & Uri.EscapeDataString(searchterm.Trim.ToLower) & ".html", True)
    End Function

    Public Function getMore(ByVal item As videoListItem) As videoListItem Implements BasePlugin.getMore
        Dim more As videoListItem = ReadList(item.source, False)
        more.pageNum = item.pageNum + 1
        Return more
    End Function

    ''' <summary>A list page read into a videoListItem; source holds the next page, when there is one.</summary>
    Private Function ReadList(ByVal url As String, ByVal clearExisting As Boolean) As videoListItem
        Dim list As New videoListItem
        list.baseURL = url
        list.pageNum = 1
        list.timeCreated = Now
        list.thumbnailX = 120
        list.thumbnailY = 90
        list.videos = New Collection
        list.canDownload = True
        list.clearExisting = clearExisting
        Dim page As String = If(url = "", "", GetURL(url))
        For Each m As Match In Regex.Matches(page, "<div class=""video"" data-id=""([^""]+)"">(.*?)</div>", RegexOptions.Singleline)
            Dim vItem As New videoItem
            vItem.id = m.Groups(1).Value
            vItem.name = Field(m.Groups(2).Value, "name")
            vItem.duration = Field(m.Groups(2).Value, "duration")
            vItem.rating = Val(Field(m.Groups(2).Value, "rating"))
            vItem.views = Field(m.Groups(2).Value, "views")
            vItem.thumbnail = Absolute(Regex.Match(m.Groups(2).Value, "<img src=""([^""]+)""").Groups(1).Value)
            vItem.parentSite = getSiteName()
            vItem.parentSiteNice = getNiceName()
            vItem.listSource = url
            vItem.listPage = list.pageNum
            list.videos.Add(vItem)
        Next
        list.videoCount = list.videos.Count
        Dim nextPage As Match = Regex.Match(page, "<a class=""next"" href=""([^""]+)""")
        list.canGetMore = nextPage.Success
        list.source = If(nextPage.Success, Absolute(nextPage.Groups(1).Value), "")
        Return list
    End Function

    Private Shared Function Field(ByVal block As String, ByVal name As String) As String
        Return GetHTMLDecoding(Regex.Match(block, "<span class=""" & name & """>([^<]*)</span>").Groups(1).Value)
    End Function

    Private Shared Function Absolute(ByVal link As String) As String
        If link = "" OrElse link.StartsWith("http") Then Return link
        Return Site & link.TrimStart("/"c)
    End Function

    ''' <summary>The clip named by the video's watch page; an empty URL when the page or its clip is missing.</summary>
    Public Function getSource(ByVal vitem As videoItem) As DownloadInfo Implements BasePlugin.getSource
        Dim url As String = vitem.id
        If Not url.StartsWith("http") Then url = getURLForItem(url)
        Dim clip As Match = Regex.Match(GetURL(url), "<source src=""([^""]+)"" type=""video/x-(\w+)""")
        If Not clip.Success Then Return New DownloadInfo("")
        Return New DownloadInfo(Absolute(clip.Groups(1).Value), clip.Groups(2).Value)
    End Function

    Public Function getURLForItem(ByVal id As String) As String Implements BasePlugin.getURLForItem
        Return Site & "watch/" & id & ".html"
    End Function

    ''' <summary>A clip of this site linked from another page.</summary>
    Public Function checkEmbed(ByVal page As String) As DownloadInfo Implements BasePlugin.checkEmbed
        Dim clip As Match = Regex.Match(page, "http://videos\.example/clips/[\w-]+\.(flv)")
        If clip.Success Then Return New DownloadInfo(clip.Value, clip.Groups(1).Value)
        Return New DownloadInfo("")
    End Function

    Public Function showInMainList() As Boolean Implements BasePlugin.showInMainList
        Return True
    End Function

    Public Function useGenericInterface() As Boolean Implements BasePlugin.useGenericInterface
        Return False
    End Function

    Public Function useGenIntSearch() As Boolean Implements BasePlugin.useGenIntSearch
        Return True
    End Function

    ''' <summary>The site's top tabs.</summary>
    Public Function getOptions() As Collection Implements BasePlugin.getOptions
        Dim tabs As New Collection
        tabs.Add(New topTabs With {.name = "Newest", .id = "newest"})
        tabs.Add(New topTabs With {.name = "Top Rated", .id = "toprated"})
        tabs.Add(New topTabs With {.name = "After Dark", .id = "afterdark", .adult = True})
        Return tabs
    End Function
End Class
