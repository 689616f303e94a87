Imports IvyConverter.Updates.mdlUpdates
Imports System.Net
Imports Microsoft.Win32
Imports PluginBase
Imports System.IO
Imports System.Threading

Public Class Plugins
    ''' <summary>
    ''' Keeps the plugin's own name beside the display name, so the uninstall handler can still
    ''' reach the plugin name through the list item while the list box shows NiceName through
    ''' ToString.
    ''' </summary>
    Private Structure InListItem
        Public NiceName As String
        Public pluginName As String

        Public Overrides Function ToString() As String
            Return NiceName
        End Function

        Public Sub New(ByVal pPluginName As String)
            pluginName = pPluginName
            NiceName = getPluginNiceName(pPluginName)
        End Sub
    End Structure
    ''' <summary>
    ''' Closing the form only hides it, so Load can run again for the same instance; this flag keeps
    ''' the lists from being rebuilt and the update download from being started a second time.
    ''' </summary>
    Dim loaded As Boolean
    Dim newPlugins As Collection
    Dim curPlugins As Collection

    Private Sub Plugins_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user's close hides the form; the program's exit or the session's end closes it.
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        e.Cancel = True
        Me.Hide()
    End Sub

    Private Sub Plugins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If loaded = False Then
            Me.Icon = getAppIcon()
            StartLists()
            loaded = True
        End If
        ' Runs on every load, but once the placeholder has been replaced the text no longer
        ' contains it, so later calls change nothing.
        lblCopyRight.Text = lblCopyRight.Text.Replace("[[ProgramName]]", ProjectSettings.Settings.ProjectName)
    End Sub

    Private Sub StartLists()
        lstInstalled.Items.Clear()
        curPlugins = getVisiblePluginList(False)
        For Each nPlg As String In curPlugins
            lstInstalled.Items.Add(New InListItem(nPlg))
        Next

        ' The update file is fetched off the UI thread so the form can show at once;
        ' DownloadUpdates hands its result back through Invoke.
        Dim updateThread As New System.Threading.Thread(AddressOf DownloadUpdates)
        updateThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke, and only then is the install group enabled, so nothing
    ''' can be installed before newPlugins is filled.
    ''' </summary>
    Private Sub EnableNewPlugins()
        lstNew.Items.Clear()
        Dim tmpUpd As UpdateComponent
        For Each tmpUpd In newPlugins
            lstNew.Items.Add(tmpUpd.fullName)
        Next
        grpInstall.Enabled = True
    End Sub

    ''' <summary>
    ''' Any failure while fetching or filtering is swallowed. The Finally block still shows what was
    ''' gathered, and its inner Try ignores an Invoke that fails, for example when the form's handle
    ''' no longer exists.
    ''' </summary>
    Private Sub DownloadUpdates()
        Dim UpdFile As UpdateFile

        Dim tmpUpd As UpdateComponent

        ' Created first, so a failed fetch still leaves an empty list to show.
        newPlugins = New Collection
        Try
            UpdFile = GetUpdateFile
            For Each tmpUpd In UpdFile.updateComponents
                ' Only components for which CheckNewPlugin returns True are offered for install.
                If CheckNewPlugin(tmpUpd) = True Then

                    newPlugins.Add(tmpUpd)
                End If
            Next
        Catch ex As Exception

        Finally
            Try
                Me.Invoke(New ThreadStart(AddressOf EnableNewPlugins))
            Catch
            End Try
        End Try

    End Sub

    Private Sub btnUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUninstall.Click
        Try
            If lstInstalled.SelectedItem Is Nothing Then
                MsgBox("Please select a valid plugin to uninstall!", MsgBoxStyle.Exclamation, "Invalid Plugin Chosen")
                Return
            End If
            ' Bracketed entries are notice strings added after a plugin was queued. They are plain
            ' strings, not InListItem, so they have no PluginName.
            If lstInstalled.SelectedItem.ToString.StartsWith("[") Then 'Notif
                MsgBox("Please select a valid plugin to uninstall!", MsgBoxStyle.Exclamation, "Invalid Plugin Chosen")
                Return
            End If

            Dim tmpUpd As String
            ' Whatever GetUpdaterLog returns is kept below the new lines. If it is empty, a Run
            ' line is placed last. With an empty log, uninstalling X writes "Kill <exe>",
            ' "RemovePlugin X", "Run <exe>" on three lines.
            tmpUpd = GetUpdaterLog()
            If tmpUpd.Length = 0 Then
                tmpUpd = "Run " & Application.ExecutablePath
            End If

            tmpUpd = "Kill " & Application.ExecutablePath & vbCrLf & _
            "RemovePlugin " & lstInstalled.SelectedItem.PluginName & vbCrLf & tmpUpd
            File.WriteAllText(Path.Combine(GetAppPath, "updater.inf"), tmpUpd)
            ' The notice is added first, while SelectedItem still refers to the chosen plugin; the
            ' following Remove then takes that same item out.
            lstInstalled.Items.Add("[Restart to remove] " & lstInstalled.SelectedItem.ToString)
            lstInstalled.Items.Remove(lstInstalled.SelectedItem)
        Catch ex As Exception
            MsgBox("The plugin could not be set to be removed: " & ex.Message, MsgBoxStyle.Exclamation, "Uninstall Failed")
        End Try
    End Sub

    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        Dim itemUpd As UpdateComponent
        Dim tmpUpd As String
        Try
            If lstNew.SelectedItem Is Nothing Then
                Return
            End If
            If lstNew.SelectedItem.ToString.StartsWith("[") Then 'Notif
                Return
            End If

            Me.Cursor = Cursors.WaitCursor

            Try
                tmpUpd = GetUpdaterLog()
                ' Every entry whose fullName matches is downloaded, and its updateLine is put
                ' ahead of the existing text. If UpdComponent throws, the loop stops and
                ' updater.inf is not written.
                For Each itemUpd In newPlugins
                    If itemUpd.fullName = lstNew.SelectedItem Then
                        UpdComponent(itemUpd)
                        If tmpUpd.Length = 0 Then
                            tmpUpd = "Run " & Application.ExecutablePath
                        End If
                        tmpUpd = "Kill " & Application.ExecutablePath & vbCrLf & itemUpd.updateLine & vbCrLf & tmpUpd
                    End If
                Next
                File.WriteAllText(Path.Combine(GetAppPath, "updater.inf"), tmpUpd)
            Catch ex As Exception
                ' Nothing was queued, so the plugin is not shown as installed.
                MsgBox("The plugin could not be installed: " & ex.Message, MsgBoxStyle.Exclamation, "Install Failed")
                Return
            End Try
            ' This is reached only when updater.inf was written. Any other failure falls to the
            ' outer Catch, and Finally restores the cursor either way.
            lstNew.Items.Add("[Installed, restart to use] " & lstNew.SelectedItem)
            lstNew.Items.Remove(lstNew.SelectedItem)
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow each new WebClient that UpdComponent
    ''' assigns.
    ''' </summary>
    Dim WithEvents downloadPlugin As WebClient
    ''' <summary>The failure of the last plugin download, which UpdComponent throws; Nothing when it worked.</summary>
    Dim downloadError As Exception
    ''' <summary>
    ''' Set by the completed event and polled by UpdComponent's wait loop.
    ''' </summary>
    Dim downloadDone As Boolean
    Private Sub downloadPlugin_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles downloadPlugin.DownloadFileCompleted
        progInstall.Value = 100
        progInstall.Visible = False
        downloadError = e.Error
        ' A cancellation without an error is still turned into an exception, so UpdComponent
        ' reports it as a failure.
        If e.Cancelled And e.Error Is Nothing Then downloadError = New OperationCanceledException
        downloadDone = True
    End Sub
    Private Sub downloadPlugin_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles downloadPlugin.DownloadProgressChanged
        progInstall.Refresh()
        progInstall.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Turns the asynchronous download into a blocking call. Application.DoEvents keeps the message
    ''' loop running, so the progress and completed events can run and the bar can repaint. The
    ''' install group is disabled meanwhile, so a second install cannot start through DoEvents.
    ''' </summary>
    Private Sub UpdComponent(ByVal tempUpdate As UpdateComponent)
        progInstall.Value = 0
        progInstall.Maximum = 100
        progInstall.Visible = True

        downloadPlugin = New WebClient

        downloadDone = False
        ' GetPathInsideAppPath throws before any download starts if localFile resolves outside the
        ' application folder.
        downloadPlugin.DownloadFileAsync(New Uri(tempUpdate.remoteURL), GetPathInsideAppPath(tempUpdate.localFile))
        grpInstall.Enabled = False
        ' The completed event can follow the end of IsBusy, and it carries the result.
        While downloadPlugin.IsBusy Or Not downloadDone
            Application.DoEvents()
            System.Threading.Thread.Sleep(20)
        End While
        grpInstall.Enabled = True
        If downloadError IsNot Nothing Then
            ' A failed download can leave its file behind, which the plugin list would then load.
            File.Delete(GetPathInsideAppPath(tempUpdate.localFile))
            Throw downloadError
        End If
    End Sub

    ''' <summary>
    ''' The check compares fully resolved paths. With base "C:\App\", "plugins\a.dll" gives
    ''' "C:\App\plugins\a.dll" and passes, while "..\a.dll" gives "C:\a.dll" and throws. A rooted
    ''' localFile replaces the base in Path.Combine, so it is caught by the same check.
    ''' </summary>
    Private Function GetPathInsideAppPath(ByVal relativePath As String) As String
        Dim appPath As String = GetAppPath()
        Dim basePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(appPath), ".", appPath))
        ' The trailing separator keeps a sibling folder such as "C:\AppOther" from passing the
        ' prefix test for "C:\App".
        basePath = basePath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim targetPath As String = Path.GetFullPath(Path.Combine(basePath, relativePath))
        If Not targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidDataException("Plugin file path is outside the application folder.")
        End If
        Return targetPath
    End Function

    ''' <summary>
    ''' Refills the installed list from curPlugins with display names as plain strings rather than
    ''' InListItem entries.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        lstInstalled.Items.Clear()
        For Each ntst As String In curPlugins
            lstInstalled.Items.Add(getPluginNiceName(ntst))
        Next
    End Sub
End Class
