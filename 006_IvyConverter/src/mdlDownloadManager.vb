Public Module mdlDownloadManager

#Region "M : Download"
    ''' <summary>
    ''' IsInQueue checks keys, so entries must be added with the UniqueID as their key.
    ''' </summary>
    Private curDlList As New Collection

    Private dlList As String
    Private Sub LoadDLList()
        ' The flag is set only when the file exists. Until then every call checks the disk again
        ' and dlList stays Nothing, which IsDownloaded treats as not downloaded.
        Static hasLoaded As Boolean = False
        If hasLoaded Then Exit Sub

        If System.IO.File.Exists(GetDLListFile) Then
            dlList = System.IO.File.ReadAllText(GetDLListFile)
            hasLoaded = True
        End If
    End Sub
    Private Function GetDLListFile() As String
        Return IO.Path.Combine(Application.StartupPath, "dlList.txt")
    End Function

    Public Sub UpdateThumbnail(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal status As PluginBase.PluginBase.UpdateProgressStatusType, ByVal progress As Integer, ByVal e As System.EventArgs)
        Try
            Select Case status
                Case PluginBase.PluginBase.UpdateProgressStatusType.ThumbComplete
                    mdlQueues.DownloadThumbComplete(vItem, e)
                    ' Only ThumbComplete and ThumbNotFound tell the queue the thumbnail step is
                    ' over. NoThumbnail only sets an image, and any other status does
                    ' nothing.
                    mdlListFunctions.listAddThumbnail(vItem.UniqueID, GetThumbnailPath(vItem))
                    Exit Sub
                Case PluginBase.PluginBase.UpdateProgressStatusType.ThumbNotFound
                    mdlQueues.DownloadThumbComplete(vItem, e)
                    mdlListFunctions.listAddThumbnail(vItem.UniqueID, IO.Path.Combine(mdlPublic.GetImagesFolder, "list-error.png"))
                    Exit Sub
                Case PluginBase.PluginBase.UpdateProgressStatusType.NoThumbnail
                    mdlListFunctions.listAddThumbnail(vItem.UniqueID, IO.Path.Combine(mdlPublic.GetImagesFolder, "list-notfound.png"))
                    Exit Sub
            End Select
        Catch ex As Exception
            mdlLog.Log("UpdateThumbnail error : " & ex.ToString)
        End Try
    End Sub

    Public Sub PauseDL(ByVal vItem As PluginBase.PluginBase.videoItem)
        ' The status comes from the state before PauseDownload toggles it, so a paused item shows
        ' Resuming and a running one shows Paused. PauseDownload must stay the last call.
        If mdlQueues.IsDownloadPaused(vItem) Then
            mdlListFunctions.listChangeAction(vItem.UniqueID, mdlDownloadManager.DownloadResume)
            mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, mdlDownloadManager.DownloadResume)
        Else
            mdlListFunctions.listChangeAction(vItem.UniqueID, mdlDownloadManager.DownloadPaused)
            mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, mdlDownloadManager.DownloadPaused)
        End If
        mdlQueues.PauseDownload(vItem)

    End Sub

#Region "B : Check / Add : vitem "

    Public Function IsLocalFile(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        If vItem.parentSite = "local" Then Return True
        If vItem.parentSite = "dvd" Then Return True
        Return False
    End Function

    Public Function IsInQueue(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        If curDlList.Contains(vItem.UniqueID) Then Return True
        Return False
    End Function
    Private Sub RemoveInQueue(ByVal vItem As PluginBase.PluginBase.videoItem)
        If IsInQueue(vItem) Then curDlList.Remove(vItem.UniqueID)
    End Sub


    Public Sub AddToDownloaded(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal endPath As String)
        ' The record goes both to memory and to the file, so IsDownloaded sees it without
        ' reloading. Opening in append mode creates the file if it is missing.
        dlList = dlList + vbCrLf + vItem.UniqueID() + ";" + endPath

        mdlDishWasher.IncreaseDemoUses()
        Dim S As New IO.StreamWriter(GetDLListFile, True)
        S.Write(vbCrLf + vItem.UniqueID() + ";" + endPath)
        S.Close()
    End Sub
    Private Sub CheckDownloadedFileTasks(ByVal vItem As PluginBase.PluginBase.videoItem)
        Dim fullFilenameTemp As String = GetDownloadPath(vItem, False)

        'add extension (e.g. .flv)
        Try
            ' File.Move throws when the target exists, so an old copy is deleted first. Errors are
            ' ignored, and the path below still gets the extension.
            If IO.File.Exists(fullFilenameTemp & "." & vItem.fileExt) Then IO.File.Delete(fullFilenameTemp & "." & vItem.fileExt)
            IO.File.Move(fullFilenameTemp, fullFilenameTemp & "." & vItem.fileExt)
        Catch ex As Exception
        End Try

        fullFilenameTemp = fullFilenameTemp & "." & vItem.fileExt

        ' The path returned here, not the downloaded one, is what gets recorded and added to the
        ' library.
        fullFilenameTemp = VideoOutput.mdlCheckOutput.CheckOutputFile(fullFilenameTemp, vItem)

        'complete dl
        AddToDownloaded(vItem, fullFilenameTemp)

        mdlLibrary.addToLibrary(vItem.name, fullFilenameTemp)
    End Sub

    Public Function IsDownloaded(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        LoadDLList()

        ' Each record is written as a line break followed by "UniqueID;path", so this matches any
        ' record that starts with the ID, ignoring case.
        If InStr(dlList, vbCrLf & vItem.UniqueID, CompareMethod.Text) > 0 Then Return True

        Return False
    End Function
    Public Function GetFinalPath(ByVal vItem As PluginBase.PluginBase.videoItem) As String
        If IsDownloaded(vItem) Then
            Dim downloadItems As String() = Split(dlList, vbCrLf)
            Dim i As Integer

            For Each itm As String In downloadItems

                ' This returns everything after the first ";" of the first matching line, so a
                ' path containing ";" stays whole. It returns "" when nothing matches.
                If itm <> "" And itm.StartsWith(vItem.UniqueID) Then
                    i = itm.IndexOf(";")
                    If i > 0 Then
                        Return itm.Substring(i + 1)
                    End If
                End If
            Next
        End If
        Return ""
    End Function

#End Region
#End Region

#Region "B : Addresses : vItem"

    Public Function GetDownloadPath(ByVal vItem As PluginBase.PluginBase.videoItem, Optional ByVal TempFile As Boolean = True) As String
        'for dvd return source always
        If TempFile And vItem.parentSite = "dvd" Then Return vItem.source

        Dim foldr As String = ""
        Dim downloadFile As String
        If TempFile Then
            ' A local item's own source is returned, since combining with an empty folder leaves
            ' it unchanged.
            If vItem.parentSite = "local" Then
                foldr = ""
                downloadFile = vItem.source
            Else
                downloadFile = vItem.UniqueID & ".download"
                foldr = mdlPublic.GetTempVideosFolder()
            End If

        Else
            downloadFile = mdlQueues.cleanTitle(vItem.name).Trim
            ' Titles are cut to 21 characters, then trimmed. "A Very Long Title For This Clip"
            ' with ID x1 becomes "A Very Long Title For - x1.vc".
            If downloadFile.Length > 20 + 1 Then downloadFile = downloadFile.Substring(0, 20 + 1).Trim
            downloadFile = downloadFile & " - " & vItem.UniqueID & ".vc"
            foldr = mdlPublic.GetVideosFolder()

        End If

        Return IO.Path.Combine(foldr, downloadFile)
    End Function

    Public Function GetThumbnailPath(ByVal vItem As PluginBase.PluginBase.videoItem, Optional ByVal TempFile As Boolean = False) As String
        Dim foldr As String = ""
        Dim downloadFile As String
        downloadFile = vItem.UniqueID & ".thmb"
        foldr = mdlPublic.GetTempThumbFolder()

        If TempFile Then downloadFile = downloadFile & ".tmp"

        Return IO.Path.Combine(foldr, downloadFile)

    End Function
#End Region

#Region "B : Const : Status"
    ''' <summary>
    ''' downloadListClean and downloadListChangeStatus compare these texts literally, so changing
    ''' them changes which rows they match.
    ''' </summary>
    Public Const Completed As String = "Completed"


    Public Const DownloadPaused As String = "Paused"
    Public Const Downloading As String = "Downloading"
    Public Const Encoding As String = "Encoding"
    Public Const Cancelled As String = "Cancelled"

    Public Const DownloadError As String = "Error Downloading"
    Public Const EncodeError As String = "Error Encoding"

    Public Const DownloadResume As String = "Resuming"

    Public Const EncodeQueued As String = "Queued Encode"
    Public Const DownloadQueued As String = "Queued Download"

    Public Const DownloadUnavailable As String = "Unavailable Download"

#End Region


End Module
