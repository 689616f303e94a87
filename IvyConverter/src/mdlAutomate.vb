Partial Module mdlAutomate
    Private currentRun As Collection
    Private currentRule As ProjectSettings.Settings.automateRule

    ''' <summary>
    ''' Each read of automateRules builds a new collection, so removing rules below from
    ''' currentRun leaves the stored rules as they are.
    ''' </summary>
    Public Sub RunAutomates()
        currentRun = ProjectSettings.Settings.automateRules

        IterateList()
    End Sub

    Public Sub IterateList()
        If currentRun.Count = 0 Then
            'list is empty, so stop this
            Exit Sub
        End If

        ' Collection indexes start at 1; rules are taken one at a time in order.
        currentRule = currentRun.Item(1)
        currentRun.Remove(1)

        If currentRule.action = "Use Search" Then
            AutomateSearch(currentRule.plugin, currentRule.search)
        Else
            AutomateGetTopTab(currentRule.plugin, currentRule.action)
        End If
    End Sub

    ''' <summary>
    ''' Looks at only the first howMany videos, so videos already downloaded reduce how many new
    ''' downloads start. It then moves on to the next rule.
    ''' </summary>
    Public Sub AutomateParseList(ByVal vList As PluginBase.PluginBase.videoListItem)
        Dim I As Integer
        Dim vItem As PluginBase.PluginBase.videoItem
        I = 0
        While I < vList.videos.Count And I < currentRule.howMany
            vItem = vList.videos.Item(I + 1)

            If IsDownloaded(vItem) = False Then
                mdlPluginManager.startDownload(vItem)
            End If
            I += 1
        End While
        IterateList()
    End Sub

End Module
