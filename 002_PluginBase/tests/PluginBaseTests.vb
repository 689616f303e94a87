Public Class PluginBaseTests
    Public Sub New()
        mdlCommon.SetAppPath(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        mdlWeb.SetCacheDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ivy-cache-" & Guid.NewGuid.ToString("N")))
    End Sub

    <Fact>
    Public Sub PluginListLoadsSiteOtherPluginAndUnknownSitesFallBackToOther()
        Dim list As Collection = getPluginList(True)
        Assert.Contains("other", list.Cast(Of String))
        Dim plugin As BasePlugin = getPlugin("Other")
        Assert.Equal("other", plugin.getSiteName())
        Assert.Equal("Other", getPluginNiceName("other"))
        Assert.False(plugin.showInMainList())
        Assert.DoesNotContain("other", getVisiblePluginList(True).Cast(Of String))
        Assert.Equal("other", getBaseSite("http://nowhere.example/watch?v=1"))
    End Sub

    <Fact>
    Public Sub GetURLIsServedFromItsCacheOnTheSecondCall()
        Using web As New LocalWeb
            web.Add("http://pages.example/list.html", "<html>first</html>")
            Assert.Equal("<html>first</html>", GetURL("http://pages.example/list.html"))
            web.Add("http://pages.example/list.html", "<html>second</html>")
            Assert.Equal("<html>first</html>", GetURL("http://pages.example/list.html"))
            Assert.Equal(1, web.Requests.Count)
            ' a missing page gives "" and is not cached
            Assert.Equal("", GetURL("http://pages.example/missing.html"))
            Assert.Equal("", GetURL("http://pages.example/missing.html"))
            Assert.Equal(3, web.Requests.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TextHelpersHandleMissingDelimiters()
        Assert.Equal("42", getBetween("id=42&x", "id=", "&"))
        Assert.Equal("", getBetween("id=42", "id=", "&"))
        Assert.Equal("", getBetween("abc", "b", "c", 99))
        Assert.Equal("hi", stripTags("<b>hi</b>"))
        Assert.Equal("2.00 mb/s", kbToSpeed(2048).Replace(",", "."))
        Assert.Equal("100 b", bytesToString(100))
    End Sub
End Class
