<Collection("Client")>
Public Class StartTests
    <Fact>
    Public Sub LicenceCheckRefusesTheShippedDefaults()
        Assert.Equal("Demo", Settings.DishType)
        Assert.False(mdlDishWasher.CheckUserValid())
        Assert.False(mdlDishWasher.IsValidLicense(False))
    End Sub

    <Fact>
    Public Sub ClientOpensWithItsViewsAndStartStepsDone()
        Dim saved As New GenQueueSaveType(New GenQueueItemType With {.Type = QueueItemType.Download, .dlItemURl = "http://videos.example/clips/rain.flv",
            .vItem = New PluginBase.PluginBase.videoItem With {.id = "rain", .name = "Rain on the window", .parentSite = "example", .parentSiteNice = "Example Videos"}})
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ArrayList), New Type() {GetType(GenQueueSaveType)})
        Dim state As New StringWriter
        serializer.Serialize(state, New ArrayList From {saved})
        Dim form As Client = TestApp.OpenClient(state.ToString)
        Run(Sub()
                Assert.True(form.Visible)
                For Each folder As String In {"Cache", "Temp/Videos", "Temp/Thumbnails", "library/thumbs"}
                    Assert.True(Directory.Exists(Path.Combine(AppDir, folder)), folder)
                Next
                Assert.Equal({"example"}, form.slSiteList.rows.Select(Function(r) r.pluginName))
                Assert.Equal("Example Videos", form.slSiteList.rows(0).niceName)
                Assert.True(form.currentList.Visible)
                Assert.False(form.downloadList.Visible)
                Assert.True(mdlDownloadManager.IsInQueue(saved.vItem))
                Assert.Equal("Rain on the window", form.downloadList.Items(0).SubItems(1).Text)
            End Sub)
        ' the restored download goes on to the library
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(saved.vItem)))
    End Sub
End Class
