' Downloads one thumbnail from a URL to a file on a background thread at below-normal priority.
' The outcome is reported through the plugin progress delegate, together with the video item given
' at construction. StartToFile logs the transfer, sets the target path, then starts the thread.
Imports System.Net
Imports System.IO
Imports PluginBase.PluginBase
Public Class clsThumbnailLoader
    Dim gDownloadFrom As String
    Dim gDownloadTo As String
    Dim userCancel As Boolean
    Private downloadThread As Threading.Thread
    Private p_CallOnChange As UpdateProgressDelegate
    Private p_CallData As videoItem

    Public Sub New(ByVal URL As String, ByVal updateFunction As PluginBase.PluginBase.UpdateProgressDelegate, ByVal updateData As PluginBase.PluginBase.videoItem)
        p_CallOnChange = updateFunction
        p_CallData = updateData
        gDownloadFrom = URL
    End Sub

    Public Sub StartToFile(ByVal File As String)
        mdlLog.Log("Thumbnail from " & gDownloadFrom & " to " & File)
        gDownloadTo = File
        startDownload()
    End Sub

    Public Sub DownloadThumbnail()
        Try
            Dim Client As New WebClient
            Client.Headers(HttpRequestHeader.UserAgent) = "Mozilla/5.0 (Windows; U; Windows NT 5.1; en-US; rv:1.8.0.6) Gecko/20060111 Firefox/1.5.0.6"
            Client.DownloadFile(gDownloadFrom, gDownloadTo)
            ' The delegate runs on the download thread; success reports ThumbComplete at 100.
            p_CallOnChange.Invoke(p_CallData, UpdateProgressStatusType.ThumbComplete, 100, Nothing)
        Catch ex As Exception
            ' Any failure, such as a bad URL, a network error or a file write error, reports
            ' ThumbNotFound at 0 instead of throwing.
            p_CallOnChange.Invoke(p_CallData, UpdateProgressStatusType.ThumbNotFound, 0, Nothing)
        End Try
    End Sub


    Private Sub startDownload()
        Me.downloadThread = New Threading.Thread(AddressOf DownloadThumbnail)
        Me.downloadThread.Priority = Threading.ThreadPriority.BelowNormal
        Me.downloadThread.Start()
    End Sub

End Class
