' Startup support for the converter: it checks that the bundled encoding tools are present,
' creates the cache, temp, video and library folders, and appends log lines to a file. InitCache
' should run before anything writes to these folders, because it is the step that creates them.
' GetVideosFolder falls back through several locations, so callers always get a folder path back.
' InitLogging clears the previous log and then hands LogL to mdlLog, so later log calls from any
' module end up in the same file.
Imports System.IO

Module mdlPublic
    ''' <summary>
    ''' The bracketed tokens such as [USER], [MACHID], [KEY] and [VERSION] are literal text inside
    ''' these constants; nothing in this module fills them in.
    ''' </summary>
    Public Const UpdateURL As String = "http://updates.example/site/uploads/Ivy/getUpdates.php?user=[USER]&machineID=[MACHID]&key=[KEY]&ver=[VERSION]"
    Public Const NewKeyURL As String = "http://updates.example/site/uploads/Ivy/getDemoKey.php?machineID=[MACHID]&ver=[VERSION]"
    Public Const HelpURL As String = "http://www.vendor.example/site/pmwiki.php?n=Ivy.Help"
    Public Const CheckKeyURL As String = "http://updates.example/site/uploads/Ivy/isValidKey.php?user=[USER]&machineID=[MACHID]&key=[KEY]&ver=[VERSION]"
    Public Sub InitCache()
        ' Runs first, so a missing tool is reported before any folder is created.
        checkForFfmpeg()
        mdlWeb.SetCacheDirectory(Path.Combine(Application.StartupPath, "Cache"))
        CheckDirectory(Path.Combine(Application.StartupPath, "Cache"))
        CheckDirectory(GetTempFolder())
        CheckDirectory(GetVideosFolder())
        CheckDirectory(GetTempVideosFolder())
        CheckDirectory(GetTempThumbFolder())
        CheckDirectory(mdlLibrary.GetLibraryFolder)
        CheckDirectory(mdlLibrary.GetLibraryThumbsFolder)
    End Sub
    Public Function getAppIcon() As Icon
        ' A Static local keeps the loaded icon between calls, so the manifest resource is read
        ' only on the first call.
        Static appIC As Icon = Nothing
        If appIC Is Nothing Then
            ' Load assembly for current executing code and get name object
            Dim ThisAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            ' Load resource stream for this icon (to be loaded into the Icon object)
            Dim iconStream As IO.Stream = ThisAssembly.GetManifestResourceStream("IvyConverter.ProgramIcon.ico")
            ' Load the icon stream into the icon object
            appIC = New Icon(iconStream)
        End If
        Return appIC
    End Function
    Public Sub CloseAllForms()
        Try
            Application.Exit()
        Catch ex As Exception
        End Try
    End Sub
    Public CurClientForm As Client
    Private Sub CheckDirectory(ByVal dir As String)
        If Not Directory.Exists(dir) Then
            Directory.CreateDirectory(dir)
        End If
    End Sub
    Public Function GetImagesFolder()
        Return Path.Combine(Application.StartupPath, "images")
    End Function
    Public Function GetDefaultVideosFolder() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Videos")
    End Function
    ''' <summary>
    ''' Picks the folder in order: the configured folder, then the default Videos folder under
    ''' Personal. The chosen folder is created if it is missing, and the startup folder is used if
    ''' that creation throws. For example, a configured folder on a drive that is gone falls back to
    ''' the Videos folder under Personal.
    ''' </summary>
    Public Function GetVideosFolder()
        Dim dir As String = ProjectSettings.Settings.VideosFolder
        If System.IO.Directory.Exists(dir) = False Then
            dir = GetDefaultVideosFolder()
        End If
        If System.IO.Directory.Exists(dir) = False Then
            Try
                System.IO.Directory.CreateDirectory(dir)
            Catch ex As Exception
                dir = Application.StartupPath
            End Try
        End If
        Return dir
    End Function
    Public Function GetTempFolder()
        Return Path.Combine(Application.StartupPath, "Temp")
    End Function
    Public Function GetTempVideosFolder()
        Return Path.Combine(GetTempFolder(), "Videos")
    End Function
    Public Function GetTempThumbFolder()
        Return Path.Combine(GetTempFolder(), "Thumbnails")
    End Function
    'Logging
    Private Const LogFile As String = "vc.log"
    Private fullFile As String = Path.Combine(Application.StartupPath, LogFile)
    Public Sub InitLogging()
        ' Each run starts with an empty log; a locked file is left in place and new lines are
        ' appended to it.
        If File.Exists(fullFile) Then
            Try
                File.Delete(fullFile)
            Catch
            End Try
        End If
        mdlLog.SetLogFunction(AddressOf LogL)
    End Sub
    Public Sub LogL(ByVal Line As String)
        ' Downloads, encodes and thumbnails log from their own threads: one line at a time.
        SyncLock LogFile
            ' Opening in append mode for every line means no writer stays open between calls.
            Dim Writer As New StreamWriter(fullFile, True)
            ' Each line starts with the time of day in brackets, with no date.
            Writer.WriteLine("[" & Now.TimeOfDay.ToString & "]" & Line)
            Writer.Close()
        End SyncLock
    End Sub


    ''' <summary>
    ''' The components are checked in a fixed order, and only the first missing one is named in the
    ''' message. The function returns True in every case.
    ''' </summary>
    Private Function checkForFfmpeg() As Boolean
        Dim sErr As String = "Some components required by " & ProjectSettings.Settings.ProjectName & " are missing. Please reinstall the product. " & ProjectSettings.Settings.ProjectName & " will now close."
        Dim sPathErr As String = ""
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "ffmpeg")) Then
            sPathErr = "The folder, ffmpeg, is required for encoding."
        ElseIf Not File.Exists((Path.Combine(Application.StartupPath, "ffmpeg")) & Path.DirectorySeparatorChar & "ffmpeg.exe") Then
            sPathErr = "The file, ffmpeg.exe, could not be found in your ffmpeg folder."
        ElseIf Not Directory.Exists(Path.Combine(Application.StartupPath, "mplayer")) Then
            sPathErr = "The folder, mplayer, is required for encoding."
        ElseIf Not File.Exists((Path.Combine(Application.StartupPath, "mplayer")) & Path.DirectorySeparatorChar & "mplayer.exe") Then
            sPathErr = "The file, mplayer.exe, could not be found in your mplayer folder."
        ElseIf Not File.Exists((Path.Combine(Application.StartupPath, "mplayer")) & Path.DirectorySeparatorChar & "mencoder.exe") Then
            sPathErr = "The file, mencoder.exe, could not be found in your mplayer folder."
        ElseIf Not File.Exists((Path.Combine(Application.StartupPath, "mplayer")) & Path.DirectorySeparatorChar & "xvidcore.dll") Then
            sPathErr = "The file, xvidcore.dll, could not be found in your mplayer folder."
        End If
        If sPathErr <> "" Then
            MessageBox.Show(sErr & vbNewLine & sPathErr, "Missing components", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End If
        Return True
    End Function
End Module
