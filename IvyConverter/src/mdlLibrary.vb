''' <summary>
''' Keeps a library of downloaded videos as a text database of records plus a cached in-memory list.
''' loadLibrary reads the database once, then adds each file in the videos folder that has no record
''' through AddFileFromFolder and addToLibrary, which run mplayer for the length and ffmpeg for a
''' thumbnail before appending a record. The public readers and updaters call loadLibrary first,
''' change the cached list, and rewrite the whole file with refreshLibraryFile. showLibrary switches
''' the client form to the library view.
''' </summary>
Module mdlLibrary

    Public Sub showLibrary()
        ' Hides the search, result and download controls, then shows LibraryCont and reruns its
        ' Form_Load handler with no sender or arguments each time the view opens.
        With Client
            .btnBrowse.Visible = False
            .btnCancel.Visible = False
            .btnDownload.Visible = False
            .btnFindMore.Visible = False
            .btnPause.Visible = False
            .btnWatch.Visible = False
            .SearchBox.Visible = False
            .currentList.Visible = False
            .currentListBackground.Visible = False
            .ListHeader.Visible = False
            .topList.Visible = False
            .loadingIndicator.Visible = False
            .lblNoResults.Visible = False

            .SearchBox.Visible = False
            .loadingIndicator.Visible = False
            .downloadList.Visible = False
            .downloadListBackground.Visible = False
            .btnDownloadCancel.Visible = False
            .btnDownloadPause.Visible = False
            .btnDownloadFolder.Visible = False
            .btnDownloadWatch.Visible = False
            .btnDownloadClean.Visible = False

            .LibraryCont.Visible = True
            .LibraryCont.Form_Load(Nothing, Nothing)
        End With
    End Sub

    ''' <summary>
    ''' One record; duration holds the formatted text from secondsToDateFormatted, not a number of
    ''' seconds.
    ''' </summary>
    Public Structure libraryItem
        Dim name As String
        Dim filename As String
        Dim duration As String
        Dim thumbpath As String
    End Structure

    '==========================================
    '=== LIBRARY INSTRUCTIONS
    '=== We keep the data to allow specific searches
    '=== Plus we allow deletion of files
    '=== 1. Current List, a list of current items (searches, filters, etc.)
    '=== 2. Was Dividing by blocks? (Ex. Shows 100 at a time)
    '=== 3. For deletion, we create a new array with the items we don't want
    '=== 4. For adding new items, check if the filename is in the array already
    '=========================================================================

    '========================================================================================
    '=== LIBRARY DATABASE
    '========================================================================================
    '	* Item name, anything that was regex'd
    '	* Item filename
    '   * Item duration (once we get it when we create the thumbnail, we save it so we dont
    '					need to re-calculate each time we getLibrary)
    '   * Item thumbnail filename
    '========================================================================================

    Public Const START As String = ":|"
    Public Const DELIM As String = "|"
    ''' <summary>
    ''' Each line holds START, then name, filename, thumbnail path and duration, each followed by
    ''' DELIM; the pattern in loadLibrary expects exactly this shape.
    ''' </summary>
    Private DB_PATH As String = GetAppPath() & System.IO.Path.DirectorySeparatorChar & "library" & System.IO.Path.DirectorySeparatorChar & "db.txt"
    Private THUMB_PATH As String = GetAppPath() & System.IO.Path.DirectorySeparatorChar & "library" & System.IO.Path.DirectorySeparatorChar & "thumbs"

    Private Const ITEMS_PAGE As Integer = 100
    ''' <summary>
    ''' Once set, every call works on currentList only, and changes reach disk through
    ''' addToLibrary's append or refreshLibraryFile.
    ''' </summary>
    Private currentListLoaded As Boolean = False
    Private currentList As ArrayList = New ArrayList

    Public Function GetLibraryFolder() As String
        Return IO.Path.Combine(GetAppPath, "library")
    End Function

    Public Function GetLibraryThumbsFolder() As String
        Return IO.Path.Combine(GetLibraryFolder, "thumbs")
    End Function

    '////////////////////////////////////////////////////////////////////////
    '// PUBLIC FUNCTIONS
    '////////////////////////////////////////////////////////////////////////

    Public Sub addToLibrary(ByVal name As String, ByVal filename As String)
        ' Loading first lets the duplicate check see records already on disk; when called from
        ' loadLibrary's own loop the flag is already set, so this returns at once.
        loadLibrary()
        Dim dur As String
        Dim item As libraryItem
        Dim thumbpath As String

        Dim line As String = ""

        ' Check if the file is in the library already, (only support one for now)
        If getItemIndexByFilename(filename) >= 0 Then
            Return
        End If

        ' remove any instances of the delimiter in the name
        name = name.Replace(DELIM, "")
        dur = getDuration(filename)
        Dim timeThumb As Integer
        ' CType rounds text such as "125.4" to 125; the empty text getDuration returns when no
        ' length is found throws here, before anything is written.
        timeThumb = CType(dur, Integer)
        ' Clips under ten seconds take the frame one second before the rounded end, e.g. 6 seconds
        ' gives 5 and anything under a second gives 0; longer clips use the default of 10.
        If timeThumb < 10 Then
            timeThumb = Math.Max(timeThumb - 1, 0)
            thumbpath = createLibraryThumb(filename, timeThumb)
        Else
            ' create the thumb
            thumbpath = createLibraryThumb(filename)
        End If
        ' "125.4" becomes "02:05", stored so the length is not probed again on later loads.
        dur = secondsToDateFormatted(dur)
        ' The name had DELIM removed so the fields split correctly on reading; the trailing DELIM
        ' closes the duration field.
        line = START & name & DELIM & filename & DELIM & thumbpath & DELIM & dur & DELIM & vbNewLine

        ' Add the file
        IO.File.AppendAllText(DB_PATH, line)

        ' Add to the currentList
        With item
            .name = name
            .duration = dur
            .filename = filename
            .thumbpath = thumbpath
        End With
        ' The cached list gets the same values as the appended line, so getLibrary sees the item
        ' without rereading the file.
        currentList.Add(item)
    End Sub

    ''' <summary>
    ''' Copies up to howMany items from index startAt of the cached list; with 150 items, startAt
    ''' 100 and howMany 100 give items 100 to 149, and a start at or past the end gives an empty
    ''' list.
    ''' </summary>
    Public Function getLibrary(Optional ByVal startAt As Integer = 0, Optional ByVal howMany As Integer = 100) As ArrayList
        Dim newList As ArrayList = New ArrayList

        loadLibrary()

        If currentList.Count = 0 Then Return newList

        Dim x As Integer = startAt
        While x <= currentList.Count - 1 And howMany > 0
            newList.Add(currentList.Item(x))
            x += 1
            howMany -= 1
        End While

        Return newList
    End Function

    Public Function getLibraryCount()
        loadLibrary()

        Return currentList.Count
    End Function

    Public Sub updateLibraryName(ByVal filename As String, ByVal newName As String)
        loadLibrary()

        Dim index As Integer = getItemIndexByFilename(filename)
        If index <> -1 Then
            ' libraryItem is a structure, so this is a copy that must be stored back before the
            ' file is rewritten.
            Dim item As libraryItem = CType(currentList.Item(index), libraryItem)
            item.name = newName
            currentList.Item(index) = item
            refreshLibraryFile()
        End If
    End Sub

    Public Sub updateLibraryRemove(ByVal filename As String)
        loadLibrary()
        Dim index As Integer = getItemIndexByFilename(filename)

        If index <> -1 Then
            currentList.RemoveAt(index)
        End If
        refreshLibraryFile()
    End Sub

    '////////////////////////////////////////////////////////////////////////
    '// PRIVATE FUNCTIONS
    '////////////////////////////////////////////////////////////////////////

    Private Function getItemIndexByFilename(ByVal filename As String) As Integer
        ' Linear search for the first item whose filename matches ignoring case, returning its
        ' index or -1; filename is read late-bound from the ArrayList element.
        Dim i As Integer = 0
        Dim found As Boolean = False

        While i < currentList.Count And (Not found)
            If StrComp(currentList.Item(i).filename, filename, CompareMethod.Text) = 0 Then
                found = True
            Else
                i += 1
            End If
        End While

        If found Then Return i
        Return -1
    End Function

    Private Sub loadLibrary()
        'get the items from the file and add it to the current list
        If currentListLoaded = True Then Return
        currentList = New ArrayList

        Dim tdb As String
        Dim items As System.Text.RegularExpressions.MatchCollection
        Dim it As libraryItem
        If IO.File.Exists(DB_PATH) Then
            tdb = IO.File.ReadAllText(DB_PATH)
        Else
            tdb = ""
        End If

        ' Each match is one record; the lazy groups stop at the next DELIM, so the fields line up
        ' only while no field contains DELIM.
        items = System.Text.RegularExpressions.Regex.Matches(tdb, ":\|(.*?)\|(.*?)\|(.*?)\|(.*?)\|")

        ' Load the db. If there is anything left in the array, add it to it.
        Dim filesLeft() As String
        ' Every file in the videos folder starts as a candidate; those found in the database are
        ' blanked below and the rest are added as new items.
        If IO.Directory.Exists(ProjectSettings.Settings.VideosFolder) Then
            filesLeft = IO.Directory.GetFiles(ProjectSettings.Settings.VideosFolder)
        Else
            ' The single element is Nothing, which Visual Basic's = treats as equal to "", so the
            ' loop below adds nothing.
            filesLeft = New String(0) {}
        End If
        Dim currentindex As Integer

        For Each match As System.Text.RegularExpressions.Match In items
            With it
                .name = match.Groups.Item(1).Value
                .filename = match.Groups.Item(2).Value
                ' This match is exact and case-sensitive, unlike getItemIndexByFilename. Records
                ' whose file has left the folder are still loaded.
                currentindex = Array.IndexOf(filesLeft, .filename.Trim)
                If currentindex >= 0 Then filesLeft(currentindex) = ""
                .thumbpath = match.Groups.Item(3).Value
                .duration = match.Groups.Item(4).Value
            End With
            currentList.Add(it)
        Next
        ' Must be set before the leftovers are added, because addToLibrary calls loadLibrary and
        ' would otherwise reset the list and reread the file for every file.
        currentListLoaded = True

        For i = 0 To UBound(filesLeft)
            If Not filesLeft(i) = "" Then AddFileFromFolder(filesLeft(i))
        Next

    End Sub

    Private Sub AddFileFromFolder(ByVal file As String)
        Dim name = System.IO.Path.GetFileNameWithoutExtension(file)
        Try
            ' "Song Title - abc123" gives "Song Title". A name without " - " followed by letters
            ' or digits keeps the file name.
            Dim titleMatch As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(name, "([^\.]+)\s\-\s[A-Za-z0-9]+")
            If titleMatch.Success Then name = titleMatch.Groups.Item(1).Value
        Catch ex As Exception
        End Try

        ' A failure while probing or making the thumbnail skips the file silently without a
        ' record, and loading continues with the next one.
        Try
            addToLibrary(name, file)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub refreshLibraryFile()
        ' Names and removals reach disk only by rewriting the whole file from the list; an empty
        ' list leaves an empty file.
        IO.File.Delete(DB_PATH)
        Dim tlist As String = ""
        For Each it As libraryItem In currentList
            tlist &= START & it.name & DELIM & it.filename & DELIM & it.thumbpath & DELIM & it.duration & DELIM & vbNewLine
        Next

        IO.File.AppendAllText(DB_PATH, tlist)
    End Sub

    Private Function createLibraryThumb(ByVal filename As String, Optional ByVal pos As Integer = 10) As String ' we will generate a small screenshot thumbnail at 10 sec instead of full blown downloading all the time
        ' Decodes one 100x76 PNG frame without audio at 0:00:pos, written to THUMB_PATH plus the
        ' file name with its leading separator and ".png", e.g. C:\v\clip.mp4 gives THUMB_PATH &
        ' "\clip.mp4.png"; pos is placed in the seconds field, and callers here pass at most 10.
        Dim args As String = "-i """ & filename & """ -vcodec png -vframes 1 -an -f rawvideo -ss 0:00:" & pos & " -s 100x76 """ & THUMB_PATH & filename.Substring(filename.LastIndexOf(
        IO.Path.DirectorySeparatorChar)) & ".png" & """"
        Dim path As String = GetAppPath() & "\ffmpeg\ffmpeg.exe"

        Dim ffmpeg As New System.Diagnostics.Process
        ffmpeg.StartInfo.CreateNoWindow = True
        ffmpeg.EnableRaisingEvents = True
        ffmpeg.StartInfo.WorkingDirectory = GetAppPath()
        ffmpeg.StartInfo.Arguments = args
        ffmpeg.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
        ffmpeg.StartInfo.FileName = path
        ffmpeg.StartInfo.UseShellExecute = False
        ffmpeg.Start()
        Try
            ffmpeg.PriorityClass = ProcessPriorityClass.BelowNormal
        Catch ex As Exception
        End Try
        ' Polls every 10 ms while pumping UI messages, so the form keeps responding and other UI
        ' events can run during this call.
        Do While ffmpeg.HasExited = False
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Loop
        ffmpeg.Dispose()
        ' check the filesize
        Try
            ' A zero-length image is deleted; a missing one makes FileLen throw, which is ignored.
            If FileLen(THUMB_PATH & filename.Substring(filename.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) & ".png") = 0 Then IO.File.Delete(THUMB_PATH & filename.Substring(filename.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) & ".png")
        Catch ex As Exception
        End Try
        ' The path is returned whether or not the image exists, and is stored in the record as it
        ' is.
        Return THUMB_PATH & filename.Substring(filename.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) & ".png"

    End Function

    Private Function getDuration(ByVal filename As String) As String
        Dim dur, args, data As String
        ' -identify makes mplayer print ID_ lines, including ID_LENGTH, to standard output, and
        ' -frames 0 stops it before playing.
        args = "-frames 0 -vo completelyrandomthing -ao null -identify """ & filename & """"
        Dim path = GetAppPath() & "\mplayer\mplayer.exe"

        Dim mplayer As New System.Diagnostics.Process
        mplayer.StartInfo.CreateNoWindow = True
        mplayer.EnableRaisingEvents = True
        mplayer.StartInfo.WorkingDirectory = GetAppPath()
        mplayer.StartInfo.Arguments = args
        mplayer.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
        mplayer.StartInfo.FileName = path
        mplayer.StartInfo.UseShellExecute = False
        mplayer.StartInfo.RedirectStandardOutput = True
        ' Standard error is not read, so it is not redirected: a full pipe would stop the player.
        mplayer.StartInfo.RedirectStandardError = False
        mplayer.Start()

        Try
            mplayer.PriorityClass = ProcessPriorityClass.BelowNormal
        Catch ex As Exception
        End Try

        ' Reading to the end blocks until mplayer closes its output, which also serves as the wait
        ' for it to finish.
        data = mplayer.StandardOutput.ReadToEnd()
        mplayer.Dispose()
        ' Group 1 is the digits and dots after ID_LENGTH=; with no such line the value is empty.
        dur = System.Text.RegularExpressions.Regex.Match(data, "ID_LENGTH=([\d\.]*)").Groups.Item(1).Value
        Return dur
    End Function

    ''' <summary>
    ''' Hours appear only when there is at least one and are not padded; minutes and seconds are
    ''' always two digits, so 3725 gives "1:02:05" and 59 gives "00:59".
    ''' </summary>
    Public Function secondsToDateFormatted(ByVal secs As Integer) As String
        Dim s As String = ""
        If secs / 60 / 60 >= 1 Then
            s = s & Math.Floor(secs / 60 / 60) & ":"
            secs = secs Mod (60 * 60)
        End If
        If Math.Floor(secs / 60) < 10 Then
            s = s & "0" & Math.Floor(secs / 60) & ":"
        Else
            s = s & Math.Floor(secs / 60) & ":"
        End If
        If (secs Mod 60) < 10 Then
            s = s & "0" & (secs Mod 60)
        Else
            s = s & (secs Mod 60)
        End If
        Return s
    End Function

End Module
