''' <summary>
''' The listings of the automate rules: each runs the rule's plugin on a clsThread and hands its result to
''' AutomateParseList on the UI thread.
''' </summary>
Partial Module mdlAutomate
    Private WithEvents automateThread As clsThread

    Public Sub AutomateSearch(ByVal plugin As String, ByVal search As String)
        automateThread = New clsThread(AddressOf PluginBase.PluginBase.getPlugin(plugin).getSearch, search)
        automateThread.StartThread()
    End Sub

    Public Sub AutomateGetTopTab(ByVal plugin As String, ByVal action As String)
        automateThread = New clsThread(AddressOf PluginBase.PluginBase.getPlugin(plugin).getTopButton, action)
        automateThread.StartThread()
    End Sub

    Private Sub automateThread_getSearchComplete(ByVal Input As String, ByVal data As PluginBase.PluginBase.videoListItem) Handles automateThread.getSearchComplete
        If data.videos Is Nothing Then data.videos = New Collection
        CurClientForm.BeginInvoke(New listAddType(AddressOf AutomateParseList), data)
    End Sub
End Module
