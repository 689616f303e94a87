Option Explicit On 

Imports System.IO

''' <summary>
''' Holds the chosen plugin. currentPlugin stays Nothing until changePlugin runs.
''' </summary>
Module mdlPluginManager
    Private WithEvents currentThread As clsThread

    Public currentPlugin As PluginBase.PluginBase.BasePlugin = Nothing

    Public Sub updateSiteList()
        Dim pluginsList As Collection = PluginBase.PluginBase.getVisiblePluginList(False)
        Dim imagesFolder As String = Path.Combine(GetAppPath(), "images")

        Client.slSiteList.clear()

        For Each pluginName As String In pluginsList
            ' The icon path comes from the lowercased, trimmed name, e.g. "Site " gives
            ' images\site.png.
            Client.slSiteList.addControl(pluginName, Path.Combine(imagesFolder, pluginName.ToLower.Trim & ".png"))
        Next
        Client.slSiteList.repaint()
    End Sub

    Public Function getCurrentPlugin() As String
        If currentPlugin Is Nothing Then
            Return ""
        Else
            Return currentPlugin.getSiteName
        End If
    End Function

    Public Sub changePlugin(ByVal pluginName As String)
        ' updateTopTabs reads currentPlugin, so it must be set before the tabs are rebuilt.
        currentPlugin = PluginBase.PluginBase.getPlugin(pluginName)
        updateTopTabs()
        showCurrentList()
    End Sub

    Public Sub updateTopTabs()
        ' Expects currentPlugin to be set. Each tab button carries its topTabs object.
        Dim pTopTabs As Collection = currentPlugin.getOptions()

        Client.topList.ClearButtons()
        For Each topTab As PluginBase.PluginBase.topTabs In pTopTabs
            Client.topList.AddButton(topTab.name, topTab)
        Next

        Client.Refresh()
    End Sub

    Private Sub CloseCurThread()
        If Not currentThread Is Nothing Then
            currentThread.StopThread()
        End If
    End Sub
End Module
