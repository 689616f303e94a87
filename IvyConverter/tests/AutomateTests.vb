''' <summary>The automate rules: the dialog, Run now, and the daily run at the set hour.</summary>
<Collection("Client")>
Public Class AutomateTests
    ''' <summary>
    ''' The client form is needed for CheckAutomateTime, which takes the clock time as an argument.
    ''' </summary>
    Private ReadOnly form As Client = TestApp.OpenClient()

    Private Function Rule(ByVal action As String, ByVal howMany As Integer, ByVal search As String) As Settings.automateRule
        ' Every rule uses the example plugin. The tests expect a search to bring back a video
        ' whose id equals the search text.
        Return New Settings.automateRule With {.action = action, .howMany = howMany, .howManyString = "newest", .plugin = "example", .search = search}
    End Function

    Private Function Video(ByVal id As String) As PluginBase.PluginBase.videoItem
        Return New PluginBase.PluginBase.videoItem With {.id = id, .parentSite = "example"}
    End Function

    <Fact>
    Public Sub TheRulesDialogLoadsAndSavesItsRows()
        Settings.automateRules = New Collection From {Rule("Use Search", 1, "cat"), Rule("toprated", 2, "")}
        Run(Sub()
                Global.IvyConverter.My.MyProject.Forms.Automate.Show()
                ' every control of a rule row takes a click at its centre (the + and - buttons too)
                For Each row As Control In Global.IvyConverter.My.MyProject.Forms.Automate.pnlRules.Controls
                    For Each c As Control In row.Controls
                        ' The check passes only if no other control covers the centre of this one.
                        Assert.Same(c, row.GetChildAtPoint(New Point(c.Left + c.Width \ 2, c.Top + c.Height \ 2)))
                    Next
                Next
                Global.IvyConverter.My.MyProject.Forms.Automate.btnApply.PerformClick()
            End Sub)
        ' The rules are read after Apply. Collection indexes start at 1.
        Dim saved As Collection = Settings.automateRules
        Assert.Equal(2, saved.Count)
        Assert.Equal("cat", CType(saved(1), Settings.automateRule).search)
        Assert.Equal("toprated", CType(saved(2), Settings.automateRule).action)
        Assert.Equal(2, CType(saved(2), Settings.automateRule).howMany)
        ' The rules are emptied so that later tests start without any.
        Settings.automateRules = New Collection
    End Sub

    <Fact>
    Public Sub RunNowQueuesTheFirstVideosOfEachRuleAndTheDailyRunFiresOncePerDayAtItsHour()
        Settings.automateRules = New Collection From {Rule("Use Search", 1, "lake"), Rule("Use Search", 1, "snow")}
        Run(Sub() mdlAutomate.RunAutomates())
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsDownloaded(Video("lake")) And mdlDownloadManager.IsDownloaded(Video("snow"))))

        ' The daily run is set for hour 5.
        Settings.AutomateTime = 5
        Settings.automateRules = New Collection From {Rule("Use Search", 1, "train")}
        ' 4:59 is before the set hour, so nothing may be queued. The sleep gives a wrongly started
        ' run time to show up.
        Run(Sub() form.CheckAutomateTime(#12/1/2026 4:59:00 AM#))
        Threading.Thread.Sleep(2000)
        Assert.False(Read(Function() mdlDownloadManager.IsInQueue(Video("train")) Or mdlDownloadManager.IsDownloaded(Video("train"))))
        ' 5:10 is past the hour, so the run must start and queue the train video.
        Run(Sub() form.CheckAutomateTime(#12/1/2026 5:10:00 AM#))
        Assert.True(WaitUntil(Function() mdlDownloadManager.IsInQueue(Video("train")) Or mdlDownloadManager.IsDownloaded(Video("train"))))
        Settings.automateRules = New Collection From {Rule("Use Search", 1, "boat")}
        ' A second check on the same day must not run again, even with a new rule.
        Run(Sub() form.CheckAutomateTime(#12/1/2026 5:40:00 AM#))
        Threading.Thread.Sleep(2000)
        Assert.False(Read(Function() mdlDownloadManager.IsInQueue(Video("boat")) Or mdlDownloadManager.IsDownloaded(Video("boat"))))
        Settings.automateRules = New Collection
        ' The rules are emptied and AutomateTime is set back to 12 for the other tests.
        Settings.AutomateTime = 12
    End Sub
End Class
