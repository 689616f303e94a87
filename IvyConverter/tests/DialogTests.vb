''' <summary>Options, the plugin manager, updates and registration, against the stand-in servers.</summary>
<Collection("Client")>
Public Class DialogTests
    Private ReadOnly form As Client = TestApp.OpenClient()

    <Fact>
    Public Sub OptionsApplyKeepsTheChangesAndCancelDropsThem()
        ' Both halves use the project's default Options instance, so the second Show reopens the
        ' same form after Apply. The check after Cancel proves the 5 typed into the box was
        ' dropped and the applied 3 kept.
        Run(Sub()
                Global.IvyConverter.My.MyProject.Forms.Options.Show()
                Global.IvyConverter.My.MyProject.Forms.Options.downloadLimitBox.Value = 3
                Global.IvyConverter.My.MyProject.Forms.Options.btnApply.PerformClick()
                Assert.Equal(3D, Settings.DownloadLimit)
                Global.IvyConverter.My.MyProject.Forms.Options.Show()
                Global.IvyConverter.My.MyProject.Forms.Options.downloadLimitBox.Value = 5
                Global.IvyConverter.My.MyProject.Forms.Options.btnCancel.PerformClick()
                Assert.Equal(3D, Settings.DownloadLimit)
                ' Resets the shared limit to 2 and applies it, so later tests in the Client
                ' collection don't run with the limit of 3 set here.
                Settings.DownloadLimit = 2
                Settings.applyChanges()
            End Sub)
        ' a changed automate hour asks on closing, and No reverts it
        Dim hour As Integer = Settings.AutomateTime
        ' The answer is arranged before Run because the question only appears inside the Close
        ' call that Run performs.
        AnswerDialog("No")
        Run(Sub()
                ' A separate Options instance is used, so closing it leaves the default instance
                ' of the first block untouched.
                Dim dialog As New Options
                dialog.Show()
                ' Value Mod 12 + 1 differs from every value from 0 to 12: 12 becomes 1 and 5
                ' becomes 6. That makes sure the hour is changed, so the close question is raised.
                dialog.automateTime.Value = dialog.automateTime.Value Mod 12 + 1
                dialog.Close()
            End Sub)
        Assert.Equal(hour, Settings.AutomateTime)
        ' the version list: a missing DLL is listed as 0.0
        Assert.Equal(New Version(0, 0), Updates.GetDLLVersion("NoSuch.dll"))
        Assert.Equal(New Version(1, 1, 0, 0), Updates.GetDLLVersion("PluginBase.dll"))
    End Sub

    <Fact>
    Public Sub CleanCacheNowRemovesFilesUnreadForLongerThanTheExpiryWhileTheCacheIsOverItsSize()
        Dim cache As String = Path.Combine(AppDir, "Cache")
        ' Fills the cache past its limit with maxPageCacheSize + 1 files of 1 MiB each (New
        ' Byte(1048575) has 1048576 elements), plus one recent file. With a limit of 10 that is 12
        ' MiB, so at least two old files must go for the total to reach 10 MiB.
        For i As Integer = 1 To Settings.maxPageCacheSize + 1
            File.WriteAllBytes(Path.Combine(cache, "old-" & i & ".html"), New Byte(1048575) {})
            ' Each old file's last access is set three hours back, so it counts as unread for
            ' longer than the expiry. The recent file keeps the access time of its fresh write and
            ' must survive.
            File.SetLastAccessTime(Path.Combine(cache, "old-" & i & ".html"), Now.AddHours(-3))
        Next
        Dim recent As String = Path.Combine(cache, "recent.html")
        File.WriteAllBytes(recent, New Byte(1048575) {})
        Run(Sub()
                Global.IvyConverter.My.MyProject.Forms.Options.Show()
                ' Clean Cache is pressed with the cache tab shown, and Cancel then closes the
                ' dialog without keeping any other change.
                Global.IvyConverter.My.MyProject.Forms.Options.tbAll.SelectedTab = Global.IvyConverter.My.MyProject.Forms.Options.cacheTab
                Global.IvyConverter.My.MyProject.Forms.Options.btnCleanCache.PerformClick()
                Global.IvyConverter.My.MyProject.Forms.Options.btnCancel.PerformClick()
            End Sub)
        ' Cleaning may still be running when Run returns, so the total size is polled until it is
        ' at most the limit. The L suffix of 1048576L keeps the product in Long arithmetic.
        Assert.True(WaitUntil(Function()
                                  Try
                                      Return New DirectoryInfo(cache).GetFiles().Sum(Function(f) f.Length) <= Settings.maxPageCacheSize * 1048576L
                                  Catch ex As FileNotFoundException
                                      ' deleted by the cleaning while it was counted: count again
                                      Return False
                                  End Try
                              End Function, 10))
        Assert.True(File.Exists(recent))
        ' Removes the surviving recent file so it doesn't count toward the cache of later tests.
        File.Delete(recent)
    End Sub

    <Fact>
    Public Sub EachDialogOfTheMainWindowShowsItsFreshStateEveryTimeItOpens()
        ' One automate rule and the dish type Demo00 are set before the dialogs open; the finally
        ' block puts back an empty rule list and Demo.
        Settings.automateRules = New Collection From {New Settings.automateRule With {.action = "Use Search", .howMany = 1, .howManyString = "newest", .plugin = "example", .search = "cat"}}
        Settings.DishType = "Demo00"
        Try
            ' Each dialog is opened twice and changed each time. The second pass must still see
            ' the values of a fresh open, not the changes left by the first.
            For pass As Integer = 1 To 2
                ' The single rule gives two controls in the rules panel on both passes, so
                ' reopening does not pile up controls.
                Assert.Equal(2, FromSummaryDialog(Of Automate)(35, Function(d)
                                                                       Dim rows As Integer = d.pnlRules.Controls.Count
                                                                       d.btnApply.PerformClick()
                                                                       Return rows
                                                                   End Function))
                ' The first tab is selected on each open even though the previous pass left the
                ' cache tab selected.
                Assert.Equal(0, FromSummaryDialog(Of Options)(57, Function(d)
                                                                      Dim tab As Integer = d.tbAll.SelectedIndex
                                                                      d.tbAll.SelectedTab = d.cacheTab
                                                                      d.btnCancel.PerformClick()
                                                                      Return tab
                                                                  End Function))
                ' the main window takes clicks again
                Assert.True(Read(Function() form.Enabled))
                ' The quick encode test box is ticked on each open even though the previous pass
                ' unticked it.
                Assert.Equal(True, FromSummaryDialog(Of DVDEncode)(145, Function(d)
                                                                            Dim quick As Boolean = d.chkEncodeTest.Checked
                                                                            d.chkEncodeTest.Checked = False
                                                                            Return quick
                                                                        End Function))
                ' The user name field is empty on each open, though the previous pass typed a name
                ' into it.
                Assert.Equal("", FromSummaryDialog(Of Register)(189, Function(d)
                                                                         Dim name As String = d.UserName.Text
                                                                         d.UserName.Text = "A. User"
                                                                         Return name
                                                                     End Function))
            Next
        Finally
            Settings.automateRules = New Collection
            Settings.DishType = "Demo"
            Settings.applyChanges()
        End Try
    End Sub

    <Fact>
    Public Sub ThePluginManagerInstallsANewPluginAndUninstallsOneThroughTheUpdaterSteps()
        ' updateComponents(1) is the entry offering the installed example plugin, so
        ' CheckNewPlugin is False until its DLL is deleted.
        Dim installed As String = Path.Combine(AppDir, "plugins", "SiteexamplePlugin.dll")
        Dim offered As Updates.UpdateComponent = Updates.GetUpdateFile().updateComponents(1)
        Assert.False(Updates.CheckNewPlugin(offered))
        File.Delete(installed)
        Dim manager As Plugins = Read(Function() Global.IvyConverter.My.MyProject.Forms.Plugins)
        Dim list As String = Path.Combine(AppDir, "www", "updates.example", "site", "uploads", "Ivy", "getUpdates.php")
        Dim shipped As String = File.ReadAllText(list)
        ' Appends an entry for a plugin whose download is to fail, in the list's
        ' semicolon-separated form: name, title, version, download URL, target path and a flag.
        File.AppendAllText(list, "missing;Missing site plugin;1.0.0.0;http://updates.example/plugins/SitemissingPlugin.dll;plugins\SitemissingPlugin.dll;True" & vbCrLf)
        Try
            Assert.True(Updates.CheckNewPlugin(offered))
            Run(Sub() manager.Show())
            ' Two plugins are new, the deleted example plugin and the appended one, and the
            ' install group must be enabled before its buttons are used.
            Assert.True(WaitUntil(Function() manager.lstNew.Items.Count = 2 And manager.grpInstall.Enabled))
            ' a plugin whose download fails is neither queued nor shown as installed
            AnswerDialog("OK")
            Run(Sub()
                    manager.lstNew.SelectedItem = "Missing site plugin"
                    manager.btnInstall.PerformClick()
                End Sub)
            Assert.False(File.Exists(Path.Combine(AppDir, "updater.inf")))
            Assert.False(File.Exists(Path.Combine(AppDir, "plugins", "SitemissingPlugin.dll")))
            Assert.Contains("Missing site plugin", Read(Function() manager.lstNew.Items.Cast(Of Object).Select(Function(i) i.ToString).ToList()))
            Run(Sub()
                    manager.lstNew.SelectedIndex = 0
                    manager.btnInstall.PerformClick()
                End Sub)
            Assert.True(File.Exists(installed))
            ' A successful install writes updater.inf with three steps: a Kill line, the offered
            ' entry's update line unchanged, then a Run line.
            Dim steps() As String = File.ReadAllLines(Path.Combine(AppDir, "updater.inf"))
            Assert.StartsWith("Kill ", steps(0))
            Assert.Equal(offered.updateLine, steps(1))
            Assert.StartsWith("Run ", steps(2))
            ' Deleting the steps file lets the uninstall's steps be checked on their own.
            File.Delete(Path.Combine(AppDir, "updater.inf"))
            Run(Sub()
                    manager.lstInstalled.SelectedIndex = 0
                    manager.btnUninstall.PerformClick()
                    manager.Hide()
                End Sub)
            Dim removal As String = Updates.GetUpdaterLog()
            Assert.Contains("RemovePlugin example", removal)
            Assert.Contains("Run ", removal)
        Finally
            ' Restores the shipped update list and puts the example plugin back from the web
            ' folder, so later tests find it installed.
            File.WriteAllText(list, shipped)
            File.Delete(Path.Combine(AppDir, "plugins", "SitemissingPlugin.dll"))
            File.Delete(Path.Combine(AppDir, "updater.inf"))
            If Not File.Exists(installed) Then File.Copy(Path.Combine(AppDir, "www", "updates.example", "plugins", "SiteexamplePlugin.dll"), installed)
        End Try
    End Sub

    <Fact>
    Public Sub ANewerComponentIsDownloadedForIvyUpdaterAndAnUnreachableServerChangesNothing()
        Dim list As String = Path.Combine(AppDir, "www", "updates.example", "site", "uploads", "Ivy", "getUpdates.php")
        Dim shipped As String = File.ReadAllText(list)
        File.WriteAllText(Path.Combine(AppDir, "www", "updates.example", "VideoOutput.zip"), "zip")
        File.AppendAllText(list, "VideoOutput.dll;Video output;9.0.0.0;http://updates.example/VideoOutput.zip;VideoOutput.zip;True" & vbCrLf)
        Try
            ' An old date lets the next assertion see that a successful check stamps the current
            ' time.
            Settings.LastUpdateChecked = #1/1/2000#
            Updates.CheckUpdates(False)
            Assert.True(Settings.LastUpdateChecked > Now.AddMinutes(-5))
            ' The component is downloaded into the application folder under the entry's target
            ' path, with the content published above.
            Assert.Equal("zip", File.ReadAllText(Path.Combine(AppDir, "VideoOutput.zip")))
            ' The steps file has the same three-step shape as a plugin install, with the new
            ' entry's line in the middle.
            Dim steps() As String = File.ReadAllLines(Path.Combine(AppDir, "updater.inf"))
            Assert.StartsWith("Kill ", steps(0))
            Assert.Equal("VideoOutput.dll;Video output;9.0.0.0;http://updates.example/VideoOutput.zip;VideoOutput.zip;True", steps(1))
            Assert.StartsWith("Run ", steps(2))
        Finally
            File.WriteAllText(list, shipped)
            File.Delete(Path.Combine(AppDir, "updater.inf"))
            File.Delete(Path.Combine(AppDir, "VideoOutput.zip"))
        End Try
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
        Try
            Settings.LastUpdateChecked = #1/1/2000#
            Updates.CheckUpdates(False)
            ' A failed check leaves the old date in place and writes no updater steps.
            Assert.Equal(#1/1/2000#, Settings.LastUpdateChecked)
            Assert.Equal("", Updates.GetUpdaterLog())
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    <Fact>
    Public Sub RegistrationIsRefusedAndTheLicenceStaysInForce()
        ' RegisterUser refuses the name and key. After cancelChanges the user is still invalid and
        ' the dish type still Demo.
        Assert.False(mdlDishWasher.RegisterUser("A. User", "0123456789ABC"))
        Settings.cancelChanges()
        Assert.False(mdlDishWasher.CheckUserValid())
        Assert.Equal("Demo", Settings.DishType)
    End Sub

    <Fact>
    Public Sub TheTrayIconShowsTheCounts()
        Run(Sub()
                ' With two downloads and one encode, the tooltip reads "Ivy", "2 downloads" and "1
                ' encode" on three lines, with the singular "encode" for a count of 1.
                form.slSummaryList.updateDownloads(2)
                form.slSummaryList.updateEncodes(1)
                form.slSummaryList.Refresh()
                Assert.Equal("Ivy" & vbCrLf & "2 downloads" & vbCrLf & "1 encode", form.NotifyIcon.Text)
                Assert.True(form.NotifyIcon.Visible)
                ' Both counts go back to 0 so later tests start from an empty summary.
                form.slSummaryList.updateDownloads(0)
                form.slSummaryList.updateEncodes(0)
            End Sub)
    End Sub
    <Fact>
    Public Sub TheWizardSavesEveryPagesChoicesOnFinish()
        Try
            Run(Sub()
                    Dim wizard As Wizard = Global.IvyConverter.My.MyProject.Forms.Wizard
                    wizard.Show()
                    wizard.txtVideosDefault.Text = VideosDir
                    wizard.optPSPYes.Checked = True
                    wizard.optTrayNo.Checked = True
                    ' Jumping to the last step makes Next finish the wizard, which hides it.
                    wizard.tbSteps.SelectedIndex = wizard.tbSteps.TabCount - 1
                    wizard.btnNext.PerformClick()
                    Assert.False(wizard.Visible)
                End Sub)
            ' The settings are read after cancelChanges, so each checked value must have been
            ' stored by the Finish click.
            Settings.cancelChanges()
            Assert.True(Settings.PSPRename)
            Assert.False(Settings.showInSystray)
            Assert.False(Settings.FirstRun)
            Assert.Equal(VideosDir, Settings.VideosFolder)
        Finally
            ' Restores the PSP and tray choices for later tests.
            Settings.PSPRename = False
            Settings.showInSystray = True
            Settings.applyChanges()
        End Try
    End Sub
    <Fact>
    Public Sub AStartWithUpdaterStepsHandsOverToIvyUpdaterWhichAppliesThemAndStartsTheProgramAgain()
        ' Works on a separate copy of the application with one pending step, removing the example
        ' plugin, so the running client is left alone.
        Dim copy As String = CopyOfApp()
        IO.File.WriteAllText(Path.Combine(copy, "updater.inf"), "RemovePlugin example" & vbCrLf)
        Try
            StartCopy(copy)
            ' The steps file disappears once the steps are applied: the example plugin is gone and
            ' the other plugin stays.
            Assert.True(WaitUntil(Function() Not IO.File.Exists(Path.Combine(copy, "updater.inf")), 60))
            Assert.False(IO.File.Exists(Path.Combine(copy, "plugins", "SiteexamplePlugin.dll")))
            Assert.True(IO.File.Exists(Path.Combine(copy, "plugins", "SiteOtherPlugin.dll")))
            ' the program is started again: with no steps left it runs its own start (the settings file written)
            Assert.True(WaitUntil(Function() IO.File.Exists(Path.Combine(copy, "settings.txt")), 60))
        Finally
            ' pkill -f kills every process whose command line contains the copy's path, and the
            ' copy is then deleted with its contents.
            Process.Start("pkill", "-f """ & copy & """").WaitForExit()
            Directory.Delete(copy, True)
        End Try
    End Sub
End Class
