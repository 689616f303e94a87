' Runs the bundled mplayer on one input file to identify its container and reports the result
' through the IdentifyFile event. Identify starts the process with both output streams redirected
' and read asynchronously. Every line from either stream goes through CheckLastLine, which keeps
' the tail of any ID_DEMUXER line in shared state under a lock. When the process exits, the Exited
' handler raises IdentifyFile with that value. CloseProcess kills a run that is still going.
Option Strict On
Option Explicit On 

Imports System
Imports System.Diagnostics
Public Class clsIdentify
    Public Event IdentifyFile(ByVal Format As String)

    ''' <summary>
    ''' WithEvents moves the Handles clauses below onto whichever Process is assigned here, so a new
    ''' run detaches the previous one's handlers.
    ''' </summary>
    Private WithEvents CurProc As Process
    Dim CurProcOutput As String
    Dim CurProcErrOutput As String
    Dim retFormat As String

    Public Sub CloseProcess()
        If CurProc IsNot Nothing Then
            If CurProc.HasExited = False Then
                Try
                    CurProc.Kill()
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Public Sub Identify(ByVal inFile As String)
        Dim FileName As String = ""
        Dim StartArgs As String = ""
        FileName = GetAppPath() & "\mplayer\mplayer.exe"
        StartArgs = mdlSettings.getMplayerArgs(inFile)

        If CurProc IsNot Nothing Then CurProc.Dispose()
        CurProc = New Process
        CurProc.StartInfo.CreateNoWindow = True
        CurProc.EnableRaisingEvents = True
        CurProc.StartInfo.WorkingDirectory = GetAppPath()
        CurProc.StartInfo.Arguments = StartArgs
        CurProc.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
        CurProc.StartInfo.FileName = FileName
        CurProc.StartInfo.UseShellExecute = False
        CurProc.StartInfo.RedirectStandardOutput = True
        CurProc.StartInfo.RedirectStandardError = True
        CurProc.Start()
        Try
            ' PriorityClass can only be set once the process has started, and the Try covers a
            ' process that has already exited by then.
            CurProc.PriorityClass = ProcessPriorityClass.BelowNormal
        Catch ex As Exception

        End Try
        Log("Identifier starts with : " & StartArgs)
        ' These are reset before the asynchronous readers begin, so no handler of this run sees
        ' the previous run's values.
        retFormat = ""
        CurProcOutput = ""
        CurProcErrOutput = ""

        CurProc.BeginOutputReadLine()
        CurProc.BeginErrorReadLine()
    End Sub

    Private Sub CheckLastLine(ByVal LastLine As String)
        ' Both streams' handlers call this on their own threads.
        SyncLock Me
            If InStr(LastLine, "ID_DEMUXER", CompareMethod.Text) <> 0 Then
                ' For a line such as "ID_DEMUXER=mkv" this keeps "mkv". A later matching line
                ' overwrites an earlier one.
                retFormat = Right(LastLine, 3)
            End If
            CurProcOutput = CurProcOutput & vbCrLf & LastLine
        End SyncLock
    End Sub
    Private Sub CurProc_ErrorDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.ErrorDataReceived
        CheckLastLine(e.Data)
    End Sub

    Private Sub CurProc_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurProc.Exited
        ' Waits for the lines still queued for the readers. Sends an empty string if no ID_DEMUXER
        ' line was seen.
        CType(sender, Process).WaitForExit()
        RaiseEvent IdentifyFile(retFormat)
    End Sub
    Private Sub CurProc_OutputDataReceived(ByVal sender As Object, ByVal e As System.Diagnostics.DataReceivedEventArgs) Handles CurProc.OutputDataReceived
        CheckLastLine(e.Data)
    End Sub


End Class
