Imports System.Threading
Imports Encoder.clsDVDIdentify

Public Class DVDEncode

    'information about the current selected drive and title.
    Private curDrive As String
    Private curTitle As Integer
    Private curInfo As Encoder.clsDVDIdentify.DVDInfo
    Private WithEvents CurProc As Process
    Private dvdThread As Threading.Thread
    Public Delegate Sub getDriveInfoFinishedDelegate()
    Public Delegate Sub DVDCompleteDelegate(ByVal info As Encoder.clsDVDIdentify.DVDInfo)

    Private Sub DVDEncode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = getAppIcon()

        'load Encoder Profile list
        encoderProf.Items.Clear()
        For Each p As Encoder.mdlSettings.EncoderProfile In Encoder.mdlSettings.GetProfileList
            encoderProf.Items.Add(p.DisplayName)

            'selct default value
            If p.internalName = ProjectSettings.Settings.EncoderDVDProfile Then
                ' GetChosenProfile maps back by display name, so display names need to be unique.
                encoderProf.SelectedIndex = encoderProf.Items.IndexOf(p.DisplayName)
            End If
        Next

        'show list of drives to choose from
        driveList.Items.Clear()
        For Each drive As String In System.IO.Directory.GetLogicalDrives
            Dim i As New System.IO.DriveInfo(drive)
            If i.DriveType = IO.DriveType.CDRom Then
                driveList.Items.Add(drive)
            End If
        Next

        'disable title selection dropdown and audio feature untill a source has been chosen
        enableForm(True)
        enableTitle(False)
        enableAudio(False)
        enablePreview(False)

    End Sub

    Private Sub DVDEncode_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The player is killed before the thread. Abort throws when no thread was ever
            ' started, and the catch absorbs that.
            CloseMplayer()
            Me.dvdThread.Abort()
            enableLoading(False)
        Catch ex As Exception

        End Try

    End Sub

    '-------------------------------------------------------------------
    '           PHASE 1: Selecting the drive
    '-------------------------------------------------------------------
    Private Sub selectDrive(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles driveList.SelectedValueChanged
        enableLoading(True)
        enableForm(False)
        enableNoDVD(False)

        ' Read by the worker thread, so it must be set before Start.
        curDrive = driveList.SelectedItem.ToString            'set the global flag used for hand off

        'start the new thread to do drive detection (off the gui thread)
        dvdThread = New Thread(AddressOf getDriveInfo)
        dvdThread.Start()
    End Sub

    Private Sub getDriveInfo()
        ' No title is given, so this call gathers disc-wide info.
        curInfo = generateDVDInfo(curDrive, "")
        Dim d As New getDriveInfoFinishedDelegate(AddressOf getDriveInfoFinished)
        ' Invoke runs the callback on the GUI thread and blocks this worker until it returns.
        Me.Invoke(d)
    End Sub

    'run on the gui thread when the driveDetect thread completes and it can safely call this function
    Private Sub getDriveInfoFinished()
        If Not checkDVDExists(curInfo) Then    'No DVD Exists....
            enableNoDVD(True)
            enableForm(True)
            enableTitle(False)
            enableAudio(False)
            enablePreview(False)
        Else
            ' curInfo.drive holds the letter without a colon. Dir with the Volume attribute
            ' returns the disc's volume label.
            dvdname.Text = FileSystem.Dir(curInfo.drive & ":", FileAttribute.Volume)        'default the DVD name to the name on the disc
            Dim titleLengths As ArrayList = getTitleLengths(curInfo)        'find out the title lenghs
            Dim titleChapters As ArrayList = getTitleChapters(curInfo)      'find out the chapter lentghs for each title
            Dim i As Double

            titleSelect.Items.Clear()                               'clear the list
            titleSelect.Items.Add("None Selected")
            titleSelect.SelectedItem = "None Selected"

            'add the titles to the list
            For i = 0 To titleLengths.Count - 1
                ' Titles are shown numbered from 1, with their length in seconds and the chapter
                ' count.
                titleSelect.Items.Add("Title: " & (i + 1) & " - " & titleLengths.Item(i) & "s (" & titleChapters.Item(i) & ")")
            Next


            enableNoDVD(False)
            enableForm(True)
            enableTitle(True)
            enableAudio(False)
            enablePreview(False)
        End If
        enableLoading(False)        'we are done...
    End Sub

    Public Sub AutoDetectTitle()
        Dim titleLengths As ArrayList = getTitleLengths(curInfo)          'find out the title lenghs

        Dim currentTitleWithLongestLength As Integer = 0
        Dim currentLongestLength As Integer = 0
        For i As Integer = 0 To titleLengths.Count - 1
            If titleLengths.Item(i) > currentLongestLength Then
                currentTitleWithLongestLength = i
                currentLongestLength = titleLengths.Item(i)
            End If
        Next i

        ' Row 0 is "None Selected", so title index i sits at row i + 1. Strict ">" keeps the first
        ' of several equally long titles. Changing the index fires
        ' titleSelect_SelectedIndexChanged, which loads that title's info.
        titleSelect.SelectedIndex = currentTitleWithLongestLength + 1

    End Sub

    '-------------------------------------------------------------------
    '           PHASE 2: Selecting the title
    '-------------------------------------------------------------------

    'gets the title information inital galance with lelngth, chapter, ect.. as well as the audio information
    Private Sub titleSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles titleSelect.SelectedIndexChanged
        ' The preview's arguments are tied to the title, so any running player is stopped first.
        CloseMplayer()

        'check to see that something is selected
        'if there is, do the function.. if nothing is or "None selected" just reset everything to its
        'inital states
        If titleSelect.SelectedIndex <> 0 Then
            ' Zero-based title number read by the worker thread. It must be set before the thread
            ' starts. The minus one skips the "None Selected" row.
            curTitle = titleSelect.SelectedIndex - 1        'set the global directive needed for hand of
            enableLoading(True)
            enableForm(False)
            dvdThread = New Thread(AddressOf getDriveTitleInfo)
            dvdThread.Start()
        Else
            enableForm(True)
            enableTitle(True)
            enableAudio(False)
            enablePreview(False)
        End If
    End Sub

    'gets the title information inital galance with lelngth, chapter, ect.. as well as the audio information
    Private Sub getDriveTitleInfo()
        curInfo = generateDVDInfo(curDrive, curTitle)
        Dim d As New getDriveInfoFinishedDelegate(AddressOf getDriveTitleInfoFinished)
        Me.Invoke(d)
    End Sub

    Private Sub getDriveTitleInfoFinished()
        If Not checkDVDExists(curInfo) Then
            enableNoDVD(True)
            enableForm(True)
            enableTitle(False)
            enableAudio(False)
            enablePreview(False)
        Else
            Dim audioInfo As Collection = getAudioTracks(curInfo)           'get the audio track information
            Dim thisAudioInfo As AudioTrackInfo                             'holds the information while the next collection loops

            audioList.Items.Clear()

            For Each thisAudioInfo In audioInfo
                audioList.Items.Add(thisAudioInfo)
                ' Track "128" is preferred. When several match, the last one listed stays
                ' selected.
                If thisAudioInfo.aid = "128" Then
                    audioList.SelectedItem = thisAudioInfo
                End If
            Next

            ' Falls back to a made-up track "128"/"en" so SelectedItem is never Nothing when
            ' goEncode_Click and ShowPreview read .aid.
            If audioList.SelectedItem Is Nothing Then           'if there is no audio selected, get the first audiotrack available
                thisAudioInfo = New AudioTrackInfo("128", "en")
                audioList.Items.Add(thisAudioInfo)
                audioList.SelectedItem = thisAudioInfo
            End If


            enableNoDVD(False)
            enableForm(True)
            enableTitle(True)
            enableAudio(True)
            enablePreview(True)
        End If

        enableLoading(False)        'we are done...
    End Sub

    Private Sub enableLoading(ByVal enable As Boolean)
        If enable Then
            loadingLbl.Visible = True
            loadingBG.Visible = True
        Else
            loadingLbl.Visible = False
            loadingBG.Visible = False
        End If
    End Sub

    Private Sub enableNoDVD(ByVal enable As Boolean)
        If enable Then
            noDVDLbl.Visible = True
        Else
            noDVDLbl.Visible = False
        End If
    End Sub

    Private Sub enableForm(ByVal enable As Boolean)
        driveList.Enabled = enable
        titleSelect.Enabled = enable
        audioList.Enabled = enable
        dvdname.Enabled = enable
        audioList.Enabled = enable
        encoderProf.Enabled = enable
        goEncode.Enabled = enable
        pnlPreview.Enabled = enable
        dvdTitleAutoDetect.Enabled = enable
    End Sub

    Private Sub enableTitle(ByVal enable As Boolean)
        titleSelect.Enabled = enable
        dvdTitleAutoDetect.Enabled = enable
    End Sub

    Private Sub enableAudio(ByVal enable As Boolean)
        audioList.Enabled = enable
        encoderProf.Enabled = enable
        goEncode.Enabled = enable
    End Sub

    Private Sub enablePreview(ByVal enable As Boolean)
        btnBack.Enabled = enable
        volumeUp.Enabled = enable
        volumeDown.Enabled = enable
        btnSkipLeft.Enabled = enable
        btnSkipRight.Enabled = enable
        btnPause.Enabled = enable
        btnPlay.Enabled = enable
    End Sub

    'start encode, send data off
    Private Sub goEncode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles goEncode.Click

        If chkEncodeTest.Checked Then
            MessageBox.Show("You have selected the 'Quick Encode Test'. This means that the whole title will NOT be encoded. Only a short clip from the beginning is encoded. This is so that you can test out the profile you want and see if need higher quality.", "Quick Encode Test Selected", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' SelectedItem here is an AudioTrackInfo; .aid is resolved late-bound.
        AddDVD(dvdname.Text, titleSelect.SelectedIndex - 1, GetChosenProfile, driveList.Text, audioList.SelectedItem.aid, chkEncodeTest.Checked)
        Me.Close()

    End Sub

    Private Sub dvdTitleAutoDetect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dvdTitleAutoDetect.Click
        AutoDetectTitle()
    End Sub

    Private Function GetChosenProfile() As String
        For Each p As Encoder.mdlSettings.EncoderProfile In Encoder.mdlSettings.GetProfileList
            If p.DisplayName = encoderProf.SelectedItem Then
                Return p.internalName
            End If
        Next

        ' Used when no display name matches. The profile list must not be empty.
        Return Encoder.mdlSettings.GetProfileList(0).internalName
    End Function

#Region "Player"

    Private Sub btnBack_Click() Handles btnBack.Click
        btnPause.Visible = True
        ' Seek type 1 is a percentage, so this jumps to the start of the title.
        sendCommand("seek 0 1")
    End Sub

    Private Sub volumeUp_Click() Handles volumeUp.Click
        sendCommand("volume +2")
    End Sub

    Private Sub volumeDown_Click() Handles volumeDown.Click
        sendCommand("volume -2")
    End Sub

    Private Sub btnSkipLeft_Click() Handles btnSkipLeft.Click
        ' Seek type 0 is relative, in seconds.
        sendCommand("seek -15 0")
    End Sub

    Private Sub btnSkipRight_Click() Handles btnSkipRight.Click
        sendCommand("seek +15 0")
    End Sub

    Private Sub btnPause_Click() Handles btnPause.Click
        ' mplayer's "pause" toggles, so btnPlay sends the same command to resume.
        sendCommand("pause 1")
        btnPause.Visible = False
    End Sub

    Private Sub btnPlay_Click() Handles btnPlay.Click
        If CurProc Is Nothing Then
            ShowPreview()
        Else
            sendCommand("pause 1")
        End If
        ' btnPause sits over btnPlay at the same spot; its visibility decides which button shows.
        btnPause.Visible = True
    End Sub

    Private Sub CloseMplayer()
        If CurProc Is Nothing Then Exit Sub

        If Not CurProc.HasExited Then
            ' Kill ends the process whether or not the quit command, written without a newline, is
            ' read.
            CurProc.StandardInput.Write("quit 1")
            CurProc.Kill()
        End If

        ' Clearing CurProc makes the next Play start a new process.
        ResetPlayback()
    End Sub

    ''' <summary>
    ''' Exited is raised off the GUI thread because EnableRaisingEvents is set, so the reset is
    ''' marshalled with BeginInvoke, which does not wait: the process holds its lock while Exited
    ''' runs, and ResetPlayback's Dispose takes that lock on the GUI thread. Errors are swallowed in
    ''' case the form is closing at the same time.
    ''' </summary>
    Private Sub CurProc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurProc.Exited
        Log("Mplayer died...")
        Try
            If Me.IsHandleCreated Then
                Me.BeginInvoke(New ThreadStart(AddressOf ResetPlayback))
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub sendCommand(ByVal command As String)
        Try
            ' A player that has exited is restarted instead of sent the command. If CurProc is
            ' Nothing, the exception is only logged.
            If CurProc.HasExited Then
                ShowPreview()
                Return
            End If

            CurProc.StandardInput.WriteLine(command)
            Log("mplayer sendCommand: " & command)
        Catch ex As Exception
            Log("sendCommand error : " & ex.ToString)
        End Try
    End Sub

    Private Sub ResetPlayback()
        btnPause.Visible = False
        If CurProc IsNot Nothing Then CurProc.Dispose()
        CurProc = Nothing
    End Sub

    Private Sub ShowPreview()
        dvdPreview.Image = Nothing
        ' This colour matches the -colorkey value below, so the player's video shows through on
        ' the picture box.
        dvdPreview.BackColor = Color.FromArgb(1, 1, 1)

        ' -slave makes mplayer take commands on standard input, which sendCommand writes to. That
        ' needs RedirectStandardInput below.
        Dim args As String = "-colorkey 0x010101 -vop pp=0x77 -slave -autoq 10 "
        args &= "-aid " & audioList.SelectedItem.aid & " "
        ' -wid draws the video inside the picture box's window instead of a window of its own.
        args &= "-wid " & dvdPreview.Handle.ToString
        ' Same zero-based offset as curTitle and the title passed to AddDVD.
        args &= " dvd://" & CStr(titleSelect.SelectedIndex - 1)
        If driveList.SelectedItem <> "Auto Detect" Then
            ' A drive item such as "D:\" is cut to its letter plus a colon.
            args &= " -dvd-device " & driveList.SelectedItem.substring(0, 1) & ":"
        End If

        Dim cmdPath As String = Application.StartupPath & "\mplayer\mplayer.exe"

        CurProc = New Process
        CurProc.StartInfo.CreateNoWindow = True
        CurProc.EnableRaisingEvents = True
        CurProc.StartInfo.WorkingDirectory = Application.StartupPath
        CurProc.StartInfo.Arguments = args
        CurProc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
        CurProc.StartInfo.FileName = cmdPath
        CurProc.StartInfo.UseShellExecute = False
        CurProc.StartInfo.RedirectStandardInput = True

        CurProc.Start()
        ' Set only after Start, because the priority can only be changed on a running process.
        CurProc.PriorityClass = ProcessPriorityClass.AboveNormal

        Log("Mplayer started with args: " & args)
    End Sub

#End Region


End Class
