Imports System.Net
Imports System.IO

''' <summary>
''' Downloads the plugins checked in Wizard.lstNew one at a time, and each completion starts the
''' next download. Each successful component's updateLine is added to the updater log, which is
''' written to updater.inf before the user is asked to restart.
''' </summary>
Public Class UpdatePlugins
    Private WithEvents dlPlugin As WebClient
    ''' <summary>
    ''' curItem is a 1-based index into Wizard.newPlugins, while curItem - 1 is the matching 0-based
    ''' index in lstNew, so item 1 pairs with list index 0.
    ''' </summary>
    Private curItem As Int32
    ''' <summary>
    ''' Starts as Updates.GetUpdaterLog when the form is shown and gains one line for each
    ''' successful download.
    ''' </summary>
    Private updateLog As String
    Private Sub Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = getAppIcon()
    End Sub
    Private Sub RestartProgram()

        ' The log ends up as a Kill line for the running executable, then the collected update
        ' lines, then a Run line for the same executable.
        updateLog = "Kill " & Application.ExecutablePath & updateLog
        updateLog = updateLog & vbNewLine & "Run " & Application.ExecutablePath

        File.WriteAllText(Path.Combine(GetAppPath, "updater.inf"), updateLog)

        MessageBox.Show(ProjectSettings.Settings.ProjectName & " will now need to restart for the plugins you have chosen to be installed.", "Restart Required", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Call Updates.CheckUpdated()

        CloseAllForms()
    End Sub

    Private Sub Update_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        updateLog = Updates.GetUpdaterLog
        UpdateComponents()
    End Sub
    Private Sub DownloadUpdate(ByVal uPart As Updates.UpdateComponent)
        ' A local path that resolves outside the application folder is skipped without
        ' downloading, and the chain moves on.
        If Not IsInsideAppPath(uPart.localFile) Then
            CheckNextComponent()
            Return
        End If

        dlPlugin = New System.Net.WebClient
        ' A new WebClient is made for each file, and assigning it to the WithEvents field hooks
        ' the handlers below to it.
        dlPlugin.DownloadFileAsync(New Uri(uPart.remoteURL), Path.Combine(GetAppPath, uPart.localFile))
    End Sub
    Private Function IsInsideAppPath(ByVal localFile As String) As Boolean
        Try
            Dim basePath As String = GetAppPath
            ' An empty application path is treated as the current directory.
            If String.IsNullOrEmpty(basePath) Then basePath = "."
            basePath = Path.GetFullPath(basePath)
            Dim target As String = Path.GetFullPath(Path.Combine(basePath, localFile))
            ' The trailing separator stops a sibling folder from matching. With base C:\App the
            ' prefix is C:\App\, so C:\AppX\p.dll is rejected.
            Dim prefix As String = basePath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return target.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path that cannot be resolved counts as outside the folder.
            Return False
        End Try
    End Function
    Private Function IsFileLocked(ByVal filePath As String) As Boolean
        On Error Resume Next

        Dim mFileNum As Integer

        ' With On Error Resume Next, a failed FileOpen sets Err instead of throwing. Only
        ' Err.Number 70 returns True, and any other error falls through to the default False.
        If Dir(filePath) <> "" Then
            mFileNum = FreeFile()
            FileOpen(mFileNum, filePath, OpenMode.Input, OpenAccess.Read, OpenShare.LockRead)
            If Err.Number = 0 Then
                FileClose(mFileNum)
                IsFileLocked = False : Exit Function
            ElseIf Err.Number = 70 Then
                IsFileLocked = True : Exit Function
            End If
        Else
            IsFileLocked = False : Exit Function
        End If
    End Function
    Private Sub CheckNextComponent()
        curItem += 1
        ' This runs once the index passes the end of the list. With 3 plugins, curItem 4 triggers
        ' the restart.
        If curItem > Wizard.newPlugins.Count Then
            RestartProgram()
            Me.Close()
            Return
        End If

        Dim component As Updates.UpdateComponent = Wizard.newPlugins.Item(curItem)
        ' An unchecked item recurses straight to the next one, adding one call level for each
        ' skipped item.
        If Wizard.lstNew.CheckedIndices.Contains(curItem - 1) Then
            Me.lblComponent.Text = component.fullName
            Me.Refresh()
            DownloadUpdate(component)
        Else
            CheckNextComponent()
        End If
    End Sub
    Private Sub UpdateComponents()
        ' Each checked plugin is given 100 progress units, so 3 checked plugins give a Maximum of
        ' 300.
        progOverall.Maximum = Wizard.lstNew.CheckedItems.Count * 100
        progOverall.Value = 0
        CheckNextComponent()

    End Sub

    Private Sub dlPlugin_DownloadFileCompleted(ByVal sender As Object, _
        ByVal e As System.ComponentModel.AsyncCompletedEventArgs) _
        Handles dlPlugin.DownloadFileCompleted

        ' curItem still names the finished download, because it is only incremented in the next
        ' CheckNextComponent call.
        Dim component As Updates.UpdateComponent = Wizard.newPlugins.Item(curItem)
        ' A failed or cancelled download queues nothing and its file is removed, so no broken
        ' plugin is installed or loaded.
        If e.Error Is Nothing And Not e.Cancelled Then
            updateLog = updateLog & vbNewLine & component.updateLine
        Else
            File.Delete(Path.Combine(GetAppPath, component.localFile))
        End If

        ' Tag holds the units of finished plugins and grows by 100 whether the download succeeded
        ' or failed.
        progOverall.Tag += 100
        progOverall.Value = progOverall.Tag

        CheckNextComponent()
    End Sub
    Private Sub dlPlugin_DownloadProgressChanged(ByVal sender As Object, _
        ByVal e As System.Net.DownloadProgressChangedEventArgs) _
        Handles dlPlugin.DownloadProgressChanged

        Dim overall As Int32
        ' Adds the current download's percentage to the finished units: a Tag of 200 at 40% gives
        ' 240.
        overall = progOverall.Tag + e.ProgressPercentage
        progOverall.Value = overall
        Me.Refresh()
    End Sub
End Class
