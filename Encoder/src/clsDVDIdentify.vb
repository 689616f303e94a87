' Runs the bundled mplayer in identify mode against a DVD drive, captures its standard output
' once, and then parses that text with regular expressions. generateDVDInfo must be called first,
' and the other public functions only read the DVDInfo it returns. The player process and a
' one-shot kill timer are shared fields: a new run kills a previous process that is still running,
' and the timer ends a run that hangs.
Imports System.Text.RegularExpressions
Public Class clsDVDIdentify
    ''' <summary>
    ''' Holds the raw identify text together with the drive it came from; identifyOutput stays empty
    ''' when the run failed.
    ''' </summary>
    Public Structure DVDInfo
        Public identifyOutput As String
        Public drive As String
    End Structure
    Public Structure AudioTrackInfo
        Public aid As String
        Public lang As String
        Public Sub New(ByVal AudioTrackID As String, ByVal AudioTrackLang As String)
            aid = AudioTrackID
            lang = AudioTrackLang
        End Sub

        ''' <summary>
        ''' Maps an IETF language tag to its English culture name, for example "en" to "English"; a
        ''' tag the framework rejects is returned unchanged.
        ''' </summary>
        Public Shared Function NiceName(ByVal lang As String)
            Try
                Return Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag(lang).EnglishName
            Catch ex As Exception
                Return lang
            End Try
        End Function

        Public Overrides Function ToString() As String
            Return NiceName(lang)
        End Function
    End Structure
    Private Shared identifyProc As System.Diagnostics.Process
    Private Shared killTimer As System.Timers.Timer

    ''' <summary>
    ''' Kills an earlier identify process that is still running and ignores errors from Kill, so a
    ''' new run does not start while an older one is still reading the drive.
    ''' </summary>
    Private Shared Sub CloseLastDVD()
        If (Not identifyProc Is Nothing) Then
            If (Not identifyProc.HasExited) Then
                Try
                    identifyProc.Kill()
                Catch ex As System.Exception

                End Try
            End If
        End If
    End Sub

    Public Shared Function generateDVDInfo(ByVal drive As String, Optional ByVal title As String = "") As DVDInfo
        Dim mplayerPath As String = GetAppPath() & "\mplayer\mplayer.exe"
        Dim args As String

        Dim info As New DVDInfo()
        info.drive = drive
        info.identifyOutput = ""

        Try
            CloseLastDVD()

            drive = drive.Substring(0, 1)
            args = "-identify" & " dvd://" & title & " -dvd-device " & drive & ": -vo nullzor"

            identifyProc = New System.Diagnostics.Process()
            identifyProc.StartInfo.CreateNoWindow = True
            identifyProc.EnableRaisingEvents = True
            identifyProc.StartInfo.WorkingDirectory = GetAppPath()
            identifyProc.StartInfo.Arguments = args
            identifyProc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
            identifyProc.StartInfo.FileName = mplayerPath
            identifyProc.StartInfo.UseShellExecute = False
            identifyProc.StartInfo.RedirectStandardOutput = True
            ' Standard error is not read, so it is not redirected: a full pipe would stop the player.
            identifyProc.StartInfo.RedirectStandardError = False


            'Unset this in unsetKillDVDInfo()
            setupKillDVDInfo()
            identifyProc.Start()
            Try
                identifyProc.PriorityClass = ProcessPriorityClass.BelowNormal
            Catch ex As Exception
            End Try
            info.identifyOutput = identifyProc.StandardOutput.ReadToEnd()
            unsetKillDVDInfo()
        Catch ex As System.Threading.ThreadAbortException
            ' Calls the timer handler directly, so the player is not left running when the calling
            ' thread is aborted.
            killDVDInfo(Nothing, Nothing)
        Catch ex As System.Exception

        End Try
        Return info
    End Function
    Private Shared Sub setupKillDVDInfo()
        ' A timer left armed by a failed run is dropped, so it cannot kill a later run's process.
        If Not killTimer Is Nothing Then killTimer.Dispose()
        ' AutoReset is off, so Elapsed fires at most once; it kills the player, which ends the
        ' blocking ReadToEnd.
        killTimer = New System.Timers.Timer(20000)
        killTimer.AutoReset = False
        killTimer.Start()
        AddHandler killTimer.Elapsed, AddressOf killDVDInfo
    End Sub
    Private Shared Sub unsetKillDVDInfo()
        Try
            If Not killTimer Is Nothing Then killTimer.Stop()
        Catch ex As Exception

        End Try
    End Sub
    Private Shared Sub killDVDInfo(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            If Not identifyProc Is Nothing Then identifyProc.Kill()
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' A disc counts as present only when the success marker appears and none of the three error
    ''' messages do, so empty output gives False.
    ''' </summary>
    Public Shared Function checkDVDExists(ByVal info As DVDInfo) As Boolean
        Return (info.identifyOutput.IndexOf("libdvdread: Can't open file VIDEO_TS.IFO") = -1) And _
            (info.identifyOutput.IndexOf("Failed to open dvd://") = -1) And _
            (info.identifyOutput.IndexOf("error parsing command line") = -1) And _
            (info.identifyOutput.IndexOf("DVD successfully opened") > -1)
    End Function

    Public Shared Function getNumTitles(ByVal info As DVDInfo) As Integer
        If checkDVDExists(info) = False Then Return 0
        Dim M As Match = Regex.Match(info.identifyOutput, "ID_DVD_TITLES=(\d*)")
        getNumTitles = M.Groups.Item(1).Value
    End Function

    ''' <summary>
    ''' This does not check for a disc first; empty output gives an empty Collection. Each
    ''' ID_AID_n_LANG line with a letters-only code yields one AudioTrackInfo.
    ''' </summary>
    Public Shared Function getAudioTracks(ByVal info As DVDInfo) As Collection
        Dim Audios As New Collection
        Dim RE As New Regex("ID_AID_(?<AID>[0-9]+)_LANG\=(?<LANG>[a-zA-Z]+)")

        For Each M As Match In RE.Matches(info.identifyOutput)
            Audios.Add(New AudioTrackInfo(M.Groups("AID").Value, M.Groups("LANG").Value))
        Next
        Return Audios
    End Function

    Public Shared Function getTitleLengths(ByVal info As DVDInfo) As ArrayList
        If checkDVDExists(info) = False Then Return Nothing
        Dim x As Integer
        ' There is one more slot than there are titles, so each title is stored at its own number:
        ' with 3 titles the slots are 0 to 3 and slot 0 stays 0. Values become Integer, so
        ' "125.40" is stored as 125.
        Dim lengths(getNumTitles(info)) As Integer
        Dim M As Match
        Dim Ms As MatchCollection
        Dim RE As Regex
        RE = New Regex("ID_DVD_TITLE_(\d*?)_LENGTH=([\d.]*)", RegexOptions.Compiled)
        Ms = RE.Matches(info.identifyOutput)
        lengths(0) = 0
        For Each M In Ms
            lengths(M.Groups(1).Value) = M.Groups(2).Value
        Next
        'Convert to arraylist
        getTitleLengths = New ArrayList
        For x = 0 To lengths.Length - 1
            getTitleLengths.Add(lengths(x))
        Next
    End Function

    Public Shared Function getTitleChapters(ByVal info As DVDInfo) As ArrayList
        If checkDVDExists(info) = False Then Return Nothing
        ' Same layout as getTitleLengths: slot n holds the chapter count of title n.
        Dim lengths(getNumTitles(info)) As Integer
        Dim x As Integer
        Dim M As Match
        Dim Ms As MatchCollection
        Dim RE As Regex
        RE = New Regex("ID_DVD_TITLE_(\d*?)_CHAPTERS=([\d.]*)", RegexOptions.Compiled)
        Ms = RE.Matches(info.identifyOutput)
        lengths(0) = 0
        For Each M In Ms
            lengths(M.Groups(1).Value) = M.Groups(2).Value
        Next
        'Convert to arraylist
        getTitleChapters = New ArrayList
        For x = 0 To lengths.Length - 1
            getTitleChapters.Add(lengths(x))
        Next
    End Function

End Class
