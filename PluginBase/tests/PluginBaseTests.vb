''' <summary>
''' Tests the plugin base module through its public helpers: plugin lookup with the catch-all
''' "other" site, the page cache behind GetURL, web helpers that send a page address on to outside
''' services, and text formatters. Web tests run inside a LocalWeb block and judge the helpers by
''' the requests it records.
''' </summary>
Public Class PluginBaseTests
    Public Sub New()
        mdlCommon.SetAppPath(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        ' A new GUID for each instance, and so for each test, keeps one test's cached pages out of
        ' another test's request counts.
        mdlWeb.SetCacheDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ivy-cache-" & Guid.NewGuid.ToString("N")))
    End Sub

    <Fact>
    Public Sub PluginListLoadsSiteOtherPluginAndUnknownSitesFallBackToOther()
        Dim list As Collection = getPluginList(True)
        Assert.Contains("other", list.Cast(Of String))
        ' The plugin must be found both as "Other" here and as "other" further down.
        Dim plugin As BasePlugin = getPlugin("Other")
        Assert.Equal("other", plugin.getSiteName())
        Assert.Equal("Other", getPluginNiceName("other"))
        Assert.False(plugin.showInMainList())
        Assert.DoesNotContain("other", getVisiblePluginList(True).Cast(Of String))
        Assert.Equal("other", getBaseSite("http://nowhere.example/watch?v=1"))
        ' a plugin is loaded into the process once, however often it is asked for
        Dim copies As Func(Of Integer) = Function() AppDomain.CurrentDomain.GetAssemblies().Count(Function(a) a.GetName().Name = "SiteOtherPlugin")
        ' The count is taken after the plugin is already loaded, so this checks that another
        ' lookup adds no copy, not that the count is one.
        Dim loaded As Integer = copies()
        getPlugin("other")
        Assert.Equal(loaded, copies())
    End Sub

    <Fact>
    Public Sub GetURLIsServedFromItsCacheOnTheSecondCall()
        Using web As New LocalWeb
            web.Add("http://pages.example/list.html", "<html>first</html>")
            Assert.Equal("<html>first</html>", GetURL("http://pages.example/list.html"))
            web.Add("http://pages.example/list.html", "<html>second</html>")
            Assert.Equal("<html>first</html>", GetURL("http://pages.example/list.html"))
            ' One request for two calls means the second answer came from the cache.
            Assert.Equal(1, web.Requests.Count)
            ' a missing page gives "" and is not cached
            Assert.Equal("", GetURL("http://pages.example/missing.html"))
            Assert.Equal("", GetURL("http://pages.example/missing.html"))
            ' The 3 is 1 for the cached page plus 2 misses, so each miss goes to the web again.
            Assert.Equal(3, web.Requests.Count)
            ' a reply to a cookie is not served to a later plain request
            web.Add("http://pages.example/account.html", "<html>yours</html>")
            Assert.Equal("<html>yours</html>", mdlWeb.GetURLCache("http://pages.example/account.html", Nothing, "session=1"))
            web.Add("http://pages.example/account.html", "<html>anyone</html>")
            Assert.Equal("<html>anyone</html>", GetURL("http://pages.example/account.html"))
        End Using
    End Sub

    <Fact>
    Public Sub WebHelpersGiveTheirConnectionsBackAndSendAPageAddressWhole()
        Using web As New LocalWeb
            web.Add("http://pages.example/clip.html", "<html>clip</html>")
            ' more calls than the connections allowed to one host: each returns at once
            For i As Integer = 1 To 3
                Assert.True(getWebFileExists("http://pages.example/clip.html"))
                Assert.Equal("http://pages.example/clip.html", getResponseLocation("http://pages.example/clip.html"))
            Next
            ' The address holds its own ? and &, so sent unescaped it would split into two fields.
            Dim page As String = "http://blog.example/post.php?id=1&page=2"
            getFromVD(page)
            getFromKeepVid(page)
            For Each sent As String In {web.Queries(web.Requests.IndexOf("http://videodownloader.net/get/")).TrimStart("?"c), web.Bodies(web.Requests.IndexOf("http://megaupload.net/keepvid.php"))}
                ' Each reply must have exactly one field, and its value after the first four
                ' characters must unescape back to the whole address.
                Assert.Equal(page, Uri.UnescapeDataString(Assert.Single(sent.Split("&"c)).Substring(4)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TextHelpersHandleMissingDelimiters()
        Assert.Equal("42", getBetween("id=42&x", "id=", "&"))
        Assert.Equal("", getBetween("id=42", "id=", "&"))
        Assert.Equal("", getBetween("abc&def", "id=", "&"))
        Assert.Equal("", getBetween("abc", "b", "c", 99))
        Assert.Equal("hi", stripTags("<b>hi</b>"))
        ' 2048 gives 2.00, so the step is 1024. The comma is swapped so the check also passes in
        ' cultures whose decimal separator is a comma.
        Assert.Equal("2.00 mb/s", kbToSpeed(2048).Replace(",", "."))
        Assert.Equal("100 b", bytesToString(100))
    End Sub
End Class
