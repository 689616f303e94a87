Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Reflection
Imports System.Collections.Specialized

Public Module PluginBase
#Region "Interface Definition"
    ''' <summary>
    ''' Plugins are created by name in getPlugin, so each one must be a class
    ''' SiteXPlugin.SiteXPlugin in plugins\SiteXPlugin.dll, with a parameterless constructor.
    ''' </summary>
    Public Interface BasePlugin

        '====================
        'Core Plugin Functions - REQUIRED
        '==================
        Function getSiteName() As String
        Function getNiceName() As String
        Function checkSiteOriginates(ByVal url As String) As Boolean

        '=========================
        'Listing Functions - REQUIRED
        '========================
        Function getList(ByVal url As String) As videoListItem
        Function getList(ByVal item As videoListItem) As videoListItem
        Function getTopButton(ByVal id As String) As videoListItem
        Function getSearch(ByVal searchterm As String) As videoListItem
        Function getMore(ByVal item As videoListItem) As videoListItem

        '=======================
        'Download Source Functions - REQUIRED
        '====================
        Function getSource(ByVal vitem As videoItem) As DownloadInfo
        Function getURLForItem(ByVal id As String) As String

        '=================
        'Embed Function - REQURED
        '===============
        'Usually you will just need to call the getFromVD function passing it the URL of the video after allowing for 
        'embed url format differences.
        Function checkEmbed(ByVal page As String) As DownloadInfo

#Region "Display Options"

        '=======================
        'Display Options
        '=========================
        'When displaying in main list, will be displayed with main buttons and when clicked will run getList with the returned address.
        Function showInMainList() As Boolean

        'If true then will use generic interface display which just displays list of videos and ability to download most recent.
        Function useGenericInterface() As Boolean

        'Just say true if you want to support searching on main list. Not very impotent yet.
        Function useGenIntSearch() As Boolean

#End Region

        '========================
        'Custom Options Function
        '=============================
        'Just return nothing if you don't want to have your own options presented in options form.
        'Just send a error form to the user telling them to upgrade if needed. They will not be able to
        'update site versions without their current site version working.
        Function getOptions() As Collection

    End Interface

#Region "Delegates"
    Public Delegate Sub UpdateProgressDelegate(ByVal vItem As videoItem, ByVal status As UpdateProgressStatusType, ByVal progress As Integer, ByVal e As System.EventArgs)
#End Region
#End Region

#Region "Structures"
    'INTERNAL STRUCTURES
    Public Structure DownloadInfo
        Dim URL As String
        Dim format As String

        Public Function ToString()
            Return "URL : " & Me.URL & vbNewLine & "format : " & Me.format
        End Function

        Public Sub New(ByVal URL As String, Optional ByVal format As String = "")
            Me.URL = URL
            Me.format = format
        End Sub
    End Structure
#End Region

#Region "Enumerations"
    ''' <summary>
    ''' Numbering starts at 1, so an unset value of 0 matches no status.
    ''' </summary>
    Public Enum UpdateProgressStatusType
        Downloading = 1
        DownloadComplete = 2
        DownloadError = 3
        Encoding = 4
        EncodeComplete = 5
        EncodeError = 6
        DownloadCancelled = 7
        EncodeCancelled = 8
        NoThumbnail = 9
        ThumbComplete = 10
        ThumbNotFound = 11
    End Enum
#End Region

#Region "Supporting Functions"
    Public Function getBaseSite(ByVal url As String) As String
        Dim site As String
        Dim baseSite As String
        If (url.IndexOf("www.") = 0) Then
            baseSite = url
        Else
            Dim uriObj As New Uri(url)
            baseSite = "www." & uriObj.Host
        End If

        For Each site In getPluginList()
            ' "other" is left out because it is the fallback when no plugin claims the URL.
            If site.ToString.ToLower <> "other" Then
                Dim curPlugin As BasePlugin = getPlugin(site)
                If curPlugin.checkSiteOriginates(baseSite) Then
                    Return site
                End If
            End If
        Next
        Return "other"
    End Function

    Public Function getPluginNiceName(ByVal pluginName As String) As String
        ' Names are cached for the life of the process. A plugin returning Nothing is asked again
        ' on every call.
        Static pluginNamesCache As NameValueCollection = New NameValueCollection
        If Not pluginNamesCache(pluginName) Is Nothing Then Return pluginNamesCache(pluginName)
        Dim curPlugin As BasePlugin = getPlugin(pluginName)
        pluginNamesCache(pluginName) = curPlugin.getNiceName()
        Return pluginNamesCache(pluginName)
    End Function

#Region "CheckEmbed"
    Public Function checkSourceEmbed(ByVal page As String) As DownloadInfo
        Return New DownloadInfo("")
    End Function
#End Region

#Region "GetPlugins"
    Public Function getPluginList(Optional ByVal forceRefresh As Boolean = False) As Collection
        'Get all files in the plugins dir
        Dim pluginsDir As String = mdlCommon.GetAppPath() + "\plugins\"
        ' This runs even when the cached list is returned, and it throws if the plugins folder is
        ' missing.
        Dim items As Array = IO.Directory.GetFiles(pluginsDir)

        'Check for cached version.
        Static list As Collection
        If Not list Is Nothing And forceRefresh = False Then Return list
        list = New Collection

        Dim plugins As Collection = New Collection
        Dim item As String
        Dim namePos As Integer
        Dim nameLength As Integer
        Dim curName As String
        Array.Sort(items)

        For Each item In items
            'See if it looks like a site plugin.
            If item.EndsWith("Plugin.dll", StringComparison.CurrentCultureIgnoreCase) Then
                'Get site name.
                namePos = item.LastIndexOf("Site", StringComparison.CurrentCulture)
                If namePos >= 0 Then
                    nameLength = item.LastIndexOf("Plugin.dll", StringComparison.CurrentCultureIgnoreCase)
                    If (nameLength) Then
                        curName = item.Substring(namePos + 4, nameLength - namePos - 4).ToLower
                        'Add to collection
                        plugins.Add(curName, curName)
                    End If
                End If
            End If
        Next
        'Need to 'sort' by putting google and youtube first.
        If plugins.Contains("google") = True Then list.Add("google")
        If plugins.Contains("youtube") = True Then list.Add("youtube")
        For Each item In plugins
            If item <> "google" And item <> "youtube" Then list.Add(item)
        Next
        Return list
    End Function

    Public Function getVisiblePluginList(Optional ByVal forceRefresh As Boolean = False) As Collection
        Static visiblePluginsCache As Collection
        ' This cache is separate. forceRefresh here does not rescan the folder, so call
        ' getPluginList(True) first to pick up new files.
        If Not visiblePluginsCache Is Nothing And forceRefresh = False Then Return visiblePluginsCache
        visiblePluginsCache = New Collection

        Dim items As Collection = getPluginList()
        Dim item As String
        Dim platform As BasePlugin
        For Each item In items
            platform = getPlugin(item)
            If platform.showInMainList() = True Then visiblePluginsCache.Add(item)
        Next
        Return visiblePluginsCache
    End Function

    Public Function getPluginVersion(ByVal site As String) As Version
        ' Read from the file's metadata, without loading another copy of the assembly.
        Return AssemblyName.GetAssemblyName(mdlCommon.GetAppPath & "\plugins\Site" & site.ToLower.Trim & "Plugin.dll").Version
    End Function

    Public Function getPlugin(ByVal site As String) As BasePlugin
        site = site.ToLower.Trim
        Dim classPath As String
        If site <> "other" Then
            ' For site "youtube" the class path is "SiteyoutubePlugin.SiteyoutubePlugin".
            classPath = "Site" & site & "Plugin.Site" & site & "Plugin"
        Else
            classPath = "SiteOtherPlugin.SiteOtherPlugin"
        End If


        Dim currentAssembly As Assembly = Nothing
        ' Loading from bytes leaves the dll file unlocked. Each load adds another copy of the
        ' assembly to the process, so each plugin is loaded once and kept; every call still gets a
        ' new instance.
        Static loadedPlugins As New Dictionary(Of String, Assembly)
        SyncLock loadedPlugins
            If Not loadedPlugins.TryGetValue(site, currentAssembly) Then
                currentAssembly = Assembly.Load(IO.File.ReadAllBytes(mdlCommon.GetAppPath & "\plugins\Site" & site.ToLower.Trim & "Plugin.dll"))
                loadedPlugins(site) = currentAssembly
            End If
        End SyncLock
        ' The last argument makes the class lookup ignore case, so the lowercased site name still
        ' matches. An unknown class gives Nothing, and callers then fail when they use the plugin.
        Return currentAssembly.CreateInstance(classPath, True)
    End Function
#End Region

#Region "Web Functions"
    Public Function GetURL(ByVal url As String, Optional ByVal EncodingUsed As System.Text.Encoding = Nothing) As String
        Return mdlWeb.GetURLCache(url, EncodingUsed, "", "")
    End Function

    Public Function stripComments(ByVal page As String) As String
        Return Regex.Replace(page, "<!-- [\w\W\s\S]*? -->", "")
    End Function

    Public Function getResponseLocation(ByVal url As String) As String
        'Use WebRequest instead of Inet.
        Dim myWebRequest As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        ' Redirects are followed by default, so ResponseUri is the final address.
        Using response As WebResponse = myWebRequest.GetResponse
            Return response.ResponseUri.ToString
        End Using
    End Function

    Public Function getWebFileExists(ByVal url As String) As Boolean
        Try
            'Use HTTPWebRequest instead of GetHeaders due to authentication stuff.
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
            ' Any failure, including a non-success status or a timeout, gives False.
            request.GetResponse().Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function PostURL(ByVal url As String, ByVal post As String) As String
        Dim Webclient As WebClient = New WebClient()
        Dim Data As Byte()
        Dim ResponseData As String
        Webclient.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded")
        ' post must already be form-encoded. Both the body and the reply go through ASCII, so
        ' other characters become '?'.
        Data = Webclient.UploadData(url, "POST", System.Text.Encoding.ASCII.GetBytes(post))
        ResponseData = System.Text.Encoding.ASCII.GetString(Data)
        Return ResponseData
    End Function

#End Region

#Region "String Functions"
    ''' <summary>
    ''' A match is kept only when no later match has the same text, so the last occurrence survives.
    ''' For example, a,b,a gives b,a. The Match objects are returned, not strings.
    ''' </summary>
    Public Function getUniques(ByVal mc As MatchCollection)
        Dim i As Integer = 0
        Dim t As Integer = 0
        Dim check As Boolean
        Dim uniqueCollection As New Collection
        check = True

        For i = 0 To mc.Count - 1
            check = True
            For t = i + 1 To mc.Count - 1
                If mc(i).ToString = mc(t).ToString Then check = False
            Next
            If check = True Then uniqueCollection.Add(mc(i))
        Next
        Return uniqueCollection
    End Function

    Public Function combineCollections(ByVal a As Collection, ByVal b As Collection) As Collection
        ' a is changed in place and returned, and b is left as is.
        For Each c As Object In b
            a.Add(c)
        Next
        Return a
    End Function

    Public Function getBetween(ByVal subject As String, ByVal begin As String, ByVal endto As String)
        'Checks and returns whatever is between begin and endto starting from the beginning of the subject.
        If subject = "" Then Return ""
        ' For example, subject "id=42&x", begin "id=" and endto "&" give begpos 3, endpos 5 and
        ' the result "42".
        ' A missing begin gives "".
        Dim begpos As Integer = subject.IndexOf(begin)
        If begpos = -1 Then Return ""
        begpos += begin.Length
        Dim endpos As Integer
        If endto = "" Then
            endpos = subject.Length
        Else
            ' endto is searched from begpos + 1, so an endto starting right at begpos is not found
            ' there; a begin at the very end leaves no room, which counts as not found.
            endpos = If(begpos < subject.Length, subject.IndexOf(endto, begpos + 1), -1)
        End If
        Dim dist As Integer = endpos - begpos
        ' A negative distance means endto was not found after begin.
        If dist < 0 Then
            mdlLog.Log("BaseFunctions : getBetween Error, check your begin and end arguments!")
            Return ""
        End If
        Return subject.Substring(begpos, dist)
    End Function

    Public Function getBetween(ByVal subject As String, ByVal begin As String, ByVal endto As String, ByVal startAt As Integer)
        'Checks and returns whatever is between begin and endto starting searching at position startAt.
        If subject = "" Then Return ""
        Try
            ' A startAt outside the subject throws, and the Catch turns that into "". A missing begin
            ' gives "".
            Dim begpos As Integer = subject.IndexOf(begin, startAt)
            If begpos = -1 Then Return ""
            begpos += begin.Length
            Dim endpos As Integer
            If endto = "" Then
                endpos = subject.Length
            Else
                endpos = subject.IndexOf(endto, begpos + 1)
            End If
            Dim dist As Integer = endpos - begpos
            If dist < 0 Then
                mdlLog.Log("BaseFunctions : getBetween Error, check your begin and end arguments!")
                Return ""
            End If
            Return subject.Substring(begpos, dist)
        Catch
            Return ""
        End Try
    End Function

    Public Function GetHTMLEncoding(ByVal Input As String) As String
        Dim x As New XmlDocument
        Dim textNode As XmlText = x.CreateTextNode(Input)
        ' Only XML text escaping is applied. For example, "a&b<c" becomes "a&amp;b&lt;c", and
        ' quotes stay as they are.
        Return textNode.OuterXml
    End Function


    Public Function GetHTMLDecoding(ByVal Input As String) As String
        Try
            Dim HTMLDoc As New XmlDocument

            ' The wrapper lets text mixed with tags parse as one element, and Trim removes the
            ' padding. Entities unknown to XML, such as &nbsp;, make LoadXml throw, and the input
            ' is then returned unchanged.
            HTMLDoc.LoadXml("<p>  " & Input & "  </p>")
            Return Trim(HTMLDoc.SelectSingleNode("p").InnerText)
        Catch ex As Exception
            Return Input
        End Try
    End Function

    Public Function urlEncode(ByVal str As String) As String
        ' EscapeUriString leaves reserved characters such as & = ? / unescaped. For example, "a
        ' b&c" becomes "a%20b&c".
        Return Uri.EscapeUriString(str)
    End Function

    Public Function urlDecode(ByVal str As String)
        ' '+' is not turned into a space.
        Return Uri.UnescapeDataString(str)
    End Function

    Public Function stripTags(ByVal strHTML As String)
        ' The lazy match also spans newlines. For example, "<b>hi</b>" becomes "hi".
        strHTML = Regex.Replace(strHTML, "<(.|\n)+?>", "")
        Return strHTML
    End Function

#End Region

#Region "VIDEODOWNLOADER.COM Functions"
    Public Structure videoItem
        Dim name As String
        Dim description As String
        Dim duration As String
        Dim newDuration As TimeSpan
        Dim thumbnail As String
        Dim rating As Double
        Dim views As String
        Dim format As String
        Dim id As String
        Dim parentSite As String
        Dim parentSiteNice As String
        Dim listSource As String
        Dim listPage As Integer
        Dim source As String
        Dim size As Long
        Dim completed As Boolean
        Dim downloading As Boolean
        Dim fileExt As String
        ''' <summary>
        ''' Only these fields are reset. rating, views, format, size, completed, downloading,
        ''' newDuration and fileExt keep their values.
        ''' </summary>
        Function clear()
            Me.name = ""
            Me.description = ""
            Me.duration = ""
            Me.thumbnail = ""
            Me.listSource = ""
            Me.listPage = 0
            Me.id = ""
            Me.parentSite = ""
            Me.parentSiteNice = ""
            Me.source = ""
            Return ""
        End Function
        Function ToString()
            Dim x As String = "source : " & Me.source & "parentSite : " & Me.parentSite & "name : " & Me.name & "id : " & Me.id
            Return x
        End Function

        Function UniqueID() As String
            ' The site is part of the hash, so the same id on two sites gives different values.
            Return mdlWeb.MakeMD5(Me.parentSite & ";" & Me.id, False)
        End Function
    End Structure

    Public Structure videoListItem
        Dim source As String
        Dim baseURL As String
        Dim pageNum As Integer
        Dim timeCreated As Date
        Dim thumbnailX As Integer
        Dim thumbnailY As Integer
        ''' <summary>
        ''' The structure is copied by value, but copies share this one Collection.
        ''' </summary>
        Dim videos As Collection
        Dim videoCount As Integer
        Dim canDownload As Boolean
        Dim canGetMore As Boolean
        Dim clearExisting As Boolean
    End Structure

    Public Structure topTabs
        Dim name As String
        Dim id As String
        Dim adult As Boolean
    End Structure

    Public Function getFromVD(ByVal url As String) As String
        Dim vURL As String = "http://videodownloader.net/get/?url="
        vURL &= Uri.EscapeDataString(url)
        Dim page As String = GetURL(vURL)
        Dim result As String
        If page <> "" Then
            ' Only the first left-aligned paragraph link is used. No match gives "", and
            ' getBetween then returns "".
            result = Regex.Match(page, "<p\salign=""left""><a\shref=""[\d\w\s/\\\.!,<>\`\~\-\+={}\(\)\[\]\:;'\*&\^%\$\#@!\?]*"">").ToString
            result = getBetween(result, "href=""", """>")
        Else
            result = ""
        End If
        Return result
    End Function

    Public Function getFromKeepVid(ByVal url As String) As String
        Dim result As String = ""
        Try
            Dim vURL As String = "http://megaupload.net/keepvid.php"
            Dim post As String = "url=" & Uri.EscapeDataString(url)

            Dim Webclient As WebClient = New WebClient()
            Dim Data As Byte()
            Dim ResponseData As String
            Webclient.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded")
            Data = Webclient.UploadData(vURL, "POST", System.Text.Encoding.ASCII.GetBytes(post))
            ResponseData = System.Text.Encoding.ASCII.GetString(Data)
            Dim collection As MatchCollection
            collection = Regex.Matches(ResponseData, "href=""([^""]+)""")
            If Not collection Is Nothing Then
                ' The second link in the reply (index 1) is taken. Fewer than two links, or any
                ' exception, gives "".
                If collection.Count > 1 Then
                    result = collection.Item(1).Groups(1).Value
                Else
                    result = ""
                End If
            End If
        Catch ex As Exception
            result = ""

        End Try
        Return result
    End Function

    Public Function getVideoURL(ByVal url As String) As String
        'getFromVD returns empty if no vids
        Dim videoURL As String = getFromKeepVid(url)
        If videoURL = "" Then videoURL = getFromVD(url)
        Return videoURL
    End Function

    Public Function bytesToString(ByVal bytes As Long) As String
        ' Assigning to Integer rounds to the nearest even value: 1536 bytes gives 2 kb and 2560
        ' gives 2 kb. More than about 2 TiB overflows.
        Dim kb As Integer = bytes / 1024
        Dim mb As Double = kb / 1024
        ' 0.9 MB is about 922 kb, so 950 kb shows as "0.93 mb". "N" uses two decimals and culture
        ' separators.
        If mb >= 0.9 Then
            Return Format(mb, "N") & " mb"

        Else
            If kb > 0 Then
                Return Format(kb) & " kb"

            Else
                ' Under 512 bytes the kb value rounds to 0, so raw bytes are shown.
                Return Format(bytes) & " b"
            End If
        End If
    End Function

    Public Function kbToSpeed(ByVal kb As Long) As String
        ' Values above Integer.MaxValue throw here. 2048 gives "2.00 mb/s", and zero or negative
        ' gives "0 kb/s".
        Dim newkb As Integer = CInt(kb)
        Dim mb As Double = newkb / 1024
        If mb >= 0.9 Then
            Return Format(mb, "N") & " mb/s"

        Else
            If newkb > 0 Then
                Return Format(newkb) & " kb/s"

            Else
                Return 0 & " kb/s"
            End If
        End If
    End Function
#End Region 'Other Functions
#End Region

End Module
