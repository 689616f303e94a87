' A queue manager for three kinds of work on video items: downloads, encodes and thumbnail
' fetches. Each kind has a waiting Collection, keyed by the item's UniqueID, plus a running set,
' and CheckQueue starts waiting work until the configured limit for that kind is reached. The
' completion callbacks (DownloadFileComplete, EncodeComplete, DownloadThumbComplete) free a slot
' and call CheckQueue again, which pulls the next item. SaveQueues stores running and waiting
' downloads and encodes as XML in the settings, leaving the progress delegates out. Thumbnails are
' counted with thumbsCount instead of being tracked as objects.
Imports PluginBase.PluginBase
Imports System.IO
Imports System.Xml.Serialization
Public Module mdlQueues
#Region "Types"
    Public Enum QueueItemType
        Download = 1
        Encode = 2
        Thumbnail = 3
    End Enum
    ''' <summary>
    ''' Pairs a running downloader with the queue entry that started it, so SaveQueues can still get
    ''' the entry back.
    ''' </summary>
    Private Structure curDownloadType
        Dim downloadItem As Downloader.clsDownload
        Dim qItem As GenQueueItemType
    End Structure
    Private Structure curEncodeType
        Dim encodeItem As Encoder.clsEncoder
        Dim qItem As GenQueueItemType
    End Structure

    Public Structure GenQueueItemType
        Dim Type As QueueItemType
        ''' <summary>
        ''' For downloads this holds the source URL; AddEncodeToQueue stores the encoder profile
        ''' name here instead.
        ''' </summary>
        Dim dlItemURl As String
        Dim UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate
        Dim vItem As PluginBase.PluginBase.videoItem
        ''' <summary>
        ''' Restores a saved entry. The delegate is not serialized, so the caller must supply it
        ''' again.
        ''' </summary>
        Sub New(ByVal old As GenQueueSaveType, ByVal updProgress As PluginBase.PluginBase.UpdateProgressDelegate)
            Me.Type = old.Type
            Me.dlItemURl = old.dlItemURl
            Me.vItem = old.vItem

            Me.UpdateProgress = updProgress
        End Sub
    End Structure
    ''' <summary>
    ''' The serializable form of a queue entry. It has the same fields minus the UpdateProgress
    ''' delegate, which XmlSerializer cannot write.
    ''' </summary>
    Public Structure GenQueueSaveType
        Dim Type As QueueItemType
        Dim dlItemURl As String
        Dim vItem As PluginBase.PluginBase.videoItem
        Sub New(ByVal old As GenQueueItemType)
            Me.Type = old.Type
            Me.dlItemURl = old.dlItemURl
            Me.vItem = old.vItem
        End Sub
    End Structure

#End Region

#Region "Queueing"
    ''' <summary>
    ''' The number of thumbnail loaders started and not yet reported complete; it is compared
    ''' against ThumbLimit.
    ''' </summary>
    Private thumbsCount As Integer
    ''' <summary>
    ''' Running downloads and encodes are keyed by UniqueID, so cancel, pause and completion lookups
    ''' go straight to the item.
    ''' </summary>
    Private curDownloads As New Collection
    Private curEncodes As New Collection
    Private DownloadQueue As New Collection
    Private EncodeQueue As New Collection
    Private ThumbQueue As New Collection
    Private pauseThumbs As Boolean
    ''' <summary>
    ''' Only running downloads and encodes count here; waiting items and thumbnails do not.
    ''' </summary>
    Public Function queuedItems() As Boolean
        Return curEncodes.Count + curDownloads.Count > 0
    End Function
    ''' <summary>
    ''' Saves running downloads, then running encodes, then waiting downloads, then waiting encodes.
    ''' Thumbnails are not saved.
    ''' </summary>
    Public Sub SaveQueues()
        Dim savedItems As New ArrayList
        For Each o As Object In curDownloads
            ' o is typed Object, so qItem is resolved by late binding at run time.
            savedItems.Add(New GenQueueSaveType(o.qItem))
        Next
        For Each o As Object In curEncodes
            savedItems.Add(New GenQueueSaveType(o.qItem))
        Next
        For Each o As Object In DownloadQueue
            Dim k As GenQueueItemType = o
            savedItems.Add(New GenQueueSaveType(k))
        Next
        For Each o As Object In EncodeQueue
            Dim k As GenQueueItemType = o
            savedItems.Add(New GenQueueSaveType(k))
        Next

        ' The ArrayList holds Objects, so the element type has to be given to XmlSerializer
        ' explicitly.
        Dim extraTypes(0) As Type
        extraTypes(0) = GetType(GenQueueSaveType)
        Dim xSerializer As XmlSerializer = New XmlSerializer(savedItems.GetType, extraTypes)
        Dim sw As New StringWriter()
        xSerializer.Serialize(sw, savedItems)
        ProjectSettings.Settings.QueueState = sw.ToString
        ProjectSettings.Settings.applyChanges()
    End Sub
#Region "Queue Management"
    ''' <summary>
    ''' The item is keyed by UniqueID, so queuing a video that is already waiting in the same queue
    ''' makes Collection.Add throw.
    ''' </summary>
    Private Sub AddToQueue(ByVal Item As GenQueueItemType, ByVal UpdateProgress As UpdateProgressDelegate, ByVal vItem As videoItem)
        Item.UpdateProgress = UpdateProgress
        Item.vItem = vItem
        mdlLog.Log("Adding an item to queue; " & Item.ToString)

        If Item.Type = QueueItemType.Download Then
            DownloadQueue.Add(Item, Item.vItem.UniqueID)
        ElseIf Item.Type = QueueItemType.Encode Then
            EncodeQueue.Add(Item, Item.vItem.UniqueID)
        ElseIf Item.Type = QueueItemType.Thumbnail Then
            ThumbQueue.Add(Item, Item.vItem.UniqueID)
        End If
        ' Starts the new item right away if a slot of its kind is free.
        CheckQueue(Item.Type)
    End Sub
    Public Function IsDownloading(ByVal vItem As videoItem)
        Return curDownloads.Contains(vItem.UniqueID)
    End Function
    ''' <summary>
    ''' Checks running downloads first, then waiting downloads, waiting encodes and running encodes.
    ''' Waiting items are removed here and reported as cancelled with progress 0. Running ones are
    ''' only told to stop, and their own classes report the result.
    ''' </summary>
    Public Sub CancelItem(ByVal vItem As videoItem)
        Try
            mdlLog.Log("CancelItem : " & vItem.ToString)
            If curDownloads.Contains(vItem.UniqueID) Then
                Dim k As curDownloadType = curDownloads(vItem.UniqueID)
                k.downloadItem.CancelDownload()
            ElseIf DownloadQueue.Contains(vItem.UniqueID) Then
                DownloadQueue.Remove(vItem.UniqueID)
                mdlDownloadManager.UpdateProgress(vItem, UpdateProgressStatusType.DownloadCancelled, 0, Nothing)
            ElseIf EncodeQueue.Contains(vItem.UniqueID) Then
                EncodeQueue.Remove(vItem.UniqueID)
                mdlDownloadManager.UpdateProgress(vItem, UpdateProgressStatusType.EncodeCancelled, 0, Nothing)
            ElseIf curEncodes.Contains(vItem.UniqueID) Then
                Dim k As curEncodeType = curEncodes(vItem.UniqueID)
                k.encodeItem.CloseProcess()
            Else
                mdlLog.Log("Can't cancel item when it doesn't exist")
            End If
        Catch ex As Exception
            mdlLog.Log("Error : " & ex.ToString)
        End Try
    End Sub
    Public Sub CancelAllDownloads()
        Try
            ' Only running downloads are stopped; waiting ones are untouched, and an exception in
            ' one cancel ends the loop for the rest.
            For Each o As Object In curDownloads
                Dim k As curDownloadType = o
                k.downloadItem.CancelDownload()
            Next
        Catch ex As Exception
            mdlLog.Log("Error : " & ex.ToString)
        End Try
    End Sub
    Public Sub CancelAllEncodes()
        Try
            For Each o As Object In curEncodes
                Dim k As curEncodeType = o
                ' One failing close does not keep the others running.
                Try
                    k.encodeItem.CloseProcess()
                Catch ex As Exception
                    mdlLog.Log("Error : " & ex.ToString)
                End Try
            Next
        Catch ex As Exception
            mdlLog.Log("Error : " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The waiting queues are emptied before the running work is stopped.
    ''' </summary>
    Public Sub ClearQueues()
        mdlLog.Log("Clearing all queues")
        DownloadQueue.Clear()
        EncodeQueue.Clear()
        ThumbQueue.Clear()
        CancelAllDownloads()
        CancelAllEncodes()
    End Sub
    Public Sub clearThumbnailQueue(Optional ByVal SendErrorUpdate As Boolean = True)
        mdlLog.Log("ClearThumbnails Queue")
        Try
            ' While set, CheckQueue starts no thumbnails, so an UpdateProgress callback fired
            ' during the drain cannot pull from the queue being emptied.
            pauseThumbs = True
            If SendErrorUpdate Then
                While ThumbQueue.Count <> 0
                    ' Collection indexes start at 1, so this always takes the current head.
                    Dim k As GenQueueItemType = ThumbQueue(1)
                    k.UpdateProgress.Invoke(k.vItem, UpdateProgressStatusType.ThumbNotFound, 0, Nothing)
                    ThumbQueue.Remove(1)
                End While
            Else
                ThumbQueue.Clear()
            End If
            ' The count goes back to zero even though loaders already started may still finish.
            ' DownloadThumbComplete stops at zero, so it never goes negative.
            thumbsCount = 0
            pauseThumbs = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A running download that is not currently downloading counts as paused. An item that is not
    ''' running makes the lookup throw, which is logged and returns False.
    ''' </summary>
    Public Function IsDownloadPaused(ByVal vItem As videoItem) As Boolean
        Try
            Dim k As curDownloadType = curDownloads(vItem.UniqueID)
            If Not k.downloadItem.downloading Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Log("Error : " & ex.ToString)
            Return False
        End Try
    End Function
    Public Sub PauseDownload(ByVal vItem As videoItem)
        Try
            Dim k As curDownloadType = curDownloads(vItem.UniqueID)
            k.downloadItem.pauseDownload()
        Catch ex As Exception
            Log("Error : " & ex.ToString)
        End Try
    End Sub
    Public Sub AddThumbnailsToQueue(ByVal UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate, ByVal vItems() As videoItem)
        For i As Integer = 0 To vItems.Length - 1
            If vItems(i).thumbnail <> "" Then
                Dim k As New GenQueueItemType
                k.vItem = vItems(i)
                k.Type = QueueItemType.Thumbnail
                k.UpdateProgress = UpdateProgress
                ' Added without a key, unlike AddToQueue, so CancelItem cannot find these entries
                ' by UniqueID.
                ThumbQueue.Add(k)
            Else
                ' Items with no thumbnail URL are reported at once with NoThumbnail and never
                ' queued.
                UpdateProgress.Invoke(vItems(i), UpdateProgressStatusType.NoThumbnail, 0, Nothing)
            End If
        Next
        CheckQueue(QueueItemType.Thumbnail)
    End Sub
    Public Sub AddThumbnailToQueue(ByVal UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate, ByVal vItem As PluginBase.PluginBase.videoItem)
        Dim k As New GenQueueItemType
        k.Type = QueueItemType.Thumbnail
        mdlQueues.AddToQueue(k, UpdateProgress, vItem)
    End Sub
    Public Sub AddEncodeToQueue(ByVal UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate, ByVal vItem As PluginBase.PluginBase.videoItem, ByVal ProfileToUse As String)
        Dim k As New GenQueueItemType
        k.Type = QueueItemType.Encode
        k.dlItemURl = ProfileToUse
        mdlQueues.AddToQueue(k, UpdateProgress, vItem)
    End Sub
    ''' <summary>
    ''' The file is deleted only when the video was downloaded, not picked locally, and the setting
    ''' asks for originals to be removed. It is the same path StartTopDownload writes to and
    ''' StartTopEncode reads from.
    ''' </summary>
    Public Sub RemoveDownloadFile(ByVal vItem As videoItem)
        Dim file As String = mdlDownloadManager.GetDownloadPath(vItem, True)
        If mdlDownloadManager.IsLocalFile(vItem) = False And ProjectSettings.Settings.RemoveOriginalVideos = True Then
            If System.IO.File.Exists(file) Then
                System.IO.File.Delete(file)
            End If
        End If
    End Sub
    Public Sub AddDownloadToQueue(ByVal ItemURL As String, ByVal UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate, ByVal vItem As PluginBase.PluginBase.videoItem)
        Dim k As New GenQueueItemType
        k.Type = QueueItemType.Download
        k.dlItemURl = ItemURL
        mdlQueues.AddToQueue(k, UpdateProgress, vItem)
    End Sub
#End Region
#Region "QueueProcessing"
    ''' <summary>
    ''' Each loop runs until the limit is reached or the queue is empty. For example, with
    ''' EncoderLimit 2, no running encodes and 3 waiting, two encodes start and one keeps waiting.
    ''' The summary list shows running plus waiting.
    ''' </summary>
    Private Sub CheckQueue(ByVal Type As QueueItemType)
        If Type = QueueItemType.Encode Then
            While (curEncodes.Count >= ProjectSettings.Settings.EncoderLimit Or EncodeQueue.Count = 0) = False
                StartTop(QueueItemType.Encode)
            End While
            Client.slSummaryList.updateEncodes(curEncodes.Count + EncodeQueue.Count)
        ElseIf Type = QueueItemType.Download Then
            While (curDownloads.Count >= ProjectSettings.Settings.DownloadLimit Or DownloadQueue.Count = 0) = False
                StartTop(QueueItemType.Download)
            End While
            Client.slSummaryList.updateDownloads(curDownloads.Count + DownloadQueue.Count)
        ElseIf Type = QueueItemType.Thumbnail Then
            ' Thumbnails also stop while pauseThumbs is set by clearThumbnailQueue.
            While (thumbsCount >= ProjectSettings.Settings.ThumbLimit Or ThumbQueue.Count = 0 Or pauseThumbs = True) = False
                StartTop(QueueItemType.Thumbnail)
            End While
        End If
    End Sub
    Private Sub StartTop(ByVal Type As QueueItemType)
        mdlLog.Log("Start a top " & Type)
        If Type = QueueItemType.Download Then
            StartTopDownload()
        ElseIf Type = QueueItemType.Encode Then
            StartTopEncode()
        ElseIf Type = QueueItemType.Thumbnail Then
            StartTopThumb()
        End If
    End Sub
    Private Sub StartTopThumb()
        mdlLog.Log("Start a thumbnail download")
        ' The head is removed and counted before loading starts, so the next loop iteration sees
        ' the updated count.
        Dim qItem As GenQueueItemType = ThumbQueue(1)
        ThumbQueue.Remove(1)
        thumbsCount += 1
        ' A thumbnail that is already at its final path is reported complete right away.
        ' thumbsCount stays raised until DownloadThumbComplete is called.
        If Not File.Exists(mdlDownloadManager.GetThumbnailPath(qItem.vItem, False)) Then
            Dim Getter As New clsThumbnailLoader(qItem.vItem.thumbnail, qItem.UpdateProgress, qItem.vItem)
            ' Writes to the temporary path (True); DownloadThumbComplete later moves it to the
            ' final path.
            Getter.StartToFile(mdlDownloadManager.GetThumbnailPath(qItem.vItem, True))
        Else
            qItem.UpdateProgress.Invoke(qItem.vItem, UpdateProgressStatusType.ThumbComplete, 0, Nothing)
        End If
    End Sub
    Private Sub StartTopDownload()
        Dim qItem As GenQueueItemType = DownloadQueue(1)
        DownloadQueue.Remove(1)
        mdlLog.Log("Starting download : " & qItem.dlItemURl)
        Dim running As New curDownloadType
        running.qItem = qItem
        running.downloadItem = New Downloader.clsDownload(qItem.dlItemURl, qItem.UpdateProgress, qItem.vItem, False)
        ' Writes to the True path, which StartTopEncode later uses as its input.
        running.downloadItem.StartToFile(mdlDownloadManager.GetDownloadPath(qItem.vItem, True))
        curDownloads.Add(running, qItem.vItem.UniqueID)
    End Sub
    Private Sub StartTopEncode()
        Dim qItem As GenQueueItemType = EncodeQueue(1)
        Dim Input As String = mdlDownloadManager.GetDownloadPath(qItem.vItem, True)
        EncodeQueue.Remove(1)
        Dim running As New curEncodeType
        running.qItem = qItem
        running.encodeItem = New Encoder.clsEncoder(qItem.vItem, qItem.UpdateProgress)
        ' Registered before Encode starts, so CancelItem and EncodeComplete can find it by
        ' UniqueID while it runs.
        curEncodes.Add(running, qItem.vItem.UniqueID)
        ' The output goes to the False path, the title is passed through cleanTitle, and dlItemURl
        ' carries the profile name set by AddEncodeToQueue.
        running.encodeItem.Encode(Input, mdlDownloadManager.GetDownloadPath(qItem.vItem, False), cleanTitle(qItem.vItem.name), qItem.vItem.format, qItem.dlItemURl)
    End Sub
    Public Sub EncodeComplete(ByVal vItem As videoItem)
        Try
            curEncodes.Remove(vItem.UniqueID)
        Catch ex As Exception
            Log("Error removing encode : " & ex.ToString)
        Finally
            ' In Finally, so a failed removal still lets the next waiting encode start.
            CheckQueue(QueueItemType.Encode)
        End Try
    End Sub
    Public Sub DownloadThumbComplete(ByVal vItem As videoItem, ByVal e As System.EventArgs)
        ' Moves the loaded file from the temporary path to the final path, which StartTopThumb
        ' checks to skip items already done.
        If System.IO.File.Exists(mdlDownloadManager.GetThumbnailPath(vItem, True)) Then
            System.IO.File.Move(mdlDownloadManager.GetThumbnailPath(vItem, True), mdlDownloadManager.GetThumbnailPath(vItem, False))
        End If
        If thumbsCount > 0 Then
            thumbsCount -= 1
        End If
        CheckQueue(QueueItemType.Thumbnail)
    End Sub
    Public Sub DownloadFileComplete(ByVal vItem As videoItem, ByVal e As System.EventArgs)
        If curDownloads.Contains(vItem.UniqueID) Then
            curDownloads.Remove(vItem.UniqueID)
        Else
            mdlLog.Log("Error deleting " & vItem.ToString)
        End If
        ' Runs whether or not the item was found, so a slot is refilled even after a lookup miss.
        CheckQueue(QueueItemType.Download)
    End Sub
#End Region
#End Region

#Region "Misc"
    Public Function cleanTitle(ByVal str As String) As String
        ' Keeps only ASCII letters, digits, underscore, hyphen and space, then trims the ends. For
        ' example, "My Video: Part #2! " becomes "My Video Part 2".
        Dim notAllowed As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9_\- ]")
        str = notAllowed.Replace(str, "")
        Return str.Trim()
    End Function
#End Region

End Module
