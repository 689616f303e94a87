''' <summary>
''' Runs one plugin call on a background thread and reports the result through an event. The
''' constructor overload picks the work by the delegate type it receives: a search term, a video
''' list to extend, a video item whose source is fetched, or a video item added as a local file.
''' Each overload stores the delegate and argument and creates the thread without starting it, so
''' StartThread must be called afterwards. The matching Complete event is raised on that worker
''' thread, so its handlers do not run on the caller's thread.
''' </summary>
Public Class clsThread
    Public Event getSearchComplete(ByVal Input As String, ByVal data As PluginBase.PluginBase.videoListItem)
    Public Event getSourceComplete(ByVal Input As PluginBase.PluginBase.videoItem, ByVal dlFile As PluginBase.PluginBase.DownloadInfo)
    Public Event getMoreComplete(ByVal Input As PluginBase.PluginBase.videoListItem, ByVal data As PluginBase.PluginBase.videoListItem)
    Private p As Threading.Thread
    Delegate Function getSearchDelegate(ByVal searchterm As String) As PluginBase.PluginBase.videoListItem
    Delegate Function getSourceDelegate(ByVal id As PluginBase.PluginBase.videoItem) As PluginBase.PluginBase.DownloadInfo
    Delegate Function getMoreDelegate(ByVal data As PluginBase.PluginBase.videoListItem) As PluginBase.PluginBase.videoListItem
    Private p_gsearch As getSearchDelegate
    Private p_gsource As getSourceDelegate
    Private p_getMore As getMoreDelegate
    Private p_addLocal As AddLocalFileType
    ''' <summary>
    ''' Holds the argument for the search, source and local-file overloads; it is typed Object so
    ''' one field can hold either a String or a videoItem, which is converted back when the delegate
    ''' is called.
    ''' </summary>
    Private p_param As Object
    Private p_getMoreParam As PluginBase.PluginBase.videoListItem
    Delegate Sub AddLocalFileType(ByVal vItem As PluginBase.PluginBase.videoItem)

    Private Sub CallGetMore()
        ' p_getMoreParam is passed back with the result so a handler can tell which list was
        ' extended.
        Dim dg As PluginBase.PluginBase.videoListItem = p_getMore(p_getMoreParam)
        RaiseEvent getMoreComplete(p_getMoreParam, dg)
    End Sub

    Public Sub New(ByVal CallFunction As getMoreDelegate, ByVal param As PluginBase.PluginBase.videoListItem)
        p_getMoreParam = param
        p_getMore = CallFunction
        p = New Threading.Thread(AddressOf CallGetMore)
    End Sub

    Private Sub CallGetSearch()
        Dim data As PluginBase.PluginBase.videoListItem = p_gsearch(p_param)
        RaiseEvent getSearchComplete(p_param, data)

    End Sub

    Public Sub New(ByVal CallFunction As getSearchDelegate, ByVal param As String)
        p_param = param
        p_gsearch = CallFunction
        p = New Threading.Thread(AddressOf CallGetSearch)
    End Sub

    Private Sub CallGetSource()
        Dim dlFile As PluginBase.PluginBase.DownloadInfo = p_gsource(p_param)
        RaiseEvent getSourceComplete(p_param, dlFile)
    End Sub

    Private Sub CallGetFile()
        ' The local-file call returns nothing, so no completion event is raised.
        p_addLocal(p_param)
    End Sub

    Public Sub New(ByVal CallFunction As AddLocalFileType, ByVal param As PluginBase.PluginBase.videoItem)
        p_addLocal = CallFunction
        p_param = param
        p = New Threading.Thread(AddressOf CallGetFile)
    End Sub

    Public Sub New(ByVal CallFunction As getSourceDelegate, ByVal param As PluginBase.PluginBase.videoItem)
        p_param = param
        p_gsource = CallFunction
        p = New Threading.Thread(AddressOf CallGetSource)
    End Sub

    ''' <summary>
    ''' A Thread can be started only once, so a second call throws ThreadStateException.
    ''' </summary>
    Public Sub StartThread()
        p.Start()
    End Sub

    Public Sub StopThread()
        If Not p Is Nothing Then
            ' Abort raises ThreadAbortException inside the running delegate, so its Complete event
            ' is not raised.
            p.Abort()
        End If
    End Sub
End Class
