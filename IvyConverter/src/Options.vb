' A settings dialog that shows the program's stored settings in its controls and writes each edit
' straight back into the Settings object. Load copies every value into the controls while the
' loaded flag is False, so the change events this raises do not write back. After Load, each
' handler stores the new value and sets madeAChange. Apply or Cancel then call
' Settings.applyChanges or Settings.cancelChanges and hide the form, and closing it with
' unconfirmed edits asks which of the two to run. Component versions are looked up on a worker
' thread and passed to the list through a marshalled callback.
Imports System.Threading
Imports ProjectSettings
Imports IvyConverter.Updates

Public Class Options
    ''' <summary>
    ''' Gates every change handler: while False, values set in code (mostly in Options_Load) are not
    ''' written to Settings and do not count as user edits.
    ''' </summary>
    Private loaded As Boolean = False ' is form loaded ?
    ''' <summary>
    ''' Set by Apply and Cancel so that a later FormClosing does not ask about edits that were
    ''' already applied or discarded; it is reset only in Options_Load.
    ''' </summary>
    Private confirmed As Boolean = False ' is confirmed ?
    ''' <summary>
    ''' Set by each handler that writes to Settings; Form_Close asks its question only when this is
    ''' True.
    ''' </summary>
    Private madeAChange As Boolean = False

    ''' <summary>
    ''' Matches AddToList's signature so that AddToList can be passed to Control.Invoke and
    ''' re-entered on the UI thread.
    ''' </summary>
    Private Delegate Sub AddToListType(ByVal PName As String, ByVal PVersion As String)

#Region "Form"

    ''' <summary>
    ''' Runs on every activation, not only the first, so the license labels match the current
    ''' RegisteredUser result each time the form is brought forward.
    ''' </summary>
    Private Sub Options_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If RegisteredUser() Then
            lblLicense.Text = "Licensed to " & Settings.DishType
            lblKey.Text = "Key: " & Settings.WashType
        Else
            lblLicense.Text = "Demo Version"
        End If
    End Sub

    Private Sub Options_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim EnProfile As Encoder.mdlSettings.EncoderProfile
        Dim versionThread As Thread

        loaded = False ' set not load yet
        confirmed = False

        ' The plugin list and its selection are built only once; on a later Load the existing
        ' items and the user's current choice are kept.
        If Me.defaultPluginBox.Items.Count = 0 Then
            Dim enuList As Collection = PluginBase.PluginBase.getVisiblePluginList(False)

            For Each site As String In enuList
                defaultPluginBox.Items.Add(site)
            Next

            ' Appended after the plugins, so it is always the last entry and acts as the fallback
            ' when the saved defaultPlugin is not among the listed names.
            defaultPluginBox.Items.Add("[No Default]")

            If Me.defaultPluginBox.Items.IndexOf(Settings.defaultPlugin) <> -1 Then
                Me.defaultPluginBox.SelectedIndex = Me.defaultPluginBox.Items.IndexOf(Settings.defaultPlugin)
            Else
                Me.defaultPluginBox.SelectedIndex = Me.defaultPluginBox.Items.IndexOf("[No Default]")
            End If

        End If

        ' Profile boxes are emptied and refilled on every Load. If no profile's internalName
        ' equals the saved setting, nothing is selected in that box.
        Me.cbProfiles.Items.Clear()
        Me.cbDVDProfiles.Items.Clear()

        ' filling form with all the profile names
        For Each EnProfile In Encoder.mdlSettings.GetProfileList()
            Me.cbProfiles.Items.Add(EnProfile.DisplayName)
            Me.cbDVDProfiles.Items.Add(EnProfile.DisplayName)
            If EnProfile.internalName = Settings.EncoderProfile Then
                Me.cbProfiles.SelectedItem = EnProfile.DisplayName
            End If
            If EnProfile.internalName = Settings.EncoderDVDProfile Then
                Me.cbDVDProfiles.SelectedItem = EnProfile.DisplayName
            End If
        Next

        downloadLimitBox.Value = Settings.DownloadLimit
        encoderLimitBox.Value = Settings.EncoderLimit
        thumbLimitBox.Value = Settings.ThumbLimit

        showInSystemtrayBox.Checked = Settings.showInSystray

        ' new fields 16 JAN 2007
        Me.downloadUpdateFrequencyBox.Value = Settings.downloadUpdateFreq
        Me.downloadBufferSizeBox.Value = Settings.downloadBufferSize

        ' cache tab
        Me.thumbCacheSize.Value = Settings.maxThumbnailCacheSize
        Me.videoCacheSize.Value = Settings.maxVideoCacheSize
        Me.pageCacheSize.Value = Settings.maxPageCacheSize

        ' debugTab
        Me.deleteTempVideos.Checked = Settings.RemoveOriginalVideos
        Me.logDebugInfo.Checked = Settings.showLogInfo
        Me.minimizeToSystray.Checked = Settings.minimizeToSystray

        adultWarnings.Checked = Settings.adultWarn

        Me.nudCacheExpire.Value = Settings.CacheExpireMinutes

        Me.LoadTime()
        Me.txtVideosDefault.Text = GetVideosFolder()

        Me.chkPSPRename.Checked = Settings.PSPRename

        Me.chkiTunes.Checked = Settings.AddToItunes

        Me.chkWatchDefault.Checked = Settings.WatchInDefault

        Me.lblMachId.Text = "Machine ID : " & mdlDishWasher.GetMachineID(False)

        ' All values assigned above raise ValueChanged or CheckedChanged, but loaded is still
        ' False, so none of them reach Settings.
        Me.PSPNumberStart.Value = Settings.PSPRenameNumber
        ' Version lookups run on a separate thread so Load is not held up by them; each result
        ' reaches the list through AddToList, emptied first for a second load of this form.
        Me.lstVersions.Items.Clear()
        versionThread = New Thread(AddressOf Me.LoadVersions)
        versionThread.Start()

        Me.UpdateInformation()
        ' madeAChange is cleared after loaded is set, so a dialog opened and closed without edits
        ' does not prompt.
        loaded = True 'loading completed
        madeAChange = False


    End Sub

#Region "Version info"
    ''' <summary>
    ''' Called from the worker thread, InvokeRequired is True: the call re-enters itself on the UI
    ''' thread through Invoke, passing the two strings as the argument array. Invoke blocks the
    ''' worker until the item is added, so items appear in call order.
    ''' </summary>
    Private Sub AddToList(ByVal PName As String, ByVal PVersion As String)
        If Me.InvokeRequired Then
            Dim AddParams() As Object = {PName, PVersion}
            Me.Invoke(New AddToListType(AddressOf AddToList), AddParams)
        Else
            Me.lstVersions.Items.Add(PName & " : " & PVersion)
        End If
    End Sub

    ''' <summary>
    ''' Runs on versionThread. AddDel.Invoke is an ordinary delegate call on this thread; the switch
    ''' to the UI thread happens inside AddToList.
    ''' </summary>
    Private Sub LoadVersions()
        Dim AddDel As AddToListType = AddressOf Me.AddToList
        ' A window closed meanwhile makes the Invoke in AddToList throw; the lookups then stop.
        Try
            AddDel.Invoke("Ivy Converter Main", Application.ProductVersion.ToString)
            AddDel.Invoke("Encoder", GetDLLVersion("Encoder.dll").ToString)
            AddDel.Invoke("Downloader", GetDLLVersion("Downloader.dll").ToString)
            AddDel.Invoke("PluginBase", GetDLLVersion("PluginBase.dll").ToString)
            AddDel.Invoke("Settings", GetDLLVersion("Settings.dll").ToString)
            AddDel.Invoke("VideoOutput", GetDLLVersion("VideoOutput.dll").ToString)

            For Each PName As String In PluginBase.PluginBase.getPluginList(False)
                ' The file name is built from the plugin name: a plugin named Foo is read from
                ' "plugins\siteFooplugin.dll". The loop uses getPluginList, not the visible list
                ' used for defaultPluginBox.
                AddDel.Invoke("Plugin : " & PName, GetDLLVersion("plugins\site" & PName & "plugin.dll").ToString)
            Next
        Catch ex As Exception
            Log("Options versions : " & ex.Message)
        End Try
    End Sub
#End Region
#End Region

#Region "Download"
    Private Sub defaultPluginBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles defaultPluginBox.SelectedIndexChanged
        If loaded Then
            ' Choosing "[No Default]" stores that literal text, which the IndexOf lookup in
            ' Options_Load then finds again on the next load.
            Settings.defaultPlugin = defaultPluginBox.SelectedItem.ToString
            madeAChange = True
        End If
    End Sub

#End Region

#Region "Encoder"

    Private Sub downloadLimitBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles downloadLimitBox.ValueChanged
        If loaded Then
            ' sender is the NumericUpDown that raised the event, and its value is read through
            ' late binding. The same pattern is used by the other sender-based handlers below.
            Settings.DownloadLimit = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub encoderLimitBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles encoderLimitBox.ValueChanged
        If loaded Then
            Settings.EncoderLimit = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub thumbLimitBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles thumbLimitBox.ValueChanged
        If loaded Then
            Settings.ThumbLimit = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub showInSystemtrayBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles showInSystemtrayBox.CheckedChanged
        If loaded Then
            Settings.showInSystray = sender.checked
            madeAChange = True
        End If

        ' Runs even while loaded is False, so the state loaded from showInSystray also enables or
        ' disables minimizeToSystray. Unchecking it here raises minimizeToSystray_CheckedChanged,
        ' which, after load, also stores False in Settings.minimizeToSystray.
        If sender.checked = False Then
            minimizeToSystray.Checked = False
            minimizeToSystray.Enabled = False
        Else
            minimizeToSystray.Enabled = True
        End If
    End Sub

    Private Sub minimizeToSystray_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles minimizeToSystray.CheckedChanged
        If loaded Then
            Settings.minimizeToSystray = sender.checked
            madeAChange = True
        End If
    End Sub

#End Region

#Region "Cache"

    Private Sub downloadUpdateFrequencyBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles downloadUpdateFrequencyBox.ValueChanged
        If loaded Then
            Settings.downloadUpdateFreq = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub downloadBufferSizeBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles downloadBufferSizeBox.ValueChanged
        If loaded Then
            Settings.downloadBufferSize = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub thumbCacheSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles thumbCacheSize.ValueChanged
        If loaded Then
            Settings.maxThumbnailCacheSize = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub pageCacheSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pageCacheSize.ValueChanged
        If loaded Then
            Settings.maxPageCacheSize = sender.value
            madeAChange = True
        End If
    End Sub

    Private Sub videoCacheSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles videoCacheSize.ValueChanged
        If loaded Then
            Settings.maxVideoCacheSize = sender.value
            madeAChange = True
        End If
    End Sub

#End Region

#Region "Debug"

    Private Sub deleteTempVideos_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles deleteTempVideos.CheckedChanged
        If loaded Then
            Settings.RemoveOriginalVideos = sender.checked
            madeAChange = True
        End If
    End Sub

    Private Sub logDebugInfo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles logDebugInfo.CheckedChanged
        If loaded Then
            Settings.showLogInfo = sender.checked
            madeAChange = True
        End If
    End Sub

#End Region

#Region "OK and cancel buttons"

    Private Sub btnCleanCache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCleanCache.Click
        ClearCache()
    End Sub

    ''' <summary>
    ''' Hide does not raise FormClosing, so Apply and Cancel close the window without reaching the
    ''' prompt in Form_Close.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        ' apply changes to settings object

        Settings.applyChanges()
        confirmed = True

        ' close window after applying changes
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Settings.cancelChanges()
        confirmed = True
        ' close window after cancelling changes
        Me.Hide()
    End Sub

    Private Sub Form_Close(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only unconfirmed edits prompt. Yes applies them, No discards them, and Cancel sets
        ' e.Cancel so the form stays open with the edits still pending.
        If (confirmed = False And madeAChange = True) Then
            Dim dr As DialogResult
            dr = MessageBox.Show("Do you want to apply changes?", "Save Changes", MessageBoxButtons.YesNoCancel)

            If (dr = DialogResult.Yes) Then
                Settings.applyChanges()
            End If

            If (dr = DialogResult.No) Then
                Settings.cancelChanges()
            End If

            If (dr = DialogResult.Cancel) Then
                e.Cancel = True
            End If

        End If
    End Sub

#End Region

#Region "Profiles"

    ''' <summary>
    ''' Maps the shown display name back to an internalName by scanning the full profile list. If
    ''' two profiles share a display name, the last match is the one stored.
    ''' </summary>
    Private Sub cbProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbProfiles.SelectedIndexChanged
        Dim EnProfile As Encoder.mdlSettings.EncoderProfile
        If (loaded) Then
            For Each EnProfile In Encoder.mdlSettings.GetProfileList()
                If (EnProfile.DisplayName = cbProfiles.SelectedItem) Then
                    Settings.EncoderProfile = EnProfile.internalName
                    madeAChange = True
                End If
            Next
        End If
    End Sub
#End Region

#Region "Adult warnings"

    Private Sub adultWarnings_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles adultWarnings.CheckedChanged
        If (loaded) Then
            Settings.adultWarn = sender.checked
            madeAChange = True
        End If
    End Sub

#End Region

#Region "iTunes"

    Private Sub chkiTunes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkiTunes.CheckedChanged
        If (loaded) Then
            Settings.AddToItunes = Me.chkiTunes.Checked
            madeAChange = True
        End If
    End Sub

#End Region

#Region "Cache expire"

    Private Sub nudCacheExpire_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudCacheExpire.ValueChanged
        If (loaded) Then
            Settings.CacheExpireMinutes = Me.nudCacheExpire.Value
            madeAChange = True
        End If
    End Sub

#End Region

#Region "Plugins"
    Private Sub btnPlugins_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPlugins.Click
        Plugins.ShowDialog()
    End Sub
#End Region

#Region "Time for automating"

    ''' <summary>
    ''' Splits the stored 0 to 23 hour into a 1 to 12 value plus AM/PM. For example, 0 becomes 12
    ''' AM, 12 becomes 12 PM and 13 becomes 1 PM.
    ''' </summary>
    Private Sub LoadTime()
        Dim time As Integer = Settings.AutomateTime
        Dim isPM As Boolean = time >= 12

        If (isPM) Then
            Me.optPM.Checked = True
        Else
            Me.optAM.Checked = True
        End If

        time = time Mod 12

        If (time = 0) Then
            time = 12
        End If

        Me.automateTime.Value = time
    End Sub

    ''' <summary>
    ''' Inverse of LoadTime. 12 AM gives 12 Mod 12 = 0, 12 PM gives 0 + 12 = 12, and 1 PM gives 1 +
    ''' 12 = 13. The value is rebuilt from both controls on each call, so the handlers below may
    ''' call it repeatedly.
    ''' </summary>
    Private Sub SaveTime()
        Dim time As Integer = automateTime.Value
        time = time Mod 12

        If (Me.optPM.Checked = True) Then
            time += 12
        End If

        ' With a 1 to 12 input the result is already between 0 and 23; Mod 24 keeps it in that
        ' range for any other input.
        time = time Mod 24

        Settings.AutomateTime = time
        ' madeAChange is set here rather than in the three callers. They only call SaveTime after
        ' load, so the flag still reflects user edits only.
        madeAChange = True
    End Sub

    Private Sub automateTime_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles automateTime.ValueChanged
        If loaded Then SaveTime()
    End Sub

    Private Sub downloadTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles downloadTab.Click

    End Sub

    ''' <summary>
    ''' Switching between AM and PM raises CheckedChanged on both buttons, so SaveTime can run
    ''' twice; each run reads the current buttons and stores the result.
    ''' </summary>
    Private Sub optAM_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optAM.CheckedChanged
        If loaded Then SaveTime()
    End Sub

    Private Sub optPM_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optPM.CheckedChanged
        If loaded Then SaveTime()
    End Sub

#End Region

    Private Sub generalTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles generalTab.Click

    End Sub

#Region "VideosFolder :"

    Private Sub btnVideoFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVideoFolder.Click
        ' Any result other than Cancel takes the selected path. Setting Text raises
        ' txtVideosDefault_TextChanged, which stores the path in Settings.
        If Me.findFolder.ShowDialog() <> DialogResult.Cancel Then
            Me.txtVideosDefault.Text = findFolder.SelectedPath
        End If
    End Sub

    Private Sub txtVideosDefault_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtVideosDefault.TextChanged
        ' Runs on every text change, including each keystroke, so Settings.VideosFolder follows
        ' the box as it is edited.
        If loaded Then
            Settings.VideosFolder = Me.txtVideosDefault.Text
            madeAChange = True
        End If
    End Sub

    Private Sub outputTab_Click(ByVal sender As Object, ByVal e As EventArgs) Handles outputTab.Click

    End Sub

    Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefault.Click
        ' Goes through the same TextChanged path as a typed or browsed folder, so the default is
        ' stored and counted as an edit.
        Me.txtVideosDefault.Text = GetDefaultVideosFolder()
    End Sub


#End Region

#Region "PSP Compatibility"

    Private Sub chkPSPRename_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPSPRename.CheckedChanged

        If (loaded) Then
            Settings.PSPRename = chkPSPRename.Checked
            madeAChange = True
        End If

    End Sub

    Private Sub PSPNumberStart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PSPNumberStart.ValueChanged
        If (loaded) Then
            Settings.PSPRenameNumber = Me.PSPNumberStart.Value
            madeAChange = True
        End If
    End Sub

#End Region

    Private Sub btnWizard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnWizard.Click
        ' Close raises FormClosing first, so the apply-changes prompt can appear before the wizard
        ' is shown modally.
        Me.Close()
        Wizard.ShowDialog()
    End Sub

    ''' <summary>
    ''' An empty UpdateStatus means no update is running. Otherwise the status text is shown and
    ''' btnUpdate is disabled. tmrUpdates calls this method repeatedly to keep the label current.
    ''' </summary>
    Private Sub UpdateInformation()
        If UpdateStatus = "" Then
            Me.lblUpdateStatus.Text = "No updates in progress..."
            Me.btnUpdate.Enabled = True
        Else
            Me.lblUpdateStatus.Text = "Update Status : " & UpdateStatus
            Me.btnUpdate.Enabled = False
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpdate.Click

        ' if updates in progress, then block this

        If UpdateStatus <> "" Then
            ' While an update is already running, the click only refreshes the status label.
            UpdateInformation()
        Else
            Try
                Me.Cursor = Cursors.WaitCursor
                DownloadUpdates()
                ' An empty updater log after DownloadUpdates is taken to mean that nothing was
                ' downloaded.
                If GetUpdaterLog() = "" Then
                    MessageBox.Show("No updates are available currently." & vbNewLine & ProjectSettings.Settings.ProjectName & _
                                    " will automatically check for updates once a day when it is run.", "No Updates Available", _
                                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' show updates available MSG

                    Dim answer As DialogResult = MessageBox.Show("Updates were found, and downloaded! Updates require a restart to take effect, " & _
                                 "so would you like to restart now? If not, updates will be installed on the next restart.", _
                                 "Updates downloaded", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If answer = DialogResult.Yes Then
                        ' Runs only if the user agrees to restart: CheckUpdated is called first,
                        ' then CloseAllForms.
                        CheckUpdated()
                        CloseAllForms()
                    End If

                End If

            Catch ex As Exception
                MessageBox.Show("There was an error while attempting to get the updates." & vbNewLine & ex.ToString, _
                "Error checking for updates", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The Finally block restores the normal cursor even when DownloadUpdates or the
                ' dialogs throw.
                Me.Cursor = Cursors.Default

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same display-name-to-internalName scan as cbProfiles, but it writes EncoderDVDProfile.
    ''' </summary>
    Private Sub cbDVDProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbDVDProfiles.SelectedIndexChanged
        Dim EnProfile As Encoder.mdlSettings.EncoderProfile
        If (loaded) Then
            For Each EnProfile In Encoder.mdlSettings.GetProfileList()
                If (EnProfile.DisplayName = cbDVDProfiles.SelectedItem) Then
                    Settings.EncoderDVDProfile = EnProfile.internalName
                    madeAChange = True
                End If
            Next
        End If
    End Sub

    Private Sub chkWatchDefault_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkWatchDefault.CheckedChanged
        If (loaded) Then
            Settings.WatchInDefault = chkWatchDefault.Checked
            madeAChange = True
        End If
    End Sub

    Private Sub tmrUpdates_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdates.Tick
        UpdateInformation()
    End Sub

    Private Sub grpLicense_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles grpLicense.Enter

    End Sub

  
    ''' <summary>
    ''' Copies the same Settings.WashType value that lblKey shows after "Key: ".
    ''' </summary>
    Private Sub lblKey_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblKey.Click
        Clipboard.Clear()
        Clipboard.SetText(Settings.WashType)
    End Sub

    Private Sub lblLicense_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblLicense.Click
        Clipboard.Clear()
        ' Copies the raw Settings.DishType value, without the "Licensed to " prefix shown on the
        ' label.
        Clipboard.SetText(Settings.DishType)
    End Sub

    Private Sub lblMachId_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblMachId.Click
        Clipboard.Clear()
        ' Copies the same GetMachineID(False) value that Options_Load puts on this label.
        Clipboard.SetText(GetMachineID(False))
    End Sub
End Class
