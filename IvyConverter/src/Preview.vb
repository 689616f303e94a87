' Plays a video preview inside this form by running the bundled mplayer executable in slave mode
' and drawing into picMovie through its window handle, unless a project setting hands the file to
' the system's default program instead. RunPlayer starts the process with all three streams
' redirected. Output and error lines arrive on background threads in checkOutput, which reads the
' clip length and the current video time and moves the progress bar through Invoke. The buttons,
' progress bar and volume bar turn user actions into slave commands that sendCommand writes to the
' player's standard input. ShowPreview must run first, since it stores the file and creates the
' process those commands go to.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Preview
    Dim WithEvents CurProc As Process
    Dim curProcOutput, curProcErrOutput As String
    ''' <summary>
    ''' Set while the mouse is held on the progress bar so incoming position updates do not move it
    ''' under the user's drag.
    ''' </summary>
    Dim dontUpdateProgress As Boolean
    ''' <summary>
    ''' Clip length in seconds from the ID_LENGTH line; until that line arrives it is 0, so the
    ''' percentage becomes Infinity or NaN and Convert.ToInt32 throws inside checkOutput's inner
    ''' Try.
    ''' </summary>
    Dim FileLength As Double
    Private Delegate Sub SetProgressType(ByVal value As Integer)
    ''' <summary>
    ''' Runs on the UI thread through Invoke; the Try absorbs a value the bar rejects, such as a
    ''' time past the reported length.
    ''' </summary>
    Private Sub SetProgress(ByVal Value As Integer)
        If dontUpdateProgress Then Exit Sub
        Try
            progress.Value = Value
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' -wid makes mplayer draw into the given window, -slave makes it read commands from standard
    ''' input, and -identify prints the ID_ lines checkOutput parses; the quotes keep a path with
    ''' spaces as one argument.
    ''' </summary>
    Dim p_generalMplayerArgs As String = "-colorkey 0x101010 -vop pp=0x77 -slave -autoq 10 -identify -wid [HANDLE] ""[INPUT_FILE]"""
    Function GetMplayerArgs(ByVal inputFile As String, ByVal handle As IntPtr) As String
        Dim res As String = p_generalMplayerArgs
        res = res.Replace("[INPUT_FILE]", inputFile)
        res = res.Replace("[HANDLE]", handle.ToString)
        Return res
    End Function

    Private Sub RunPlayer(ByVal File As String)
        Try
            Dim mplayerArgs As String
            Dim mplayerPath As String = ""
            mplayerArgs = ""
            mplayerPath = Application.StartupPath & "\mplayer\mplayer.exe"
            mplayerArgs = GetMplayerArgs(File, picMovie.Handle)
            If CurProc IsNot Nothing Then CurProc.Dispose()
            CurProc = New Process
            CurProc.StartInfo.CreateNoWindow = True
            ' Without this the Exited event never fires and ResetPlayback is never queued.
            CurProc.EnableRaisingEvents = True
            CurProc.StartInfo.WorkingDirectory = Application.StartupPath
            CurProc.StartInfo.Arguments = mplayerArgs
            CurProc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            CurProc.StartInfo.FileName = mplayerPath
            ' Must be False for the standard streams to be redirected.
            CurProc.StartInfo.UseShellExecute = False
            CurProc.StartInfo.RedirectStandardOutput = True
            CurProc.StartInfo.RedirectStandardError = True
            CurProc.StartInfo.RedirectStandardInput = True
            CurProc.Start()
            Log("Preview : Started program process with arguments : ")
            Log("Preview : Arguments : " & mplayerArgs)
            ' Set after Start because a priority can only be applied to a running process.
            CurProc.PriorityClass = ProcessPriorityClass.Normal
            curProcOutput = ""
            curProcErrOutput = ""
            ' Each line from either stream raises its DataReceived event on a thread-pool thread,
            ' not the UI thread.
            CurProc.BeginOutputReadLine()
            CurProc.BeginErrorReadLine()
        Catch ex As Exception
            Log("RunPlayer error : " & ex.ToString)
        End Try

    End Sub
    Dim p_File As String
    ''' <summary>
    ''' With WatchInDefault the file opens in its associated program and this form is disposed
    ''' without being shown; otherwise the file is kept so sendCommand can restart playback.
    ''' </summary>
    Sub ShowPreview(ByVal File As String)
        If ProjectSettings.Settings.WatchInDefault Then
            Process.Start(File)
            Me.Dispose()
            Exit Sub
        End If


        p_File = File
        RunPlayer(File)
        Me.Show()
    End Sub


    Private Sub Preview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If CurProc Is Nothing Then Exit Sub
        ' HasExited throws for a player that never started, for example when it is missing.
        Try
            If Not CurProc.HasExited Then
                ' Kill follows at once, so the player ends whether or not it read the quit
                ' command.
                CurProc.StandardInput.Write("quit 1")
                CurProc.Kill()
            End If
        Catch ex As Exception
            Log("Preview closing : " & ex.Message)
        End Try
    End Sub

    Private Sub Preview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = getAppIcon()

        ' Minimum and Maximum are set before Value so the stored volume falls inside the range.
        Me.volBar.Minimum = GetVolumeLimit(True)
        Me.volBar.Maximum = GetVolumeLimit(False)
        Me.volBar.Value = GetVolume()

    End Sub

    Private Sub CurProc_ErrorDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.ErrorDataReceived
        checkOutput(e.Data)
    End Sub
    Private Sub ResetPlayback()
        btnPause.Visible = False
        progress.Value = 0
    End Sub
    Private Sub CurProc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurProc.Exited
        Try
            ' BeginInvoke throws if the form has no handle, for example after it has closed. It does
            ' not wait: the process holds its lock while Exited runs, and RunPlayer's Dispose takes
            ' that lock on the UI thread.
            If Not Me.IsHandleCreated Then Exit Sub
            Me.BeginInvoke(New Threading.ThreadStart(AddressOf ResetPlayback))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub CurProc_OutputDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.OutputDataReceived
        checkOutput(e.Data)
    End Sub
    Sub checkOutput(ByVal output As String)
        Try
            If output Is Nothing Then Exit Sub
            Dim lineMatches As MatchCollection
            Dim lineMatch As Match
            ' For example "ID_LENGTH=125.40" sets FileLength to 125.4.
            lineMatches = Regex.Matches(output, "ID_LENGTH=([0-9\.]+)")
            If lineMatches.Count > 0 Then
                lineMatch = lineMatches.Item(0)
                FileLength = Val(lineMatch.Groups(1).Value)
            End If

            ' A status line with "V: 31.35 " against a length of 125.4 gives 25.0, sent as 25;
            ' Convert.ToInt32 rounds to the nearest integer.
            lineMatches = Regex.Matches(output, "V:[\s]+([0-9\.]+)\s")
            If lineMatches.Count > 0 Then
                Try
                    lineMatch = lineMatches.Item(0)
                    Dim tValue As Double = Val(lineMatch.Groups(1).Value)
                    tValue = tValue / FileLength * 100
                    Dim args(0) As Object
                    args(0) = Convert.ToInt32(tValue)
                    ' Invoke blocks this reader thread until SetProgress has run on the UI thread.
                    If Not Me.IsHandleCreated Then Exit Sub
                    Me.Invoke(New SetProgressType(AddressOf SetProgress), args)
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            Log("CheckOutput data : " & output & vbNewLine & "Error  : " & ex.ToString)
        End Try
    End Sub
    Private Sub progress_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles progress.MouseDown
        dontUpdateProgress = True
    End Sub

    Private Sub progress_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles progress.MouseUp

        dontUpdateProgress = False
        ' The value is sent as a percentage, so releasing at 40 seeks to 40% of the clip.
        UpdateProgress(progress.Value)
    End Sub

    Private Sub progress_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles progress.Scroll
    End Sub

    Private Sub btnPause_Click() Handles btnPause.Click
        sendCommand("pause 1")
        btnPause.Visible = False
    End Sub
    Private Sub btnPause_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Load

    End Sub
    ''' <summary>
    ''' mplayer's pause command toggles, so play and pause send the same text and only the visible
    ''' button records the state.
    ''' </summary>
    Private Sub btnPlay_Click() Handles btnPlay.Click
        sendCommand("pause 1")
        btnPause.Visible = True
    End Sub
    ''' <summary>
    ''' If the player has exited, this restarts it on the stored file and drops the command, so the
    ''' first action after playback ends restarts the clip. A Nothing CurProc throws on HasExited
    ''' and is only logged.
    ''' </summary>
    Private Sub sendCommand(ByVal command As String)
        Try
            If CurProc.HasExited Then
                RunPlayer(p_File)
                Exit Sub
            End If
            CurProc.StandardInput.WriteLine(command)
        Catch ex As Exception
            Log("sendCommand error : " & ex.ToString)
        End Try
    End Sub
    Private Sub btnBack_Click() Handles btnBack.Click
        btnPause.Visible = True
        ' Seek type 1 is a percentage, so 0 returns to the start.
        Call sendCommand("seek 0 1")
    End Sub
    Private Sub btnBack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Load

    End Sub
    Public Sub UpdateProgress(ByVal cProgress As Integer)
        ' Clamps to the percentage range, for example 130 becomes 100.
        If cProgress < 0 Then
            cProgress = 0
        ElseIf cProgress > 100 Then
            cProgress = 100
        End If
        Log("Seek to " & cProgress)
        progress.Value = cProgress
        Call sendCommand("seek " & cProgress & " 1")
    End Sub

    Private Sub btnSkipLeft_Click() Handles btnSkipLeft.Click
        ' Seek type 0 is relative in seconds, so this jumps 5 seconds back.
        Call sendCommand("seek -5 0")
    End Sub

    Private Sub btnSkipRight_Click() Handles btnSkipRight.Click
        Call sendCommand("seek +5 0")
    End Sub

    ''' <summary>The volume of the player in slave mode: mplayer's volume runs from 0 to 100.</summary>
    Private p_volume As Integer = 100
    Function GetVolumeLimit(ByVal minimum As Boolean) As Integer
        Return If(minimum, 0, 100)
    End Function

    Function GetVolume() As Integer
        Return p_volume
    End Function

    ''' <summary>
    ''' The stored value is what GetVolume returns when the form next loads; the trailing 1 makes
    ''' the level absolute.
    ''' </summary>
    Sub SetVolume(ByVal value As Integer)
        p_volume = value
        Call sendCommand("volume " & value & " 1")
    End Sub

    Private Sub volBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles volBar.Scroll
        SetVolume(volBar.Value)
    End Sub

End Class
