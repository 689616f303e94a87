''' <summary>The main list's jobs with the stand-in site: tabs, search, find more, sort, thumbnails, browse.</summary>
<Collection("Client")>
Public Class ListTests
    Private ReadOnly form As Client = TestApp.OpenClient()

    <Fact>
    Public Sub ATabListsItsVideosWithSortButtonsThumbnailsAndMoreRows()
        ' ShowTab clicks the site's row and the tab, then waits until the list holds exactly 5
        ' rows and the loading indicator is off. Asserting before then could see a half-filled
        ' list.
        ShowTab(form, "newest", 5)
        ' Run executes the block on the UI thread and rethrows any assertion failure here,
        ' prefixed "UI thread:". The controls are only read from that thread.
        Run(Sub()
                Assert.Equal("example", mdlPluginManager.getCurrentPlugin())
                Assert.True(form.SearchBox.Visible)
                Assert.Equal({"Sunset over the bay", "Harbour at dawn", "Forest walk", "A removed video", "A video without its clip"}, RowNames(form.currentList))
                ' The third cell joins the name, the duration and two more values with CRLF.
                ' StartsWith lets the cell carry further lines after these four.
                Assert.StartsWith("Sunset over the bay" & vbCrLf & "(0:02)" & vbCrLf & "4.5" & vbCrLf & "1,200 views", form.currentList.Items(0).SubItems(2).Text)
                For Each button As String In {"views", "rating", "duration", "name", "sort"}
                    Assert.True(form.ListHeader.ButtonExists(button), button)
                Next
                Assert.True(form.btnFindMore.Enabled)
                Assert.False(form.lblNoResults.Visible)
            End Sub)
        ' each row's thumbnail replaces the default image as it arrives; a missing one shows the error image
        Assert.True(WaitUntil(Function() form.currentList.Items.Cast(Of GlacialComponents.Controls.GLItem).All(
            Function(row) row.SubItems(1).ImageIndex = form.thumbList.Images.IndexOfKey(row.SubItems(4).Text))))
        ' The Tag of each row is its videoItem. Row 0 has a thumbnail, so its cache file must
        ' exist. Row 3, "A removed video", got the error image, so no file is written for it.
        Dim sunset As PluginBase.PluginBase.videoItem = Read(Function() CType(form.currentList.Items(0).Tag, PluginBase.PluginBase.videoItem))
        Dim gone As PluginBase.PluginBase.videoItem = Read(Function() CType(form.currentList.Items(3).Tag, PluginBase.PluginBase.videoItem))
        Assert.True(File.Exists(mdlDownloadManager.GetThumbnailPath(sunset)))
        Assert.False(File.Exists(mdlDownloadManager.GetThumbnailPath(gone)))

        ' Only the click runs on the UI thread. The wait stays outside, because polling inside Run
        ' would block the message loop that delivers the next page.
        Run(Sub() form.btnFindMore.PerformClick())
        ' 7 is the 5 rows of the first page plus the 2 that the click appends.
        Assert.True(WaitUntil(Function() form.currentList.Count = 7 And Not form.loadingIndicator.Active))
        Run(Sub()
                Assert.Equal({"Rain on the window", "City lights"}, RowNames(form.currentList).Skip(5))
                ' Nothing more is offered after the second page, so the button is off.
                Assert.False(form.btnFindMore.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub SortButtonsOrderTheRowsBothWays()
        ShowTab(form, "newest", 5)
        Run(Sub()
                ClickHeaderButton(form.ListHeader, "views")
                Assert.Equal({"A removed video", "A video without its clip", "Harbour at dawn", "Sunset over the bay", "Forest walk"}, RowNames(form.currentList))
                ClickHeaderButton(form.ListHeader, "views")
                Assert.Equal({"Forest walk", "Sunset over the bay", "Harbour at dawn", "A video without its clip", "A removed video"}, RowNames(form.currentList))
                ClickHeaderButton(form.ListHeader, "name")
                Assert.Equal("A removed video", RowNames(form.currentList)(0))
                ' durations in time order: 0:02, 0:02, 1:10, 2:05, 12:40
                ClickHeaderButton(form.ListHeader, "duration")
                ' Skip(2) checks only the last three rows (1:10, 2:05, 12:40). The two 0:02 rows
                ' tie, so the test does not fix their order.
                Assert.Equal({"Forest walk", "A removed video", "Harbour at dawn"}, RowNames(form.currentList).Skip(2))
            End Sub)
    End Sub

    <Fact>
    Public Sub SearchListsItsResultsAndAnEmptyResultShowsTheNoResultsLabel()
        ShowTab(form, "toprated", 2)
        Run(Sub()
                ' A query of only spaces must start no search. The indicator is checked in the
                ' same UI call, before any load could have finished.
                form.SearchBox.Text = "  "
                PressEnter(form.SearchBox)
                Assert.False(form.loadingIndicator.Active)
                form.SearchBox.Text = "Cat"
                PressEnter(form.SearchBox)
            End Sub)
        ' "Cat" yields one row. The wait needs both the count and the indicator to settle.
        Assert.True(WaitUntil(Function() form.currentList.Count = 1 And Not form.loadingIndicator.Active))
        Assert.Equal({"Cat and the box"}, Read(Function() RowNames(form.currentList)))
        Run(Sub()
                form.SearchBox.Text = "nothing here"
                PressEnter(form.SearchBox)
            End Sub)
        Assert.True(WaitUntil(Function() form.currentList.Count = 0 And Not form.loadingIndicator.Active))
        Assert.True(Read(Function() form.lblNoResults.Visible))
    End Sub

    <Fact>
    Public Sub AnAdultTabAsksFirstWhenTheWarningIsOn()
        ShowTab(form, "toprated", 2)
        ' The answering thread must be started before the click. The modal dialog blocks the
        ' click's Run, and only the dialog's own message loop lets that thread's Invoke press
        ' "No".
        AnswerDialog("No")
        Run(Sub() ClickHeaderButton(form.topList, "afterdark"))
        ' Declining changes nothing that could be waited on, so a fixed second passes. The list
        ' must still show the toprated rows.
        Threading.Thread.Sleep(1000)
        Assert.Equal({"City lights", "Cat and the box"}, Read(Function() RowNames(form.currentList)))
        AnswerDialog("Yes")
        Run(Sub() ClickHeaderButton(form.topList, "afterdark"))
        Assert.True(WaitUntil(Function() RowNames(form.currentList).SequenceEqual({"Night swim"})))
    End Sub

End Class
