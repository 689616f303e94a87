''' <summary>
''' Tracks the items being downloaded and encoded and the record of finished ones, and routes their
''' progress to the main list and the downloads pane. StartItem keys each item by UniqueID in
''' curDlList and hands it to the queues, either as a download or directly as an encode.
''' UpdateProgress, the queues' callback, moves the item from download to encode to output, and
''' drops it from curDlList when it finishes, fails or is cancelled. Finished outputs are appended
''' as "UniqueID;path" records to dlList.txt beside the application and mirrored in dlList, which is
''' read from that file on first need. The path helpers derive every temp, thumbnail and output name
''' from the item's UniqueID.
''' </summary>
Public Module mdlDownloadManager

#Region "Download"
    ''' <summary>
    ''' Keys are UniqueIDs, and an item counts as in progress exactly while its key is here, from
    ''' StartItem until UpdateProgress reports an end.
    ''' </summary>
    Private curDlList As New Collection

    Private dlList As String
    Private Sub LoadDLList()
        ' hasLoaded is set only after a successful read, so while the file is missing each call
        ' checks again and dlList stays Nothing. Once AddToDownloaded has created the file, the
        ' next call reads it, and the text read back includes the records already appended in
        ' memory.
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
        ' Exceptions from the queue and list updates are logged and not passed to the caller.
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

    ''' <summary>
    ''' The status text reflects the state before the call: an item the queues report as paused is
    ''' labelled Resuming, and any other item Paused. mdlQueues.PauseDownload is then called in both
    ''' cases.
    ''' </summary>
    Public Sub PauseDL(ByVal vItem As PluginBase.PluginBase.videoItem)
        If mdlQueues.IsDownloadPaused(vItem) Then
            mdlListFunctions.listChangeAction(vItem.UniqueID, mdlDownloadManager.DownloadResume)
            mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, mdlDownloadManager.DownloadResume)
        Else
            mdlListFunctions.listChangeAction(vItem.UniqueID, mdlDownloadManager.DownloadPaused)
            mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, mdlDownloadManager.DownloadPaused)
        End If
        mdlQueues.PauseDownload(vItem)

    End Sub

    ''' <summary>
    ''' Starts an item: records it in curDlList (IsInQueue), adds its downloads row and queues it: the download of
    ''' url, or, without a url (a local file, a DVD title, a restored encode), its encode with profile (the current
    ''' profile when none is given).
    ''' </summary>
    Public Sub StartItem(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal url As String, Optional ByVal profile As String = Nothing)
        ' This guard also keeps the keyed Collection.Add below from throwing on a repeated
        ' UniqueID.
        If IsInQueue(vItem) Then Exit Sub
        curDlList.Add(vItem, vItem.UniqueID)
        mdlDownloadListFunctions.downloadListAdd(vItem, vItem.UniqueID, vItem.name, vItem.parentSiteNice)
        If url = "" Then
            ' If replaces only Nothing, so an empty profile string is passed on as it is rather
            ' than replaced by the current profile.
            QueueEncode(vItem, If(profile, ProjectSettings.Settings.EncoderProfile))
        Else
            mdlListFunctions.listChangeAction(vItem.UniqueID, DownloadQueued)
            mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, DownloadQueued)
            mdlQueues.AddDownloadToQueue(url, AddressOf UpdateProgress, vItem)
        End If
    End Sub

    Private Sub QueueEncode(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal profile As String)
        mdlListFunctions.listChangeAction(vItem.UniqueID, EncodeQueued)
        mdlDownloadListFunctions.downloadListChangeStatus(vItem.UniqueID, EncodeQueued)
        mdlQueues.AddEncodeToQueue(AddressOf UpdateProgress, vItem, profile)
    End Sub

    ''' <summary>
    ''' Queues a DVD title's encode with the chosen profile. The source is the title as mencoder takes it; the audio
    ''' track, the quick test's frame limit (the 3000 frames that clsEncoder counts its progress against) and the drive
    ''' (a drive or a DVD-Video folder) follow as mencoder options, inside the quotes that the profiles put around the
    ''' input: "dvd://2" -aid 128 -frames 3000 -dvd-device "D:". A quick test encodes only the start (format "dvdquick").
    ''' </summary>
    Public Sub AddDVD(ByVal name As String, ByVal title As Integer, ByVal profile As String, ByVal drive As String, ByVal audioId As String, ByVal quickTest As Boolean)
        Dim vItem As New PluginBase.PluginBase.videoItem
        vItem.name = If(name = "", "DVD", name) & " - Title " & title
        ' Appending Now.Ticks gives two rips of the same title different ids.
        vItem.id = vItem.name & " " & Now.Ticks
        vItem.parentSite = "dvd"
        vItem.parentSiteNice = "DVD"
        vItem.source = "dvd://" & title
        Dim options As String = ""
        If audioId <> "" Then options &= " -aid " & audioId
        If quickTest Then options &= " -frames 3000"
        ' A trailing backslash is removed, so "D:\" becomes "D:"; an empty drive or "Auto Detect"
        ' adds no option.
        If drive <> "" And drive <> "Auto Detect" Then options &= " -dvd-device " & drive.TrimEnd("\"c)
        If options <> "" Then vItem.source &= """" & options.Insert(options.LastIndexOf(" ") + 1, """")
        vItem.format = If(quickTest, "dvdquick", "dvd")
        StartItem(vItem, "", profile)
    End Sub

    ''' <summary>
    ''' The progress callback of downloads and encodes (they call it from their worker threads): the work is done on
    ''' the UI thread. It moves an item from its download to its encode and, once encoded, to the output step.
    ''' </summary>
    Public Sub UpdateProgress(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal status As PluginBase.PluginBase.UpdateProgressStatusType, ByVal progress As Integer, ByVal e As System.EventArgs)
        ' A call made off the UI thread is re-posted with BeginInvoke and returns at once; when
        ' there is no client form, the work runs on the calling thread.
        If CurClientForm IsNot Nothing AndAlso CurClientForm.InvokeRequired Then
            CurClientForm.BeginInvoke(New PluginBase.PluginBase.UpdateProgressDelegate(AddressOf UpdateProgress), vItem, status, progress, e)
            Exit Sub
        End If
        Dim uid As String = vItem.UniqueID
        Try
            Select Case status
                Case PluginBase.PluginBase.UpdateProgressStatusType.Downloading
                    ' Download progress carries its numbers in e; the progress argument is not
                    ' used in this branch.
                    Dim p As Downloader.clsDownload.dlProgressChanged = CType(e, Downloader.clsDownload.dlProgressChanged)
                    mdlListFunctions.listUpdateProgress(uid, Downloading, p.percentage, CStr(p.ReceivedSize), CStr(p.totalSize), p.speed)
                    mdlDownloadListFunctions.downloadListUpdateProgess(uid, p.percentage, p.speed)
                    mdlDownloadListFunctions.downloadListUpdateSize(uid, CInt(p.ReceivedSize), CInt(p.totalSize))
                    ' Only an active, unpaused download relabels the row, so a late progress event
                    ' does not overwrite Paused.
                    If mdlQueues.IsDownloading(vItem) AndAlso Not mdlQueues.IsDownloadPaused(vItem) Then mdlDownloadListFunctions.downloadListChangeStatus(uid, Downloading)
                Case PluginBase.PluginBase.UpdateProgressStatusType.DownloadComplete
                    mdlQueues.DownloadFileComplete(vItem, e)
                    ' A finished download is always followed by an encode with the current profile
                    ' setting, not with a profile given to StartItem.
                    QueueEncode(vItem, ProjectSettings.Settings.EncoderProfile)
                Case PluginBase.PluginBase.UpdateProgressStatusType.Encoding
                    mdlListFunctions.listUpdateProgress(uid, Encoding, progress)
                    mdlDownloadListFunctions.downloadListUpdateProgess(uid, progress, 0)
                    mdlDownloadListFunctions.downloadListChangeStatus(uid, Encoding)
                Case PluginBase.PluginBase.UpdateProgressStatusType.EncodeComplete
                    ' Order matters here: the queue slot is released and the temp download removed
                    ' before the output is renamed and recorded. The item also leaves curDlList
                    ' before the rows are marked complete, so the button refresh in
                    ' downloadListComplete finds it downloaded rather than queued.
                    mdlQueues.EncodeComplete(vItem)
                    mdlQueues.RemoveDownloadFile(vItem)
                    CheckDownloadedFileTasks(vItem)
                    RemoveInQueue(vItem)
                    mdlListFunctions.listCompleteProgress(uid)
                    mdlDownloadListFunctions.downloadListComplete(uid)
                Case PluginBase.PluginBase.UpdateProgressStatusType.DownloadError, PluginBase.PluginBase.UpdateProgressStatusType.DownloadCancelled
                    mdlQueues.DownloadFileComplete(vItem, e)
                    ' Removing the key lets the same item be started again with StartItem.
                    RemoveInQueue(vItem)
                    Dim text As String = If(status = PluginBase.PluginBase.UpdateProgressStatusType.DownloadError, DownloadError, Cancelled)
                    mdlListFunctions.listError(uid, text)
                    mdlDownloadListFunctions.downloadListChangeStatus(uid, text)
                Case PluginBase.PluginBase.UpdateProgressStatusType.EncodeError, PluginBase.PluginBase.UpdateProgressStatusType.EncodeCancelled
                    mdlQueues.EncodeComplete(vItem)
                    RemoveInQueue(vItem)
                    Dim text As String = If(status = PluginBase.PluginBase.UpdateProgressStatusType.EncodeError, EncodeError, Cancelled)
                    mdlListFunctions.listError(uid, text)
                    mdlDownloadListFunctions.downloadListChangeStatus(uid, text)
            End Select
        Catch ex As Exception
            mdlLog.Log("UpdateProgress error : " & ex.ToString)
        End Try
    End Sub

#Region "Check / Add : vItem"

    Public Function IsLocalFile(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        ' Local files and DVD titles are the two sources that need no download.
        If vItem.parentSite = "local" Then Return True
        If vItem.parentSite = "dvd" Then Return True
        Return False
    End Function

    Public Function IsInQueue(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        If curDlList.Contains(vItem.UniqueID) Then Return True
        Return False
    End Function
    Private Sub RemoveInQueue(ByVal vItem As PluginBase.PluginBase.videoItem)
        ' Collection.Remove throws for a missing key, hence the check.
        If IsInQueue(vItem) Then curDlList.Remove(vItem.UniqueID)
    End Sub


    Public Sub AddToDownloaded(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal endPath As String)
        ' The in-memory text and the file receive the same record, a line break followed by
        ' "UniqueID;path", which is the shape IsDownloaded searches for. With dlList still
        ' Nothing, the concatenation yields just the record.
        dlList = dlList + vbCrLf + vItem.UniqueID() + ";" + endPath

        mdlDishWasher.IncreaseDemoUses()
        Dim writer As New IO.StreamWriter(GetDLListFile, True)
        writer.Write(vbCrLf + vItem.UniqueID() + ";" + endPath)
        writer.Close()
    End Sub
    Private Sub CheckDownloadedFileTasks(ByVal vItem As PluginBase.PluginBase.videoItem)
        ' With False, GetDownloadPath gives the encoder's output as "title - UniqueID.vc". Here it
        ' gains the item's extension, so an item named "My Clip" with ID "abc" and extension "mp4"
        ' becomes "My Clip - abc.vc.mp4".
        Dim fullFilename As String = GetDownloadPath(vItem, False)

        'add extension (e.g. .flv)
        Try
            ' File.Move throws when the target exists, so an old copy is deleted first. On an error
            ' nothing is recorded or added to the library.
            If IO.File.Exists(fullFilename & "." & vItem.fileExt) Then IO.File.Delete(fullFilename & "." & vItem.fileExt)
            IO.File.Move(fullFilename, fullFilename & "." & vItem.fileExt)
        Catch ex As Exception
            mdlLog.Log("Renaming the encoded file failed : " & ex.ToString)
            Exit Sub
        End Try

        fullFilename = fullFilename & "." & vItem.fileExt

        ' The checked output path may differ from the renamed one, and whatever it returns is what
        ' gets recorded and added to the library.
        fullFilename = VideoOutput.mdlCheckOutput.CheckOutputFile(fullFilename, vItem)

        'complete dl
        AddToDownloaded(vItem, fullFilename)

        mdlLibrary.addToLibrary(vItem.name, fullFilename)
    End Sub

    Public Function IsDownloaded(ByVal vItem As PluginBase.PluginBase.videoItem) As Boolean
        LoadDLList()

        ' Each record is written as a line break followed by "UniqueID;path", so this matches the
        ' record of the ID up to its separator, ignoring case.
        If InStr(dlList, vbCrLf & vItem.UniqueID & ";", CompareMethod.Text) > 0 Then Return True

        Return False
    End Function
    Public Function GetFinalPath(ByVal vItem As PluginBase.PluginBase.videoItem) As String
        If IsDownloaded(vItem) Then
            ' Records are split on line breaks and matched by their "UniqueID;" prefix. The first
            ' matching record, which is the oldest, supplies the text after its first semicolon;
            ' "" is returned when the item is not downloaded.
            Dim downloadItems As String() = Split(dlList, vbCrLf)
            Dim i As Integer

            For Each itm As String In downloadItems

                If itm <> "" And itm.StartsWith(vItem.UniqueID & ";") Then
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

#Region "Addresses : vItem"

    Public Function GetDownloadPath(ByVal vItem As PluginBase.PluginBase.videoItem, Optional ByVal TempFile As Boolean = True) As String
        'for dvd return source always
        If TempFile And vItem.parentSite = "dvd" Then Return vItem.source

        Dim folder As String = ""
        Dim downloadFile As String
        If TempFile Then
            ' A local item is encoded from its own file, so no folder is combined with it.
            If vItem.parentSite = "local" Then
                folder = ""
                downloadFile = vItem.source
            Else
                downloadFile = vItem.UniqueID & ".download"
                folder = mdlPublic.GetTempVideosFolder()
            End If

        Else
            downloadFile = mdlQueues.cleanTitle(vItem.name).Trim
            ' The cleaned title is trimmed, cut to 21 characters and trimmed again, so a
            ' 28-character title keeps only its first 21 characters before " - UniqueID.vc" is
            ' added.
            If downloadFile.Length > 21 Then downloadFile = downloadFile.Substring(0, 21).Trim
            downloadFile = downloadFile & " - " & vItem.UniqueID & ".vc"
            folder = mdlPublic.GetVideosFolder()

        End If

        Return IO.Path.Combine(folder, downloadFile)
    End Function

    Public Function GetThumbnailPath(ByVal vItem As PluginBase.PluginBase.videoItem, Optional ByVal TempFile As Boolean = False) As String
        Dim folder As String = ""
        Dim downloadFile As String
        ' Thumbnails live in the temp thumbnail folder as UniqueID.thmb, with ".tmp" appended for
        ' the temp variant.
        downloadFile = vItem.UniqueID & ".thmb"
        folder = mdlPublic.GetTempThumbFolder()

        If TempFile Then downloadFile = downloadFile & ".tmp"

        Return IO.Path.Combine(folder, downloadFile)

    End Function
#End Region

#Region "Status texts"
    ''' <summary>
    ''' These texts are both shown in the rows and compared against: downloadListClean removes rows
    ''' by them and downloadListChangeStatus checks DownloadError, so changing a text changes what
    ''' is matched.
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
