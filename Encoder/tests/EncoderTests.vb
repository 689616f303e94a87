''' <summary>The encoder through the tools the program runs (ffmpeg\ffmpeg.exe, mplayer\*.exe: the stand-ins of stubs/tools).</summary>
Public Class EncoderTests
    ''' <summary>
    ''' A folder per test instance; every test deletes it, clip included, at its end.
    ''' </summary>
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ivy-enc-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly statuses As New List(Of UpdateProgressStatusType)
    Private ReadOnly progress As New List(Of Integer)

    Public Sub New()
        ' The encoder's tools are found from this path; the trailing slash is trimmed off the base
        ' directory.
        mdlCommon.SetAppPath(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        IO.Directory.CreateDirectory(dir)
        ' Builds a 2-second 160x120 test clip with sine audio through the ffmpeg on the path, and
        ' waits for it so every test starts with the clip on disk.
        Process.Start("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=2:size=160x120:rate=15 -f lavfi -i sine=duration=2 -shortest -c:v flv1 -c:a mp3 -ar 22050 """ & Clip & """").WaitForExit()
    End Sub

    Private ReadOnly Property Clip As String
        Get
            Return IO.Path.Combine(dir, "clip.flv")
        End Get
    End Property

    Private Sub OnProgress(ByVal vItem As videoItem, ByVal status As UpdateProgressStatusType, ByVal value As Integer, ByVal e As EventArgs)
        SyncLock statuses
            statuses.Add(status)
            ' Only Encoding reports carry a percentage worth keeping.
            If status = UpdateProgressStatusType.Encoding Then progress.Add(value)
        End SyncLock
    End Sub

    Private Function Encode(ByVal input As String, ByVal profile As String) As clsEncoder
        Dim encoder As New clsEncoder(New videoItem With {.id = "clip", .name = "Clip"}, AddressOf OnProgress)
        ' Output always goes to out.mp4 in the test folder.
        encoder.Encode(input, IO.Path.Combine(dir, "out.mp4"), "Clip", "flv", profile)
        Return encoder
    End Function

    ''' <summary>
    ''' Polls up to 600 times, 100 ms apart (about a minute), for the newest status other than
    ''' Encoding; 0 means none came in time.
    ''' </summary>
    Private Function Ended() As UpdateProgressStatusType
        For i As Integer = 1 To 600
            SyncLock statuses
                Dim last As UpdateProgressStatusType = statuses.LastOrDefault(Function(s) s <> UpdateProgressStatusType.Encoding)
                If last <> 0 Then Return last
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        Return 0
    End Function

    <Fact>
    Public Sub EncodesWithAShippedProfileReportingProgressAndCompletion()
        Encode(Clip, "default,mpeg4,4:3")
        Assert.Equal(UpdateProgressStatusType.EncodeComplete, Ended())
        Assert.NotEmpty(progress)
        Assert.True(New IO.FileInfo(IO.Path.Combine(dir, "out.mp4")).Length > 0)
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub EachShippedProfileIsFoundByItsOwnName()
        ' The list is copied first, so the loop reads a snapshot.
        For Each profile As mdlSettings.EncoderProfile In mdlSettings.GetProfileList().ToArray()
            Assert.Equal(profile.DisplayName, mdlSettings.getProfile(profile.internalName).DisplayName)
        Next
        Assert.Contains("320x240", mdlSettings.getProfile("default,mpeg4,4:3").DisplayName)
        Assert.Contains("320x180", mdlSettings.getProfile("default,mpeg4,16:9").DisplayName)
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AFailedFfmpegStepFallsBackToMencoderAndAFailedSecondStepIsAnError()
        Dim broken As mdlSettings.EncoderProfile = mdlSettings.getProfile("default,mpeg4,16:9")
        broken.stepFfMpegArgs = ""
        ' ffmpeg failing with no output, and ffmpeg leaving an empty output
        For Each args As String In {"-no-such-option ""[INPUT_FILE]"" ""[OUTPUT_FILE]""", "-y -i ""[INPUT_FILE]"" -frames:v 0 -an -f rawvideo ""[OUTPUT_FILE]"""}
            statuses.Clear()
            ' The profile is named after its arguments so Encode can find it by that name.
            broken.internalName = args
            broken.ffMpegArgs = args
            mdlSettings.GetProfileList().Add(broken)
            Encode(Clip, args)
            Assert.Equal(UpdateProgressStatusType.EncodeComplete, Ended())
            Assert.True(New IO.FileInfo(IO.Path.Combine(dir, "out.mp4")).Length > 0)
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "out.mp4step")))
        Next

        ' mencoder, then an ffmpeg step that writes nothing
        statuses.Clear()
        broken.internalName = "broken-step"
        broken.ffMpegArgs = ""
        ' With no ffmpeg pass, mencoder runs, and the failing step that follows turns the whole
        ' encode into an error.
        broken.stepFfMpegArgs = "-no-such-option ""[INPUT_FILE]"" ""[OUTPUT_FILE]"""
        mdlSettings.GetProfileList().Add(broken)
        Encode(Clip, "broken-step")
        Assert.Equal(UpdateProgressStatusType.EncodeError, Ended())
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub IdentifyReportsTheContainer()
        Dim format As String = Nothing
        Dim identifier As New clsIdentify
        ' The lambda sets format when IdentifyFile is raised; the loop below waits up to 30
        ' seconds for it.
        AddHandler identifier.IdentifyFile, Sub(f) format = f
        identifier.Identify(Clip)
        For i As Integer = 1 To 300
            If format IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("ref", format)
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AMissingInputIsAnErrorAndAKilledEncodeIsCancelled()
        Encode(IO.Path.Combine(dir, "missing.flv"), "default,mpeg4,4:3")
        Assert.Equal(UpdateProgressStatusType.EncodeError, Ended())
        statuses.Clear()
        Dim longClip As String = IO.Path.Combine(dir, "long.flv")
        ' A 120-second 640x480 clip, long enough to still be encoding when it is killed.
        Process.Start("ffmpeg", "-nostdin -v error -y -f lavfi -i testsrc=duration=120:size=640x480:rate=30 -c:v flv1 """ & longClip & """").WaitForExit()
        Dim encoder As clsEncoder = Encode(longClip, "default,mpeg4,4:3")
        ' a running encode reports its progress
        For i As Integer = 1 To 100
            SyncLock statuses
                If progress.Any(Function(p) p > 0) Then Exit For
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        SyncLock statuses
            ' A value strictly between 0 and 100 shows progress reported from mid-encode.
            Assert.Contains(progress, Function(p) p > 0 And p < 100)
        End SyncLock
        ' Killing the running tool ends the encode as cancelled, not as an error.
        encoder.CloseProcess()
        Assert.Equal(UpdateProgressStatusType.EncodeCancelled, Ended())
        IO.Directory.Delete(dir, True)
    End Sub
End Class
