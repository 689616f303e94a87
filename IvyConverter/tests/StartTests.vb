''' <summary>
''' Checks start-up: the licence gate refuses the shipped settings, and a separate copy of the
''' program started with a replaced HOME moves an older user.config's values into settings.txt. It
''' also checks that the shared main window opens with its folders, its one site, its restored
''' download and working view switches. The upgrade test runs in its own copied folder and kills
''' that process and deletes the folder in Finally. The other tests use the in-process program
''' through the "Client" collection.
''' </summary>
<Collection("Client")>
Public Class StartTests
    <Fact>
    Public Sub LicenceCheckRefusesTheShippedDefaults()
        Assert.Equal("Demo", Settings.DishType)
        Assert.False(mdlDishWasher.CheckUserValid())
        Assert.False(mdlDishWasher.IsValidLicense(False))
    End Sub

    <Fact>
    Public Sub AStartUpgradesTheSettingsOfTheOldVersionsUserConfig()
        ' CopyOfApp copies the top-level files and the plugins, images, ffmpeg and mplayer
        ' folders. It then deletes settings.txt, so the file polled below can only be written by
        ' the started copy.
        Dim copy As String = CopyOfApp()
        Dim home As String = Path.Combine(copy, "home")
        ' The old config lies under home/.local/share/<folder>/<version>/user.config. The version
        ' is taken from the loaded Client assembly, so the path follows whatever version the tests
        ' build.
        Dim oldConfig As String = Path.Combine(home, ".local", "share", "IvyConverter_evidencehere", GetType(Client).Assembly.GetName().Version.ToString, "user.config")
        Directory.CreateDirectory(Path.GetDirectoryName(oldConfig))
        File.WriteAllText(oldConfig, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><userSettings><IvyConverter.My.MySettings>" &
            "<setting name=""VideosFolder"" serializeAs=""String""><value>old-videos</value></setting>" &
            "<setting name=""DownloadLimit"" serializeAs=""String""><value>4</value></setting></IvyConverter.My.MySettings></userSettings></configuration>")
        Dim settingsFile As String = Path.Combine(copy, "settings.txt")
        Try
            StartCopy(copy, home)
            ' The test polls for "DownloadLimit=" and not only for the file. A file that exists
            ' may not yet hold the upgraded values.
            Assert.True(WaitUntil(Function() File.Exists(settingsFile) AndAlso File.ReadAllText(settingsFile).Contains("DownloadLimit="), 60))
            Assert.Contains("VideosFolder=old-videos", File.ReadAllText(settingsFile))
            Assert.Contains("DownloadLimit=4", File.ReadAllText(settingsFile))
        Finally
            ' pkill -f matches any process whose command line contains the copy's path. This ends
            ' the started program before its folder is deleted.
            Process.Start("pkill", "-f """ & copy & """").WaitForExit()
            Directory.Delete(copy, True)
        End Try
    End Sub

    <Fact>
    Public Sub ClientOpensWithItsViewsAndStartStepsDone()
        Dim form As Client = TestApp.OpenClient()
        Run(Sub()
                Assert.True(form.Visible)
                For Each folder As String In {"Cache", "Temp/Videos", "Temp/Thumbnails", "library/thumbs"}
                    Assert.True(Directory.Exists(Path.Combine(AppDir, folder)), folder)
                Next
                ' OpenClient installs only the example plugin, so exactly one site row is
                ' expected.
                Assert.Equal({"example"}, form.slSiteList.rows.Select(Function(r) r.pluginName))
                Assert.Equal("Example Videos", form.slSiteList.rows(0).niceName)
                ' The restored queue item may already have finished, so either state passes here.
                Assert.True(mdlDownloadManager.IsInQueue(SavedItem) Or mdlDownloadManager.IsDownloaded(SavedItem))
                ' the summary list's Downloads and Library rows switch the views, and back
                showCurrentList()
                ClickAt(form.slSummaryList, 20, 10)
                Assert.True(form.downloadList.Visible)
                Assert.False(form.currentList.Visible)
                ClickAt(form.slSummaryList, 20, 10)
                Assert.True(form.currentList.Visible)
                ClickAt(form.slSummaryList, 20, 165)
                Assert.True(form.LibraryCont.Visible)
                Assert.False(form.currentList.Visible)
                ClickAt(form.slSummaryList, 20, 165)
                Assert.True(form.currentList.Visible)
            End Sub)
        ' the restored download goes on to the library
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(SavedItem)))
    End Sub
End Class
