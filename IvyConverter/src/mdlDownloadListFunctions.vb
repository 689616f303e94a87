' Drives the downloads pane of the Client form, a GlacialComponents list in which each row holds
' one video item in its Tag and its progress in seven sub-items, addressed by the column constants
' below. A row is found again by matching the text of sub-item 0 against a video's UniqueID, so
' every update method first looks up the row's current position and then edits the sub-item it
' owns. The download manager moves a row through add, progress, size, status and completion calls.
' Each status change also recomputes which pane buttons are enabled from the selected rows.
Imports GlacialComponents.Controls
Imports MRG.Controls.UI

Module mdlDownloadListFunctions

    'download list items will be stored using "uniqueID" in the 1st col
    Public Const uniqueBarID As Integer = 0
    ''' <summary>
    ''' These indexes match the order in which downloadListSetup creates the columns and
    ''' downloadListAdd adds sub-items: UID 0, Name 1, Site 2, Progress 3, Speed 4, Downloaded 5,
    ''' Status 6. Changing one means changing all three places.
    ''' </summary>
    Public Const progressBarID As Integer = 3
    Public Const sizeBarID As Integer = 5
    Public Const speedBarID As Integer = 4
    Public Const statusBarID As Integer = 6

    'edits to download list items progress etc should use this in select
    'download list item index will change on sort so we should grab it every time


    '   '   ' '   '   '  add/update video  '   '   ' '  '   '   '

    'when the current download list includes a download item
    'the current download list will always be showing the download progres
    'and we cannot show the library with a current list download item loaded
    Public Sub showDownloadList()

        ' Every control of the search and library views is hidden before the pane's own list,
        ' background and buttons are shown, so the two views never appear together.
        Client.btnBrowse.Visible = False
        Client.btnCancel.Visible = False
        Client.btnDownload.Visible = False
        Client.btnFindMore.Visible = False
        Client.btnPause.Visible = False
        Client.btnWatch.Visible = False

        Client.SearchBox.Visible = False
        Client.currentList.Visible = False
        Client.currentListBackground.Visible = False
        Client.ListHeader.Visible = False
        Client.topList.Visible = False
        Client.loadingIndicator.Visible = False
        Client.lblNoResults.Visible = False


        'download list
        Client.SearchBox.Visible = False
        Client.loadingIndicator.Visible = False
        Client.downloadList.Visible = True
        Client.downloadListBackground.Visible = True
        Client.btnDownloadCancel.Visible = True
        Client.btnDownloadPause.Visible = True
        Client.btnDownloadFolder.Visible = True
        Client.btnDownloadWatch.Visible = True
        Client.btnDownloadClean.Visible = True

        Client.LibraryCont.Visible = False
        Client.slSummaryList.setBTL(True)
        Client.slSummaryList.setLibraryBTL(False)
    End Sub

    ''' <summary>
    ''' Enables each pane button from the selected rows only: Cancel when any row is in the download
    ''' manager's queue, Pause when any of those the queues report as downloading, and Folder and
    ''' Watch when any row is recorded as downloaded. With nothing selected, all buttons but Clean
    ''' are disabled.
    ''' </summary>
    Public Sub downloadListUpdateButtons()
        Dim anyInQueue As Boolean = False
        Dim anyDownloaded As Boolean = False
        Dim anyPaused As Boolean = False
        Dim anyWatchable As Boolean = False

        If Client.downloadList.SelectedItems.Count > 0 Then
            For Each sel As GLItem In Client.downloadList.Items.SelectedItems
                Dim vItem As PluginBase.PluginBase.videoItem = sel.Tag

                ' The queue is checked first, so an item that is both queued and recorded as
                ' downloaded counts only toward Cancel and Pause.
                If mdlDownloadManager.IsInQueue(vItem) Then
                    If mdlQueues.IsDownloading(vItem) Then
                        anyPaused = True
                    End If
                    anyInQueue = True

                ElseIf mdlDownloadManager.IsDownloaded(vItem) Then
                    anyDownloaded = True
                    anyWatchable = True

                End If
            Next
        End If

        Client.btnDownloadCancel.Enabled = anyInQueue
        Client.btnDownloadFolder.Enabled = anyDownloaded
        Client.btnDownloadPause.Enabled = anyPaused
        Client.btnDownloadWatch.Enabled = anyWatchable
        ' Clean stays enabled even without a selection, because it acts on finished rows rather
        ' than on the selection.
        Client.btnDownloadClean.Enabled = True

    End Sub

    Public Sub downloadListSetup()
        With Client.downloadList
            ' Columns are built only once, detected by the absence of a Status column, so later
            ' calls only recompute widths. Every column starts at width 0 and UID keeps it, which
            ' hides that column.
            If Client.downloadList.Columns.GetColumnIndex("Status") < 0 Then 'new download list

                .Columns.Clear()
                .Columns.Add("UID", 0) '0
                .Columns.Add("Name", 0) '1
                .Columns.Add("Site", 0) '2
                .Columns.Add("Progress", 0) '3
                .Columns.Add("Speed", 0) '4
                .Columns.Add("Downloaded", 0) '5
                .Columns.Add("Status", 0) '6

            End If

            ' Widths are fractions of the list width less 16 pixels. A 516-pixel list gives 500,
            ' so Name gets 150, Site 60, Progress 115, Speed 45, Downloaded 65 and Status 75.
            Dim lw As Integer = .Width - 16
            .Columns("Name").Width = lw * 0.3
            .Columns("Site").Width = lw * 0.12
            .Columns("Progress").Width = lw * 0.23
            .Columns("Speed").Width = lw * 0.09
            .Columns("Downloaded").Width = lw * 0.13
            .Columns("Status").Width = lw * 0.15
        End With
    End Sub

    Public Sub downloadListAdd(ByVal vItem As PluginBase.PluginBase.videoItem, _
                                     ByVal uniqueID As String, ByVal name As String, _
                                     ByVal site As String)

        ' When a row already holds this UniqueID, nothing is added, so adding the same item twice
        ' creates no duplicate row.
        If downloadListFindItemID(vItem.UniqueID) <> -1 Then
            'already in download list
            Exit Sub
        End If

        With Client.downloadList
            Dim newItem As New GLItem
            Dim newSub As GLSubItem

            newSub = New GLSubItem
            newSub.Text = uniqueID
            newItem.SubItems.Add(newSub)

            newSub = New GLSubItem
            newSub.Text = name
            newItem.SubItems.Add(newSub)

            newSub = New GLSubItem
            newSub.Text = site
            newItem.SubItems.Add(newSub)

            ' The progress sub-item starts with no text and no control; its bar is created on the
            ' first progress or completion call.
            newSub = New GLSubItem
            newItem.SubItems.Add(newSub)

            newSub = New GLSubItem
            newSub.Text = "0 kb/s"
            newItem.SubItems.Add(newSub)

            newSub = New GLSubItem
            newSub.Text = "N/A"
            newItem.SubItems.Add(newSub)

            newSub = New GLSubItem
            newSub.Text = "Queued..."
            newItem.SubItems.Add(newSub)

            ' The video item is kept in the Tag so that button updates and downloadListGetSelected
            ' can get from a row back to its item.
            newItem.Tag = vItem

            .Items.Add(newItem)

        End With
        Client.downloadList.Refresh()

    End Sub

    ''' <summary>
    ''' The speed text is set even when progress is out of range; a progress value below 0 or above
    ''' 100, such as -1, leaves the bar where it was.
    ''' </summary>
    Public Sub downloadListUpdateProgess(ByVal uniqueID As String, ByVal progress As Integer, ByVal speed As Long)
        Dim itmID As Integer = downloadListFindItemID(uniqueID)
        If itmID = -1 Then Exit Sub

        Dim i As GLItem = Client.downloadList.Items.Item(itmID)

        Dim subitm As GLSubItem
        subitm = i.SubItems.Item(progressBarID)

        ' downloadListCreateProgress sets the Control of this same sub-item, so the next line
        ' reads the newly created bar.
        If subitm.Control Is Nothing Then downloadListCreateProgress(itmID)

        Dim prog As clsCustomProgress = subitm.Control
        If (progress >= 0 And progress <= 100) Then
            prog.Value = progress
        End If

        Client.downloadList.Items.Item(itmID).SubItems.Item(speedBarID).Text = PluginBase.PluginBase.kbToSpeed(speed)
    End Sub

    Public Sub downloadListUpdateSize(ByVal uniqueID As String, ByVal done As Integer, ByVal total As Integer)
        Dim itmID As Integer = downloadListFindItemID(uniqueID)
        If itmID = -1 Then Exit Sub

        Dim i As GLItem = Client.downloadList.Items.Item(itmID)

        Dim subitm As GLSubItem = i.SubItems.Item(sizeBarID)
        subitm.Text = PluginBase.PluginBase.bytesToString(done) & "/" & PluginBase.PluginBase.bytesToString(total)
        ' The total is kept in the Tag so that downloadListComplete can show "total / total"
        ' without another size report.
        subitm.Tag = total
    End Sub

    Public Sub downloadListChangeStatus(ByVal uniqueID As String, ByVal status As String)
        Dim itmID As Integer = downloadListFindItemID(uniqueID)
        If itmID <> -1 Then

            Dim i As GLItem = Client.downloadList.Items.Item(itmID)

            Dim subitm As GLSubItem = i.SubItems.Item(statusBarID)
            ' An error row clears its speed text so that no stale rate stays beside the error.
            If status = DownloadError Then i.SubItems.Item(speedBarID).Text = ""
            subitm.Text = status
        End If

        ' This runs even when no row matched, so button states follow the status change either
        ' way.
        downloadListUpdateButtons()
    End Sub

    Public Sub downloadListComplete(ByVal uniqueID As String)
        Dim itmID As Integer = downloadListFindItemID(uniqueID)
        If itmID <> -1 Then

            Dim i As GLItem = Client.downloadList.Items.Item(itmID)

            Dim subitm As GLSubItem
            subitm = i.SubItems.Item(progressBarID)
            If subitm.Control Is Nothing Then downloadListCreateProgress(itmID)

            Dim prog As clsCustomProgress = subitm.Control
            ' Completion sets the bar to 100 whatever the last reported progress was.
            prog.Value = 100

            subitm = i.SubItems.Item(sizeBarID)
            subitm.Text = PluginBase.PluginBase.bytesToString(subitm.Tag) & " / " & PluginBase.PluginBase.bytesToString(subitm.Tag)

            subitm = i.SubItems.Item(statusBarID)
            subitm.Text = Completed
        End If

        downloadListUpdateButtons()
    End Sub

    Public Sub downloadListClean()
        Dim toDelete As New Collection
        For Each i As GLItem In Client.downloadList.Items
            ' Rows are gathered first and removed afterwards, because removing from Items while
            ' enumerating it would break the loop.
            Select Case (i.SubItems.Item(statusBarID).Text)
                ' Rows with any other status, such as Paused or Downloading, stay in the list.
                Case Completed, DownloadError, DownloadUnavailable, Cancelled, EncodeError
                    toDelete.Add(i)
            End Select
        Next
        For Each i As GLItem In toDelete
            Client.downloadList.Items.Remove(i)
        Next
        Client.downloadList.Invalidate()
    End Sub

    ''' <summary>
    ''' Returns the video items of the selected rows, or an empty collection when no row is
    ''' selected.
    ''' </summary>
    Public Function downloadListGetSelected() As Collection
        Dim info As New Collection
        If Client.downloadList.Items.SelectedItems.Count > 0 Then
            For Each itm As GLItem In Client.downloadList.Items.SelectedItems
                Dim vItem As PluginBase.PluginBase.videoItem = itm.Tag

                info.Add(vItem)
            Next
        End If
        Return info
    End Function

#Region "Private"

    ''' <summary>
    ''' A linear scan that returns the row's position in the current order, or -1 when no row's
    ''' sub-item 0 equals the ID.
    ''' </summary>
    Private Function downloadListFindItemID(ByVal uniqueID As String) As Integer
        Dim i As Integer = 0
        For Each itm As GLItem In Client.downloadList.Items
            If itm.SubItems.Item(uniqueBarID).Text = uniqueID Then Return i
            i += 1
        Next
        Return -1
    End Function

    Private Sub downloadListCreateProgress(ByVal itemID As Integer)
        Dim i As GLItem = Client.downloadList.Items.Item(itemID)
        Dim subitm As GLSubItem = i.SubItems.Item(progressBarID)
        Dim prog As New clsCustomProgress
        With prog
            ' The height is capped at 20 so the bar fits inside the row.
            .MaximumSize = New Size(10000, 20)
            .Tag = 20
            .Value = 0
        End With
        subitm.Control = prog
    End Sub

#End Region

End Module
