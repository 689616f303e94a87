' Runs a first-run setup wizard as a tabbed form: each tab is one step, and the Next and Back
' buttons move between tabs, checking the chosen videos folder before any tab change. Choices
' about output device, network speed, video folder and tray behaviour are written into
' ProjectSettings.Settings, either directly from list handlers or by MakeChanges when Finish is
' pressed, and then committed with applyChanges. After the form is shown, a background thread
' fetches the update file and marshals the list of new plugins back to the UI thread. Closing the
' form in any way goes through Wizard_FormClosing, which can ask whether the wizard should run
' again next time.
Imports System.Threading
Imports Encoder
Imports System.IO
Imports IvyConverter.Updates
Imports ProjectSettings

Public Class Wizard


    ''' <summary>
    ''' Close still raises FormClosing, which cancels pending changes again before applying.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ProjectSettings.Settings.cancelChanges()
        Me.Close()
    End Sub

    Private Sub Finish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finish.Click
    End Sub



    ''' <summary>
    ''' Pending edits are dropped first, so the following applyChanges commits only the FirstRun
    ''' answer. After Finish, FirstRun is already False, so the question is skipped on that path.
    ''' </summary>
    Private Sub Wizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ProjectSettings.Settings.cancelChanges()
        If ProjectSettings.Settings.FirstRun Then
            Dim r As DialogResult = MessageBox.Show("Do you want this wizard to start again next time you run the application?", "Run Wizard Later", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If r = Windows.Forms.DialogResult.Yes Then
                ProjectSettings.Settings.FirstRun = True
            Else
                ProjectSettings.Settings.FirstRun = False
            End If
        End If
        ProjectSettings.Settings.applyChanges()
    End Sub


    ''' <summary>
    ''' A missing or unreadable image is ignored and the picture box stays empty.
    ''' </summary>
    Private Sub LoadTrayImage()
        Try
            picTray.Image = Image.FromFile(Path.Combine(Application.StartupPath, "images\TrayIcon.png"))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Wizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = getAppIcon()
        lblWelcome.Text = Replace(lblWelcome.Text, "[[ProgramName]]", Settings.ProjectName, , , CompareMethod.Text)
        lblFinishLabel.Text = Replace(lblFinishLabel.Text, "[[ProgramName]]", Settings.ProjectName, , , CompareMethod.Text)
        lblPluginDescription.Text = Replace(lblPluginDescription.Text, "[[ProgramName]]", Settings.ProjectName, , , CompareMethod.Text)
        lblUpdateLabel.Text = Replace(lblUpdateLabel.Text, "[[ProgramName]]", Settings.ProjectName, , , CompareMethod.Text)
        lblCopyRight.Text = lblCopyRight.Text.Replace("[[ProgramName]]", Settings.ProjectName)
        InitValues()
        tbSteps.SelectedIndex = 0
        ' Setting SelectedIndex to the value it already has raises no change event, so the handler
        ' is called directly to set up the buttons and header for the first tab.
        tbSteps_SelectedIndexChanged(sender, Nothing)
        lstProfiles.SelectedIndex = 0
        ' The last entry is the "don't know" choice, so its network limits are applied until the
        ' user picks another.
        lstNetType.SelectedIndex = lstNetType.Items.Count - 1
        LoadTrayImage()
    End Sub
    Private Sub InitValues()
        txtVideosDefault.Text = GetDefaultVideosFolder()
    End Sub

    Private Sub tbSteps_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSteps.SelectedIndexChanged
        ' Finish is the tab page whose name marks the last step; on it the Next button becomes the
        ' Finish button.
        If (tbSteps.SelectedTab.Name = Finish.Name) Then
            btnNext.Text = "&Finish"
        Else
            btnNext.Text = "&Next"
        End If
        If (tbSteps.SelectedIndex = 0) Then
            btnBack.Enabled = False
        Else
            btnBack.Enabled = True
        End If
        lblTaskName.Text = tbSteps.SelectedTab.Text
        ' Each tab's Tag holds the subtitle shown under the step name.
        lblSub.Text = tbSteps.SelectedTab.Tag
    End Sub

    ''' <summary>
    ''' Copies the radio buttons and folder box into Settings; it is called only from the Finish
    ''' path, before applyChanges. Choosing no tray icon also turns off minimize-to-tray.
    ''' </summary>
    Private Sub MakeChanges()
        Settings.VideosFolder = txtVideosDefault.Text
        Settings.AddToItunes = optiTunesYes.Checked
        Settings.PSPRename = optPSPYes.Checked
        If optTrayNo.Checked Then
            Settings.showInSystray = False
            Settings.minimizeToSystray = False
        Else
            Settings.showInSystray = True
            If optTrayYesMinimizeYes.Checked Then
                Settings.minimizeToSystray = True
            Else
                Settings.minimizeToSystray = False
            End If
        End If
    End Sub

    Private Function CheckInputs() As Boolean
        ' Only the default folder is created automatically; a missing folder picked by the user is
        ' rejected with a warning and blocks the step change.
        If (Not Directory.Exists(txtVideosDefault.Text)) AndAlso (txtVideosDefault.Text = GetDefaultVideosFolder) Then
            Directory.CreateDirectory(txtVideosDefault.Text)
        End If

        If (Not Directory.Exists(txtVideosDefault.Text)) Then
            If (txtVideosDefault.Text = GetDefaultVideosFolder) Then
                Directory.CreateDirectory(txtVideosDefault.Text)
            End If
            MessageBox.Show("You have chosen a folder that does not exist! Please choose a folder that exists on the computer!", "Folder does not exist!", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        ' The label's visibility records whether any new plugin is checked; btnNext_Click reads it
        ' to decide whether to open the plugin update dialog.
        If (lstNew.CheckedItems.Count > 0) Then
            lblUpdateLabel.Visible = True
        Else
            lblUpdateLabel.Visible = False
        End If
        Return True

    End Function
    ''' <summary>
    ''' FirstRun is cleared before applyChanges so that the cleared value is saved along with the
    ''' wizard's other choices.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If CheckInputs() Then
            If (tbSteps.SelectedTab.Name = Finish.Name) Then
                Settings.FirstRun = False
                MakeChanges()
                Settings.applyChanges()
                If lblUpdateLabel.Visible Then
                    UpdatePlugins.ShowDialog()
                End If
                Me.Close()
            Else
                ' Moving the index raises tbSteps_Selecting, so the inputs are checked a second
                ' time before the tab changes.
                tbSteps.SelectedIndex += 1
            End If
        End If
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If (tbSteps.SelectedIndex > 0) Then
            tbSteps.SelectedIndex -= 1
        End If
    End Sub

    Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        txtVideosDefault.Text = GetDefaultVideosFolder()
    End Sub

    Private Sub Storage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Storage.Click

    End Sub

    Private Sub btnVideoFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVideoFolder.Click
        If findFolder.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtVideosDefault.Text = findFolder.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Validation runs on every tab change, including Back and direct tab clicks, so an invalid
    ''' folder keeps the user on the current step.
    ''' </summary>
    Private Sub tbSteps_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbSteps.Selecting
        If (Not CheckInputs()) Then
            e.Cancel = True
        End If
    End Sub
    'Profiles
    Private Sub lstProfiles_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstProfiles.MouseMove
        Dim description As String
        ' IndexFromPoint returns -1 when the pointer is not over an item, which falls to Case Else
        ' and clears the description.
        Select Case lstProfiles.IndexFromPoint(e.Location)
            Case 0
                description = "This will create videos that you can play on your video iPod."
            Case 1
                description = "This will create videos compatible with your Sony PSP, and automatically rename to the required file format."
            Case 2
                description = "This will create videos that you will be able to play on almost any computer, but these files will not play on your iPod or PSP!"
            Case Else
                description = ""
        End Select
        lblProfileContext.Text = description
    End Sub

    ''' <summary>
    ''' Matches case-insensitively on part of the display name and takes the first profile that
    ''' matches; if none matches, Settings.EncoderProfile keeps its old value.
    ''' </summary>
    Private Sub ChooseProfile(ByVal ProfileContains As String)
        For Each profile As EncoderProfile In GetProfileList()
            If profile.DisplayName.ToLower.Contains(ProfileContains.ToLower) Then
                Settings.EncoderProfile = profile.internalName
                Exit For
            End If
        Next
    End Sub

    Private Sub lstProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProfiles.SelectedIndexChanged

        ' The check on the item text is case-sensitive, and it also sets the iTunes and PSP radio
        ' buttons to match the device.
        If lstProfiles.SelectedItem.ToString.Contains("iPod") Then
            'we are playing files on ipods
            optiTunesYes.Checked = True
            optPSPNo.Checked = True
            ChooseProfile("iPod")
        ElseIf lstProfiles.SelectedItem.ToString.Contains("PSP") Then
            optPSPYes.Checked = True
            optiTunesNo.Checked = True
            ChooseProfile("PSP")
        Else
            optPSPNo.Checked = True
            optiTunesNo.Checked = True

            ChooseProfile("iPod")
        End If

    End Sub

    ''' <summary>
    ''' Times one download from a fixed web address. For example, 7200 ms falls between 5000 and
    ''' 10000 and selects index 1, slow broadband. If the download fails, the current selection is
    ''' kept.
    ''' </summary>
    Private Sub btnAutomaticGuess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAutomaticGuess.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim sTime As DateTime = Now
            Using client As New System.Net.WebClient
                client.DownloadData("http://video.google.com/videoranking")
            End Using
            Dim eTime As Long = Now.Subtract(sTime).TotalMilliseconds
            If (eTime < 5000) Then
                lstNetType.SelectedIndex = 0
            ElseIf (eTime < 10000) Then
                lstNetType.SelectedIndex = 1
            Else
                lstNetType.SelectedIndex = 2
            End If
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The selected list entry writes its limits straight into Settings as soon as it changes,
    ''' including when Wizard_Load sets the starting entry.
    ''' </summary>
    Private Sub lstNetType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNetType.SelectedIndexChanged
        '0 = fast broadband
        '1 = slow broadband
        '2 = dialup
        '3 = don't know
        Select Case lstNetType.SelectedIndex
            Case 0
                Settings.DownloadLimit = 3
                Settings.ThumbLimit = 10
                Settings.downloadUpdateFreq = 10
            Case 1
                Settings.DownloadLimit = 2
                Settings.ThumbLimit = 5
                Settings.downloadUpdateFreq = 10
            Case 2
                Settings.DownloadLimit = 1
                Settings.ThumbLimit = 3
                Settings.downloadUpdateFreq = 5
            Case 3
                Settings.DownloadLimit = 2
                Settings.ThumbLimit = 4
                Settings.downloadUpdateFreq = 5
        End Select
    End Sub

    ''' <summary>
    ''' Filled on the worker thread and read on the UI thread only through Invoke in
    ''' CheckForNewPlugins.
    ''' </summary>
    Public newPlugins As Collection
    Private Sub EnableNewPlugins()
        lstNew.Items.Clear()
        For Each comp As UpdateComponent In newPlugins
            ' The second argument sets each plugin's starting check state from the component's
            ' default.
            lstNew.Items.Add(comp.fullName, comp.defaultSelected)
        Next
        lstNew.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs on the thread started in Wizard_Shown. Errors while fetching or filtering are
    ''' swallowed, and Finally still shows whatever was collected.
    ''' </summary>
    Private Sub CheckForNewPlugins()
        ' Created first, so a failed fetch still leaves an empty list to show.
        newPlugins = New Collection
        Try
            Dim u As UpdateFile = GetUpdateFile()
            For Each comp As UpdateComponent In u.updateComponents
                If CheckNewPlugin(comp) Then
                    newPlugins.Add(comp)
                End If
            Next
        Catch ex As Exception
        Finally
            Try
                ' EnableNewPlugins touches controls, so Invoke runs it on the UI thread. If the
                ' form has already closed, Invoke throws and the error is ignored.
                Me.Invoke(New ThreadStart(AddressOf EnableNewPlugins))
            Catch ex2 As Exception

            End Try

        End Try
    End Sub
    ''' <summary>
    ''' Started on Shown rather than Load, so the form's handle exists before the worker thread
    ''' calls Invoke.
    ''' </summary>
    Private Sub Wizard_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim th As New Thread(AddressOf CheckForNewPlugins)
        th.Start()
    End Sub

    Private Sub Plugins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Plugins.Click

    End Sub
End Class
