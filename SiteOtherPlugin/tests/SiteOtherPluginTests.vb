''' <summary>
''' Tests getSource of the "other" plugin against pages served by LocalWeb. A video file linked from
''' a page is found, a direct file address comes back untouched, and a page without a video yields
''' no URL.
''' </summary>
Public Class SiteOtherPluginTests
    Public Sub New()
        mdlCommon.SetAppPath(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        mdlWeb.SetCacheDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "ivy-cache-" & Guid.NewGuid.ToString("N")))
    End Sub

    Private Function Source(ByVal id As String) As DownloadInfo
        Return getPlugin("other").getSource(New videoItem With {.id = id, .parentSite = "other"})
    End Function

    <Fact>
    Public Sub GetSourceFindsTheVideoLinkInAPage()
        Using web As New LocalWeb
            web.Add("http://blog.example/post.html", "<html><p>A clip:</p><a href=""http://media.example/files/holiday.flv"">watch</a></html>")
            Assert.Equal("http://media.example/files/holiday.flv", Source("http://blog.example/post.html").URL)
        End Using
    End Sub

    <Fact>
    Public Sub DirectFilesPassAndPagesWithoutVideoGiveNothing()
        Using web As New LocalWeb
            web.Add("http://blog.example/empty.html", "<html><a href='/about.html'>about</a></html>")
            Assert.Equal("http://media.example/a.mp4", Source("http://media.example/a.mp4").URL)
            ' No request is made at all: a file address is answered without fetching it.
            Assert.Equal(0, web.Requests.Count)
            Assert.Null(Source("http://blog.example/empty.html").URL)
        End Using
    End Sub
End Class
