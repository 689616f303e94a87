' Acts as a fallback video plugin that turns an arbitrary page URL into a direct download link. It
' claims a URL only when getBaseSite maps it to "other". getSource holds the real logic: it hands
' the item to the owning plugin when the base site differs. Otherwise it fetches the page once and
' tries, in order, every plugin's checkEmbed, then checkSourceEmbed, then two external lookups,
' then regex scans for video file names.
Imports PluginBase
Imports PluginBase.PluginBase
Imports System.Text.RegularExpressions
Public Class SiteOtherPlugin : Implements BasePlugin
    Dim siteName As String = "other"
    Dim niceName As String = "Other"
    Public Function getSiteName() As String Implements BasePlugin.getSiteName
        getSiteName = siteName
    End Function
    Public Function getNiceName() As String Implements BasePlugin.getNiceName
        getNiceName = niceName
    End Function
    ''' <summary>
    ''' The comparison is against the literal "other", not the siteName field, so changing one
    ''' without the other breaks the match.
    ''' </summary>
    Public Function checkSiteOriginates(ByVal url As String) As Boolean Implements BasePlugin.checkSiteOriginates
        If getBaseSite(url) = "other" Then Return True
        Return False
    End Function
    Public Function getList(ByVal url As String) As videoListItem Implements BasePlugin.getList
    End Function
    Public Function getList(ByVal item As videoListItem) As videoListItem Implements BasePlugin.getList
    End Function
    Public Function getTopButton(ByVal id As String) As videoListItem Implements BasePlugin.getTopButton

    End Function
    Public Function getSearch(ByVal searchterm As String) As videoListItem Implements BasePlugin.getSearch
    End Function
    Public Function getMore(ByVal item As videoListItem) As videoListItem Implements BasePlugin.getMore
    End Function
    Public Function getSource(ByVal vItem As videoItem) As DownloadInfo Implements BasePlugin.getSource
        Dim id As String : id = vItem.id
        Log("Other Getting source for: " & id)
        ' An id that already ends in a listed video extension is returned as the download URL
        ' without fetching anything; the test is case-sensitive, so an id ending in ".MP4"
        ' continues to the steps below.
        If id.EndsWith(".wmv") Or id.EndsWith(".mpg") Or id.EndsWith(".flv") Or id.EndsWith(".mpeg") Or id.EndsWith(".avi") Or id.EndsWith(".mp4") Or id.EndsWith(".mov") Then
            Return New DownloadInfo(id, "")
        End If
        Dim page As String
        Dim baseSite As String : baseSite = getBaseSite(id)
        Dim bpTemp As BasePlugin
        ' When another site owns the id, that plugin's getSource handles the whole item and no
        ' page is fetched here.
        If baseSite <> Me.getSiteName Then
            bpTemp = getPlugin(baseSite)
            Return bpTemp.getSource(vItem)
        End If
        page = GetURL(id, Nothing)
        Dim dlTemp As DownloadInfo
        ' The first plugin whose checkEmbed returns a non-empty URL wins, so the order of this
        ' list sets priority.
        For Each s As String In getPluginList(False)
            Log("Other: Checking Plugin: " & s)
            bpTemp = getPlugin(s)
            dlTemp = bpTemp.checkEmbed(page)
            If dlTemp.URL <> "" Then
                Log("Other: Plugin hit! " & s)
                Return dlTemp
            End If
        Next
        dlTemp = checkSourceEmbed(page)
        If dlTemp.URL <> "" Then
            Return dlTemp
        End If
        'Last Resort - KeepVid and VD.com
        Log("Other: Trying getFrom VD")
        Dim url As String
        ' Each lookup signals failure with an empty string, which moves on to the next fallback.
        url = getFromVD(id)
        If url <> "" Then
            Return New DownloadInfo(url, "")
        End If
        Log("Other: Trying get from KeepVid")
        url = getFromKeepVid(id)
        If url <> "" Then Return New DownloadInfo(url, "")

        'Check for the same list of possible files from plugin "index"
        Dim matches As MatchCollection
        ' Patterns run in order (double-quoted, single-quoted, then a bare token followed by
        ' whitespace), and a later one runs only when the earlier found nothing; for example
        ' src="clip.flv" gives group 1 as clip.flv.
        matches = Regex.Matches(page, """([^""]*(\.mov|\.mpg|\.mpeg|\.avi|\.flv|\.wmv|\.mp4))""")
        If matches.Count = 0 Then
            matches = Regex.Matches(page, "'([^']*(\.mov|\.mpg|\.mpeg|\.avi|\.flv|\.wmv|\.mp4))'")
            If matches.Count = 0 Then
                matches = Regex.Matches(page, "([^\s=]*(\.mov|\.mpg|\.mpeg|\.avi|\.flv|\.wmv|\.mp4))\s")
            End If
        End If
        Dim m As Match
        Dim source As String
        ' Only the first match is used because the loop returns on its first pass; with no matches
        ' the method returns Nothing.
        For Each m In matches
            source = m.Groups(1).Value
            Log("Other found file: " & source)
            Return New DownloadInfo(isPossiblyURLEncoded(source), "")
        Next
        Return Nothing
    End Function
    Public Function checkEmbed(ByVal page As String) As DownloadInfo Implements BasePlugin.checkEmbed
    End Function
    Public Function getURLForItem(ByVal id As String) As String Implements BasePlugin.getURLForItem
        Return ""
    End Function
    Public Function showInMainList() As Boolean Implements BasePlugin.showInMainList
        Return False
    End Function
    Public Function useGenericInterface() As Boolean Implements BasePlugin.useGenericInterface
        Return False
    End Function
    Public Function useGenIntSearch() As Boolean Implements BasePlugin.useGenIntSearch
        Return False
    End Function
    Public Function getOptions() As Collection Implements BasePlugin.getOptions
        Return New Collection
    End Function
    Function isPossiblyURLEncoded(ByVal url As String) As String
        ' "%3A%2F%2F" is the percent-encoded "://", so a value such as http%3A%2F%2Fhost%2Fa.flv
        ' is decoded, while any other string passes through unchanged.
        If url.IndexOf("%3A%2F%2F") >= 0 Then
            Return urlDecode(url)
        End If
        Return url
    End Function
End Class
