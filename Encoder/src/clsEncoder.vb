' Runs one video conversion by starting ffmpeg or mencoder as a child process and reacting to what
' it prints and to its exit. Encode records the paths and the profile, then calls EncodeFile at
' once for DVD input, or lets clsIdentify raise IdentifyFile with the detected format.
' EncodeGeneral starts the chosen tool, and each line it prints goes through CheckLastLine, which
' turns the line into a percentage for the progress callback. CurProc_Exited then uses curEncoder
' to pick the next step: fall back to mencoder, run a second ffmpeg pass, move the temporary file
' into place, or report the result.
Imports System.Text.RegularExpressions

Public Class clsEncoder
    Public Event UpdateConsole(ByVal param As Object, ByVal l As String)

#Region "Variable declarations"
    '------------------------------- Fields -------------------------------

    'Progress bar info storage for multu-part encoding
    Private Structure curProgressbar
        Public Maximum As Integer
        Public Value As Integer
    End Structure

    ''' <summary>
    ''' WithEvents moves the handlers to each new process assigned here, so only the current step's
    ''' output and exit are handled.
    ''' </summary>
    Private WithEvents CurProc As System.Diagnostics.Process
    Dim currentProfile As EncoderProfile
    Dim p_progress As curProgressbar
    Dim p_param As PluginBase.PluginBase.videoItem
    Dim p_Call As PluginBase.PluginBase.UpdateProgressDelegate

    Dim gFromFile As String
    Dim gToFile As String
    Dim gTitle As String
    Dim gFormat As String
    Dim gTempFile As String

    ''' <summary>
    ''' The frame count that stands for 100 percent of mencoder progress. It is 3000 only for
    ''' "dvdquick"; the value -1 makes CheckLastLine ignore frame counts.
    ''' </summary>
    Dim frameLimit As Integer = -1
    Dim encodeError As Boolean
    Dim lastProgress As Integer = 0

    ''' <summary>
    ''' Set only by CloseProcess, so CurProc_Exited can tell a user cancel apart from a failure.
    ''' </summary>
    Dim userCancel As Boolean
#End Region

#Region "Main procedures"
    Private WithEvents identifier As clsIdentify
    Private curEncoder As UsingEncoder
    ''' <summary>
    ''' For other formats the encode begins later, from the IdentifyFile event, after Encode has
    ''' returned. Any existing output file is deleted first.
    ''' </summary>
    Public Sub Encode(ByVal FromFile As String, ByVal ToFile As String, ByVal Title As String, ByVal Format As String, ByVal ProfileToUse As String)
        gFromFile = FromFile
        gToFile = ToFile
        gTitle = Title
        gFormat = Format

        DeleteToFile()
        currentProfile = getProfile(ProfileToUse)
        p_param.fileExt = currentProfile.fileExt
        If Format = "dvdquick" Then
            frameLimit = 3000
        End If
        If Format = "dvd" Or Format = "dvdquick" Then
            EncodeFile("dvd")
        Else
            identifier = New clsIdentify
            identifier.Identify(gFromFile)
        End If
    End Sub
    ''' <summary>
    ''' Mencoder writes to the destination name plus "step", which keeps the final name free for the
    ''' move or the second ffmpeg pass. A profile with no ffmpeg arguments goes through mencoder for
    ''' any format.
    ''' </summary>
    Private Sub EncodeFile(ByVal retFormat As String) Handles identifier.IdentifyFile
        If IsMencoderFormat(retFormat) Then
            curEncoder = UsingEncoder.stepEncodeMencoder
            gTempFile = gToFile & "step"
        Else
            If currentProfile.ffMpegArgs = "" Then
                curEncoder = UsingEncoder.stepEncodeMencoder
                gTempFile = gToFile & "step"
            Else
                curEncoder = UsingEncoder.ffmpeg
                gTempFile = gToFile

            End If
        End If
        EncodeGeneral(gFromFile, gTempFile, gTitle, retFormat)
    End Sub

    Private Sub DeleteToFile()
        Try
            System.IO.File.Delete(gToFile)
        Catch ex As Exception
            'No can do matey.
        End Try
    End Sub
    ''' <summary>
    ''' The comparison ignores case, and Nothing is treated as an empty string, which gives False.
    ''' </summary>
    Private Function IsMencoderFormat(ByVal format As String)
        If format Is Nothing Then format = ""
        If format.ToLower = "asf" Then Return True
        If format.ToLower = "dvd" Then Return True
        If format.ToLower = "usemencoder" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' userCancel is set before Kill so that the exit handler reports a cancel instead of checking
    ''' the output.
    ''' </summary>
    Public Sub CloseProcess()
        If (Not CurProc Is Nothing) Then
            If (Not CurProc.HasExited) Then
                userCancel = True
                Try
                    CurProc.Kill()
                Catch ex As System.Exception

                End Try
            End If
        End If
    End Sub
#End Region

#Region "Encode Supplement sub-routines"
    ''' <summary>
    ''' The call returns as soon as the tool has started; progress and completion arrive later
    ''' through the CurProc handlers. encodeError and lastProgress are reset so that each step
    ''' starts fresh.
    ''' </summary>
    Public Sub EncodeGeneral(ByVal FromFile As String, ByVal ToFile As String, ByVal Title As String, ByVal Format As String)
        Dim program As String = ""
        Dim args As String = ""
        If curEncoder = UsingEncoder.ffmpeg Then
            program = GetAppPath() & "\ffmpeg\ffmpeg.exe"
            args = GetffMpegArgs(currentProfile, FromFile, Title, ToFile, Format, False)
        ElseIf curEncoder = UsingEncoder.stepEncodeffMpeg Then
            program = GetAppPath() & "\ffmpeg\ffmpeg.exe"
            args = GetffMpegArgs(currentProfile, FromFile, Title, ToFile, Format, True)
        ElseIf curEncoder = UsingEncoder.stepEncodeMencoder Then
            program = GetAppPath() & "\mplayer\mencoder.exe"
            args = GetMencoderArgs(currentProfile, FromFile, Title, ToFile)
        End If

        encodeError = False
        lastProgress = 0
        CurProc = New System.Diagnostics.Process()
        CurProc.StartInfo.CreateNoWindow = True
        CurProc.EnableRaisingEvents = True
        CurProc.StartInfo.WorkingDirectory = GetAppPath()
        CurProc.StartInfo.Arguments = args
        CurProc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
        CurProc.StartInfo.FileName = program


        CurProc.StartInfo.UseShellExecute = False
        CurProc.StartInfo.RedirectStandardOutput = True
        CurProc.StartInfo.RedirectStandardError = True


        CurProc.Start()
        Try
            ' Fails when the tool has already exited, for example on an unreadable input.
            CurProc.PriorityClass = ProcessPriorityClass.BelowNormal
        Catch ex As Exception
        End Try
        Log("Encoder : Started program process with arguments : ")
        Log(vbNewLine & "Encoder : Arguments : " & args)
        ' Both redirected streams are read, which keeps either pipe from filling up and stalling
        ' the tool.
        CurProc.BeginOutputReadLine()
        CurProc.BeginErrorReadLine()
    End Sub

    Dim Match_MEncPercent As Regex
    Dim Match_MEncFrames As Regex
    Dim Match_FfMpegDuration As Regex
    ''' <summary>
    ''' Input duration in whole seconds from ffmpeg's Duration line; it is the 100 percent mark.
    ''' </summary>
    Dim VideoInfo_Time As Integer
    Dim Match_FfMpegTime As Regex

    ''' <summary>
    ''' The regexes are built on first use and then kept. Each non-null line is echoed through
    ''' UpdateConsole before it is parsed.
    ''' </summary>
    Private Sub CheckLastLine(ByVal LastLine As String)
        If Match_MEncPercent Is Nothing Then Match_MEncPercent = New Regex("[0-9]+\%", RegexOptions.Compiled)
        If Match_MEncFrames Is Nothing Then Match_MEncFrames = New Regex("[0-9]+f", RegexOptions.Compiled)
        If Match_FfMpegDuration Is Nothing Then Match_FfMpegDuration = New Regex("[0-9]+\:[0-9]+:[0-9]+", RegexOptions.Compiled)
        If Match_FfMpegTime Is Nothing Then Match_FfMpegTime = New Regex("time\=[0-9]+", RegexOptions.Compiled)

        ' NullReference (Obj reference) check
        If LastLine Is Nothing Then
            Exit Sub 'Exit the routine.. no sense in going on
        Else
            RaiseEvent UpdateConsole(p_param, LastLine)
        End If

        Dim newValue As Integer = -1
        If curEncoder = UsingEncoder.stepEncodeMencoder Then

            ' A percent token such as "45%" gives 45. When frameLimit is set, the frame count
            ' takes its place: "1500f" with a limit of 3000 gives 1500 / 3000 * 100 = 50.
            If LastLine.StartsWith("Pos:") Then
                Dim M As Match = Match_MEncPercent.Match(LastLine)
                If M.Value <> "" Then
                    newValue = Val(M.Value)
                End If

                M = Match_MEncFrames.Match(LastLine)
                If (M.Value <> "") And (frameLimit > 0) Then
                    newValue = Val(M.Value) / frameLimit * 100
                End If
            End If

        Else
            Dim M As Match = Match_FfMpegDuration.Match(LastLine)
            Dim FFTime As DateTime
            ' "Duration: 00:02:30.00" matches "00:02:30", which is stored as 150 seconds; a later
            ' "time=75" then gives 75 / 150 * 100 = 50. If no duration has been seen, the divisor
            ' is set to 1.
            If (M.Value <> "") And InStr(LastLine, "Duration", CompareMethod.Text) > 0 Then
                FFTime = DateTime.Parse(M.Value)
                VideoInfo_Time = FFTime.Hour * 3600 + FFTime.Minute * 60 + FFTime.Second
            End If
            M = Match_FfMpegTime.Match(LastLine)
            If M.Value <> "" Then
                Dim curTime As Integer
                Try
                    curTime = Val(M.Value.Replace("time=", ""))
                Catch ex As Exception
                    curTime = 1
                End Try
                If VideoInfo_Time = 0 Then VideoInfo_Time = 1
                newValue = (curTime / VideoInfo_Time) * 100
            End If
        End If
        If newValue >= 0 Then
            ' A reading of 100 that arrives before any progress is passed on as -1, and
            ' lastProgress stays 0.
            If newValue = 100 And lastProgress = 0 Then
                newValue = -1
            Else
                lastProgress = newValue
            End If

            p_Call(p_param, PluginBase.PluginBase.UpdateProgressStatusType.Encoding, newValue, Nothing)
        End If

    End Sub
    Private Sub CurProc_ErrorDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.ErrorDataReceived
        CheckLastLine(e.Data)
    End Sub

    ''' <summary>
    ''' A failed ffmpeg step is retried once with mencoder. A mencoder step that succeeds either
    ''' ends by moving its temporary file or passes that file to an ffmpeg pass using the profile's
    ''' step arguments. That pass deletes the temporary file whether or not it succeeded. A failure
    ''' in a mencoder step or in that pass is reported as an error and not retried.
    ''' </summary>
    Private Sub CurProc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurProc.Exited
        If userCancel = True Then
            Log("Encode cancelled")
            p_Call(p_param, PluginBase.PluginBase.UpdateProgressStatusType.EncodeCancelled, 0, e)
            Exit Sub
        End If
        ' Failure is judged only by a missing or empty output of this step, not by exit code. The
        ' second step writes the final file; gTempFile still names its input.
        Dim stepOutput As String = If(curEncoder = UsingEncoder.stepEncodeffMpeg, gToFile, gTempFile)
        If System.IO.File.Exists(stepOutput) = False Then
            encodeError = True
        Else
            If FileLen(stepOutput) = 0 Then encodeError = True
        End If
        If curEncoder = UsingEncoder.stepEncodeffMpeg Then
            If System.IO.File.Exists(gTempFile) Then System.IO.File.Delete(gTempFile)
        End If

        If encodeError Then
            If curEncoder = UsingEncoder.ffmpeg Then
                Log("Encoder : Ffmpeg failed, trying mencoder")
                ' An empty output left by ffmpeg would block the final move.
                DeleteToFile()
                curEncoder = UsingEncoder.stepEncodeMencoder
                gTempFile = gToFile & "step"
                EncodeGeneral(gFromFile, gTempFile, gTitle, gFormat)
            Else
                p_Call(p_param, PluginBase.PluginBase.UpdateProgressStatusType.EncodeError, 0, e)
            End If
        Else
            If curEncoder = UsingEncoder.stepEncodeMencoder Then
                If currentProfile.stepFfMpegArgs = "" Then
                    ' The move needs the destination to be absent; Encode deleted it at the start,
                    ' and the ffmpeg fallback clears it again.
                    System.IO.File.Move(gTempFile, gToFile)
                    p_Call(p_param, PluginBase.PluginBase.UpdateProgressStatusType.EncodeComplete, 0, e)
                Else
                    Log("Encoder : Step1, Mencoder is complete")
                    curEncoder = UsingEncoder.stepEncodeffMpeg
                    EncodeGeneral(gTempFile, gToFile, gTitle, gFormat)
                End If
            Else
                p_Call(p_param, PluginBase.PluginBase.UpdateProgressStatusType.EncodeComplete, 0, e)
            End If
        End If
    End Sub

    Private Enum UsingEncoder As Integer
        ffmpeg = 1
        stepEncodeffMpeg = 3
        stepEncodeMencoder = 4
    End Enum
#End Region

    ''' <summary>
    ''' The item and the callback are passed back with every progress, error and completion report.
    ''' </summary>
    Public Sub New(ByVal ItemData As PluginBase.PluginBase.videoItem, ByVal UpdateProgress As PluginBase.PluginBase.UpdateProgressDelegate)
        p_param = ItemData
        p_Call = UpdateProgress
    End Sub

    Private Sub CurProc_OutputDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.OutputDataReceived
        CheckLastLine(e.Data)
    End Sub


    ''' <summary>
    ''' Kills a tool that is still running when the encoder is collected; errors are ignored because
    ''' the process may already have ended.
    ''' </summary>
    Protected Overrides Sub Finalize()
        'if it hasn't been done already, this handles stopping commands in the event something gets messed up 
        Try
            If Not CurProc Is Nothing Then If Not (CurProc.HasExited) Then CurProc.Kill()
        Catch ex As System.Exception

        End Try
        MyBase.Finalize()
    End Sub

    '*****at this point you should never foget to tell whatever class is using this to 
    '*****call the CloseProcess of the encoder.  (ie If Not encoder is nothing to encoder.closeproc)

    Private Sub clsEncoder_UpdateConsole(ByVal param As Object, ByVal l As String) Handles Me.UpdateConsole

    End Sub
End Class
