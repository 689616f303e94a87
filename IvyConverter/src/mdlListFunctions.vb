' Keeps the main window's browse list in step with plugin results and downloads. listAdd turns a
' plugin's video list into rows, and internalListSetUp lays out the columns those rows fill,
' including hidden columns for the unique ID and the sort keys. It also starts thumbnail loading,
' whose results come back on the UI thread. Progress, error, action and thumbnail updates arrive
' by unique ID, which internalFindItemID maps to the row's current position before the private
' helpers rewrite that row. listSort rewrites the hidden Sort column and sorts on it, and
' listUpdateButtons sets the toolbar from the selection and the download queue.
Option Explicit On 

Imports GlacialComponents.Controls

Module mdlListFunctions
    ''' <summary>
    ''' Index of the Download subitem, the fourth column added by internalListSetUp, which holds the
    ''' progress bar and action text of a row.
    ''' </summary>
    Public Const statusBarID As Integer = 3
    ''' <summary>
    ''' Chosen per video in listAdd: completed wins over downloading, and anything else is None.
    ''' </summary>
    Public Enum itemStatus As Integer
        None = 1
        Downloading = 2
        Completed = 3
    End Enum

    ''' <summary>
    ''' Signature of listAdd, so plugin results can be handed to it through BeginInvoke on the UI
    ''' thread.
    ''' </summary>
    Public Delegate Sub listAddType(ByVal vList As PluginBase.PluginBase.videoListItem)

    ''' <summary>
    ''' Switches the window to the browse view: the list and its buttons are shown, while the
    ''' download list and library are hidden.
    ''' </summary>
    Public Sub showCurrentList()
        Client.btnBrowse.Visible = True
        Client.btnCancel.Visible = True
        Client.btnDownload.Visible = True
        Client.btnFindMore.Visible = True
        Client.btnPause.Visible = True
        Client.btnWatch.Visible = True

        ' The search box appears only when a plugin is chosen and that plugin uses the general
        ' search; with no plugin it stays hidden.
        If Not currentPlugin Is Nothing Then
            If currentPlugin.useGenIntSearch Then
                Client.SearchBox.Visible = True
            Else
                Client.SearchBox.Visible = False
            End If
        Else
            Client.SearchBox.Visible = False
        End If

        Client.currentList.Visible = True
        Client.currentListBackground.Visible = True
        Client.ListHeader.Visible = True
        Client.topList.Visible = True
        Client.loadingIndicator.Visible = True

        Client.lblNoResults.Left = 0
        Client.lblNoResults.Width = Client.currentList.Width
        Client.lblNoResults.BackColor = Color.Transparent
        ' Made a child of the list, so the no-results label sits over the list's own area with a
        ' see-through background across its full width.
        Client.lblNoResults.Parent = Client.currentList

        Client.downloadList.Visible = False
        Client.downloadListBackground.Visible = False
        Client.btnDownloadCancel.Visible = False
        Client.btnDownloadPause.Visible = False
        Client.btnDownloadFolder.Visible = False
        Client.btnDownloadWatch.Visible = False
        Client.btnDownloadClean.Visible = False
        Client.LibraryCont.Visible = False
        Client.slSummaryList.setBTL(False)
        Client.slSummaryList.setLibraryBTL(False)
    End Sub

    Public Sub listSetUp()
        internalListSetUp()
    End Sub

    ''' <summary>
    ''' Both sizes must be above zero to be used; otherwise the thumbnail size falls back to the
    ''' defaults list, for example (120, 0) gives the default size.
    ''' </summary>
    Public Sub clearList(Optional ByVal thumbX As Integer = 0, Optional ByVal thumbY As Integer = 0)
        If thumbX > 0 And thumbY > 0 Then
            Client.thumbList.ImageSize = New Size(thumbX, thumbY)
        Else
            Client.thumbList.ImageSize = Client.thumbDefaults.ImageSize
        End If
        Client.thumbList.Images.Clear()
        ' Images.Clear removes every key, so "default" is added back; internalListAdd looks it up
        ' for each new row.
        Client.thumbList.Images.Add("default", Client.thumbDefaults.Images("default"))

        Client.currentList.Items.Clear()
        Client.currentList.Items.ClearSelection()
    End Sub

    Public Sub listShowNoResults()
        Client.lblNoResults.Visible = True
    End Sub

    Public Sub listHideNoResults()
        Client.lblNoResults.Visible = False
    End Sub

    Public Sub listAdd(ByVal vList As PluginBase.PluginBase.videoListItem)
        ' A list that starts over clears the rows and header buttons first; a continuing list,
        ' such as one from getMore, appends to the rows already shown.
        If vList.clearExisting Then
            clearList(vList.thumbnailX, vList.thumbnailY)
            Client.ListHeader.ClearButtons()
        End If

        For Each vItem As PluginBase.PluginBase.videoItem In vList.videos
            Dim tmpItemStatus As itemStatus
            If vItem.completed Then
                tmpItemStatus = itemStatus.Completed
            ElseIf vItem.downloading Then
                tmpItemStatus = itemStatus.Downloading
            Else
                tmpItemStatus = itemStatus.None
            End If

            Dim tmpName As String = "[No name]"
            ' A name that is empty or only blanks is shown as "[No name]".
            If vItem.name.Trim <> "" Then
                tmpName = vItem.name.Trim()
            End If

            ' An empty view count is passed as 0, which is not shown.
            internalListAdd(tmpItemStatus, tmpName, vItem.duration, vItem.rating, If(Trim(vItem.views) = "", 0, vItem.views), _
             New Size(vList.thumbnailX, vList.thumbnailY), vItem.thumbnail, vItem.UniqueID(), vItem)

            ' Header buttons are built only for a list that starts over. Each button is added at
            ' most once, the first time any video has a value for that field.
            If vList.clearExisting Then
                If vItem.views <> "" AndAlso Not Client.ListHeader.ButtonExists("views") Then
                    Client.ListHeader.AddButton("Views", "views", True)
                End If

                If vItem.rating > 0 AndAlso Not Client.ListHeader.ButtonExists("rating") Then
                    Client.ListHeader.AddButton("Rating", "rating", True)
                End If

                If vItem.duration <> "" AndAlso Not Client.ListHeader.ButtonExists("duration") Then
                    Client.ListHeader.AddButton("Duration", "duration", True)
                End If

                If vItem.name <> "" AndAlso Not Client.ListHeader.ButtonExists("name") Then
                    Client.ListHeader.AddButton("Name", "name", True)
                End If
            End If
        Next

        If vList.clearExisting Then
            ' Added after the field buttons, so it ends up as the last button in the header.
            Client.ListHeader.AddButton("Sort By : ", "sort", False)
        End If

        StartThumbnails(vList)

        Client.currentList.Refresh()

        Client.btnDownload.Enabled = vList.canDownload
        Client.btnFindMore.Enabled = vList.canGetMore
        Client.btnWatch.Enabled = False

        ' Kept so showMore can hand the whole current list back to the plugin's getMore.
        Client.currentList.Tag = vList
        Client.ListHeader.ClearSelection()

        Client.loadingIndicator.Active = False

        ' The count is taken after the adds, so an empty result, or one whose videos were all
        ' duplicates, shows the no-results label.
        If Client.currentList.Count = 0 Then
            listShowNoResults()
        Else
            listHideNoResults()
        End If
    End Sub

    ''' <summary>
    ''' Updates that name a row no longer in the list, for example after the list was replaced, are
    ''' dropped.
    ''' </summary>
    Public Sub listUpdateProgress(ByVal uniqueID As String, ByVal action As String, ByVal percent As Integer, Optional ByVal amount As String = Nothing, Optional ByVal total As String = Nothing, Optional ByVal speed As Long = 0)
        Dim itemID As Integer = internalFindItemID(uniqueID)
        If itemID = -1 Then
            Exit Sub
        End If

        internalListUpdateProgress(itemID, action, percent, amount, total, speed)
    End Sub

    Public Sub listCompleteProgress(ByVal uniqueID As String)
        Dim itemID As Integer = internalFindItemID(uniqueID)
        If itemID = -1 Then
            Exit Sub
        End If

        ' Same path as listError: the progress bar is removed and the given text becomes the row's
        ' action.
        internalListCompleteProgress(itemID, Completed)
    End Sub

    Public Sub listError(ByVal uniqueID As String, ByVal text As String)
        Dim itemID As Integer = internalFindItemID(uniqueID)
        If itemID = -1 Then
            Exit Sub
        End If

        internalListCompleteProgress(itemID, text)
    End Sub

    Public Sub listChangeAction(ByVal uniqueID As String, ByVal action As String)
        Dim itemID As Integer = internalFindItemID(uniqueID)
        If itemID = -1 Then
            Exit Sub
        End If

        internalListChangeAction(itemID, action)
    End Sub

    Public Sub listUpdateButtons()
        ' With no selection, every action button is turned off.
        If Client.currentList.Items.SelectedItems.Count > 0 Then
            ' Off first, so a selection without a downloaded row leaves it off.
            Client.btnWatch.Enabled = False
            ' Each selected row overwrites Pause, Download and Cancel, so the last row enumerated
            ' decides them. Watch, however, ends up on if any selected row is downloaded.
            For Each lItem As GLItem In Client.currentList.Items.SelectedItems
                Dim tmpItem As PluginBase.PluginBase.videoItem = _
                 CType(lItem.Tag, PluginBase.PluginBase.videoItem)

                If IsInQueue(tmpItem) Then
                    If IsDownloading(tmpItem) Then
                        Client.btnPause.Enabled = True
                    Else
                        Client.btnPause.Enabled = False
                    End If

                    Client.btnDownload.Enabled = False
                    Client.btnCancel.Enabled = True
                Else
                    Client.btnDownload.Enabled = True
                    Client.btnPause.Enabled = False
                    Client.btnCancel.Enabled = False
                End If

                If IsDownloaded(tmpItem) Then
                    Client.btnWatch.Enabled = True
                End If

                Client.btnBrowse.Enabled = True
            Next
        Else
            Client.btnWatch.Enabled = False
            Client.btnDownload.Enabled = False
            Client.btnBrowse.Enabled = False
            Client.btnPause.Enabled = False
            Client.btnCancel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the videoItems behind the selected rows in a 1-based Collection, which is empty when
    ''' nothing is selected.
    ''' </summary>
    Public Function listGetSelected() As Collection
        Dim ret As New Collection

        If Client.currentList.Items.SelectedItems.Count > 0 Then
            For Each lItem As GLItem In Client.currentList.Items.SelectedItems
                Dim tmpItem As PluginBase.PluginBase.videoItem = _
                 CType(lItem.Tag, PluginBase.PluginBase.videoItem)

                ret.Add(tmpItem)
            Next
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Queues the list's thumbnails in mdlQueues' thumbnail queue; each result reaches UpdateThumbnail on the UI
    ''' thread. Thumbnails still waiting from an earlier list are dropped when the list starts over.
    ''' </summary>
    Public Sub StartThumbnails(ByVal vList As PluginBase.PluginBase.videoListItem)
        If vList.clearExisting Then mdlQueues.clearThumbnailQueue(False)
        ' Copies the plugin's Collection into a typed array for the queue call.
        Dim vItems As New List(Of PluginBase.PluginBase.videoItem)
        For Each vItem As PluginBase.PluginBase.videoItem In vList.videos
            vItems.Add(vItem)
        Next
        mdlQueues.AddThumbnailsToQueue(AddressOf ThumbnailUpdate, vItems.ToArray())
    End Sub

    Private Sub ThumbnailUpdate(ByVal vItem As PluginBase.PluginBase.videoItem, ByVal status As PluginBase.PluginBase.UpdateProgressStatusType, ByVal progress As Integer, ByVal e As System.EventArgs)
        ' Thumbnail results can arrive off the UI thread, so they are posted to the form with
        ' BeginInvoke without waiting. On the UI thread the call runs directly.
        If CurClientForm.InvokeRequired Then
            CurClientForm.BeginInvoke(New PluginBase.PluginBase.UpdateProgressDelegate(AddressOf mdlDownloadManager.UpdateThumbnail), vItem, status, progress, e)
        Else
            mdlDownloadManager.UpdateThumbnail(vItem, status, progress, e)
        End If
    End Sub

    ''' <summary>
    ''' A thumbnail for a row that has since left the list is ignored.
    ''' </summary>
    Public Sub listAddThumbnail(ByVal uniqueID As String, ByVal thumbFilename As String)
        Dim itemID As Integer = internalFindItemID(uniqueID)
        If itemID = -1 Then
            Exit Sub
        End If

        internalListChangeThumb(itemID, uniqueID, thumbFilename)
    End Sub

    Public Sub listSort(ByVal sortBy As String, ByVal asc As Boolean)
        Static LastSortedBy As String = Nothing

        Dim i As Integer = 0

        ' i tracks the position of lItem, so Items(i) is the same row being read.
        For Each lItem As GLItem In Client.currentList.Items
            Dim vItem As PluginBase.PluginBase.videoItem = _
             CType(lItem.Tag, PluginBase.PluginBase.videoItem)

            ' Keys are compared as text, so numbers are zero-padded to seven digits. For example,
            ' 950 views becomes "0000950" and sorts before 12000 views, which becomes "0012000".
            ' Rating keys are written without padding.
            Select Case sortBy
                Case "name"
                    Client.currentList.Items(i).SubItems(Client.currentList.Columns.GetColumnIndex("Sort")).Text = _
                     vItem.name.ToLower.Trim
                Case "rating"
                    Dim rating As Integer = CInt(vItem.rating)
                    Client.currentList.Items(i).SubItems(Client.currentList.Columns.GetColumnIndex("Sort")).Text = _
                     CStr(rating)
                Case "duration"
                    ' Seconds, zero-padded like the views key, so "12:40" sorts after "2:05".
                    Dim seconds As Integer = 0
                    ' Each colon part shifts the total by 60: "1:02:03" gives ((0*60+1)*60+2)*60+3
                    ' = 3723, stored as "0003723".
                    For Each part As String In vItem.duration.Split(":"c)
                        seconds = seconds * 60 + Val(part)
                    Next
                    Client.currentList.Items(i).SubItems(Client.currentList.Columns.GetColumnIndex("Sort")).Text = _
                     Format(seconds, "0000000")
                Case "views"
                    Dim views As Integer = CInt(vItem.views)
                    Client.currentList.Items(i).SubItems(Client.currentList.Columns.GetColumnIndex("Sort")).Text = _
                     Format(views, "0000000")
                Case "normal"
                    ' "normal" restores the order rows were added in, using the position stored in
                    ' InitialSort when the row was created.
                    Dim sort As Integer = CInt(lItem.SubItems(Client.currentList.Columns.GetColumnIndex("InitialSort")).Text)
                    Client.currentList.Items(i).SubItems(Client.currentList.Columns.GetColumnIndex("Sort")).Text = _
                     Format(sort, "0000000")
            End Select

            i += 1
        Next

        ' The Sort column's last state is set to the opposite of asc before SortColumn runs.
        If asc Then
            Client.currentList.Columns(Client.currentList.Columns.GetColumnIndex("Sort")).LastSortState = SortDirections.SortDescending
        Else
            Client.currentList.Columns(Client.currentList.Columns.GetColumnIndex("Sort")).LastSortState = SortDirections.SortAscending
        End If

        Client.currentList.SortColumn(Client.currentList.Columns.GetColumnIndex("Sort"))
        Client.currentList.Invalidate()
    End Sub

    ''' <summary>
    ''' Linear scan over the hidden UID column (subitem 4). The result is the row's current
    ''' position, which can change after a sort, so callers look it up on every update and get -1
    ''' when it is absent.
    ''' </summary>
    Private Function internalFindItemID(ByVal uniqueID As String) As Integer
        Dim i As Integer = 0
        For Each lItem As GLItem In Client.currentList.Items
            If lItem.SubItems(4).Text = uniqueID Then
                Return i
            End If
            i += 1
        Next
        Return -1
    End Function

    Private Sub internalListSetUp()
        ' Columns are created only once, when "Status" is missing; later calls only reset the
        ' widths, for example after the list is resized.
        If Client.currentList.Columns.GetColumnIndex("Status") < 0 Then
            With Client.currentList
                .Columns.Clear()
                .Columns.Add("Status", 0)
                .Columns.Add("Image", 150)
                ' Details and Download share what is left after the 150-pixel image column, less
                ' 10 each. For example, a width of 770 gives (620 / 2) - 10 = 300.
                Dim columnWidth As Integer = CInt(((.Width - 150) / 2) - 10)
                .Columns.Add("Details", columnWidth)
                .Columns.Add("Download", columnWidth)
                ' The zero-width columns are hidden carriers: UID is read by internalFindItemID,
                ' and InitialSort and Sort are read by listSort.
                .Columns.Add("UID", 0)
                .Columns.Add("InitialSort", 0)
                .Columns.Add("Sort", 0)
            End With
        Else
            With Client.currentList
                .Columns("Status").Width = 0
                .Columns("Image").Width = 150
                Dim columnWidth As Integer = CInt(((.Width - 150) / 2) - 10)
                .Columns("Details").Width = columnWidth
                .Columns("Download").Width = columnWidth
                .Columns("UID").Width = 0
                .Columns("InitialSort").Width = 0
                .Columns("Sort").Width = 0
            End With
        End If

        Client.currentList.Columns("Image").TextAlignment = ContentAlignment.MiddleCenter
        Client.currentList.Columns("Details").TextAlignment = ContentAlignment.MiddleLeft
        Client.currentList.Columns("Download").TextAlignment = ContentAlignment.MiddleCenter
    End Sub

    Private Sub internalListChangeAction(ByVal itemID As Integer, ByVal action As String)
        Dim lItem As GLItem = Client.currentList.Items(itemID)
        Dim downloadingItem As GLSubItem = lItem.SubItems(statusBarID)

        ' Only the text before the first line break is replaced. For example, "Action" followed by
        ' a line break and "(1 MB / 5 MB)", changed to "Downloading", keeps the size line.
        If downloadingItem.Text.IndexOf(vbCrLf) >= 0 Then
            downloadingItem.Text = action & downloadingItem.Text.Substring(downloadingItem.Text.IndexOf(vbCrLf))
        Else
            downloadingItem.Text = action
        End If

        ' Action changes can alter the queue state, so the toolbar is recalculated.
        listUpdateButtons()
    End Sub

    Private Sub internalListAdd(ByVal status As itemStatus, ByVal name As String, ByVal duration As String, ByVal rating As String, _
        ByVal views As Integer, ByVal imageSize As Size, ByVal imagePath As String, ByVal vItemUniqueTag As String, ByVal vItem As PluginBase.PluginBase.videoItem)
        ' A video whose unique ID is already in the list is skipped, so repeated results never
        ' make two rows for one video.
        If internalFindItemID(vItemUniqueTag) <> -1 Then
            Exit Sub
        End If

        ' The subitems must be added in the column order set by internalListSetUp: Status, Image,
        ' Details, Download, UID, InitialSort and Sort.
        Dim newItem As New GLItem
        Dim glSub As New GLSubItem
        glSub.Text = "Stat"
        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem
        glSub.ImageAlignment = HorizontalAlignment.Center
        glSub.ImageIndex = Client.thumbList.Images.IndexOfKey("default")
        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem
        glSub.Text = name.Trim & vbCrLf

        If duration.Trim.Length > 0 Then
            glSub.Text &= "(" & duration.Trim & ")" & vbCrLf
        End If

        ' A rating whose text is "0" is left out of the details.
        If rating.Trim <> "0" Then
            glSub.Text &= rating.Trim & vbCrLf
        End If

        ' Views are shown with the locale's digit grouping, for example 12345 as "12,345 views". A
        ' count of zero is left out.
        If FormatNumber(views, 0).ToString.Trim <> "0" Then
            glSub.Text &= FormatNumber(views, 0).ToString.Trim & " views"
        End If

        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem
        If IsDownloaded(vItem) Then
            glSub.Text = "Previously Downloaded"
        Else
            glSub.Text = ""
        End If
        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem
        glSub.Text = vItemUniqueTag
        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem()
        ' The count before the add is the row's zero-based position. It continues from the rows
        ' already present when a list is appended.
        glSub.Text = Client.currentList.Items.Count.ToString
        newItem.SubItems.Add(glSub)

        glSub = New GLSubItem()
        ' The Sort key starts equal to InitialSort and is rewritten by listSort.
        glSub.Text = Client.currentList.Items.Count.ToString
        newItem.SubItems.Add(glSub)

        newItem.Tag = vItem

        Client.currentList.Items.Add(newItem)
    End Sub

    ''' <summary>
    ''' Puts a progress bar into the Download cell, to be shown beside text that starts as a
    ''' placeholder until sizes are known.
    ''' </summary>
    Private Sub internalListCreateProgress(ByVal itemID As Integer)
        Dim lItem As GLItem = Client.currentList.Items(itemID)
        Dim downloadingItem As GLSubItem = lItem.SubItems(statusBarID)
        Dim tmpProgressBar As clsCustomProgress = New clsCustomProgress

        tmpProgressBar.MaximumSize = New Size(10000, 20)
        tmpProgressBar.Tag = 20
        tmpProgressBar.Value = 0

        downloadingItem.Control = tmpProgressBar
        downloadingItem.Text = "Action" & vbCrLf & "(? / ?)"
        downloadingItem.ControlAndText = True
    End Sub

    Private Sub internalListUpdateProgress(ByVal itemID As Integer, ByVal action As String, ByVal percent As Integer, _
    Optional ByVal amount As String = Nothing, Optional ByVal total As String = Nothing, Optional ByVal speed As Long = 0)
        Dim lItem As GLItem = Client.currentList.Items(itemID)
        Dim downloadingItem As GLSubItem = lItem.SubItems(statusBarID)

        ' The progress bar is created on the first progress update for a row.
        If downloadingItem.Control Is Nothing Then
            internalListCreateProgress(itemID)
        End If

        Dim tmpProgress As clsCustomProgress = CType(downloadingItem.Control, clsCustomProgress)

        ' The bar moves when the percent rises, when it falls by more than 20, or when the action
        ' changes. For example, at 50 a report of 45 is ignored, while a report of 20 is applied.
        ' Values outside 0 to 100 are never applied.
        If tmpProgress.Value < percent Or tmpProgress.Value - percent > 20 Or downloadingItem.Tag <> action Then
            If percent >= 0 And percent <= 100 Then
                tmpProgress.Value = percent
            End If
        End If

        ' The first line is a placeholder that internalListChangeAction replaces with the action,
        ' while the size line after it is kept.
        downloadingItem.Text = "Action" & vbCrLf

        ' The size line is written only when both amount and total are given, and the speed is
        ' added only when it is not zero.
        If Not amount Is Nothing And Not total Is Nothing Then
            If speed <> 0 Then
                downloadingItem.Text &= "(" & PluginBase.PluginBase.bytesToString(CLng(amount)) & " / " & PluginBase.PluginBase.bytesToString(CLng(total)) & ") at " & PluginBase.PluginBase.kbToSpeed(speed)
            Else
                downloadingItem.Text &= "(" & PluginBase.PluginBase.bytesToString(CLng(amount)) & " / " & PluginBase.PluginBase.bytesToString(CLng(total)) & ")"
            End If
        End If

        internalListChangeAction(itemID, action)
        ' The action is stored on the cell so the next update can tell whether it changed.
        downloadingItem.Tag = action
    End Sub

    Private Sub internalListCompleteProgress(ByVal itemID As Integer, ByVal text As String)
        Dim lItem As GLItem = Client.currentList.Items(itemID)
        Dim downloadingItem As GLSubItem = lItem.SubItems(statusBarID)

        ' The control is detached from the cell before it is disposed. A failure there is logged,
        ' and the text is still updated.
        If Not downloadingItem.Control Is Nothing Then
            Dim ctrl As clsCustomProgress = CType(downloadingItem.Control, clsCustomProgress)
            Try
                downloadingItem.Control = Nothing
                ctrl.Dispose()
            Catch ex As Exception
                Log("Error on internalListCompleteProgress : " & ex.ToString)
            End Try
        End If

        ' With the text cleared there is no line break, so the given text becomes the whole cell.
        downloadingItem.Text = ""

        internalListChangeAction(itemID, text)
    End Sub

    Private Sub internalListChangeThumb(ByVal itemID As Integer, ByVal uniqueID As String, ByVal thumbFilename As String)
        Try
            ' The list keeps a copy, so the file is released at once.
            Using thumb As Image = Image.FromFile(thumbFilename)
                ' The thumbnail is stored under the video's unique ID as its key.
                Client.thumbList.Images.Add(uniqueID, New Bitmap(thumb))
            End Using

            Dim lItem As GLItem = Client.currentList.Items(itemID)
            Dim thumbItem As GLSubItem = lItem.SubItems(1)
            ' If the file cannot be read or the row lookup fails, the exception is caught and the
            ' row keeps the default thumbnail.
            thumbItem.ImageIndex = Client.thumbList.Images.IndexOfKey(uniqueID)
        Catch ex As Exception

        End Try
    End Sub
End Module
