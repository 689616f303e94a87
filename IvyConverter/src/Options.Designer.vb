<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tbAll = New System.Windows.Forms.TabControl
        Me.generalTab = New System.Windows.Forms.TabPage
        Me.btnPlugins = New System.Windows.Forms.Button
        Me.adultWarnings = New System.Windows.Forms.CheckBox
        Me.minimizeToSystray = New System.Windows.Forms.CheckBox
        Me.showInSystemtrayBox = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.defaultPluginBox = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.thumbLimitBox = New System.Windows.Forms.NumericUpDown
        Me.encoderLimitBox = New System.Windows.Forms.NumericUpDown
        Me.downloadLimitBox = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.downloadTab = New System.Windows.Forms.TabPage
        Me.optPM = New System.Windows.Forms.RadioButton
        Me.optAM = New System.Windows.Forms.RadioButton
        Me.automateTime = New System.Windows.Forms.NumericUpDown
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.nudCacheExpire = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.downloadBufferSizeBox = New System.Windows.Forms.NumericUpDown
        Me.downloadUpdateFrequencyBox = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.encodingTab = New System.Windows.Forms.TabPage
        Me.Label19 = New System.Windows.Forms.Label
        Me.cbDVDProfiles = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.cbProfiles = New System.Windows.Forms.ComboBox
        Me.outputTab = New System.Windows.Forms.TabPage
        Me.chkWatchDefault = New System.Windows.Forms.CheckBox
        Me.PSPNumberStart = New System.Windows.Forms.NumericUpDown
        Me.Label18 = New System.Windows.Forms.Label
        Me.chkPSPRename = New System.Windows.Forms.CheckBox
        Me.btnDefault = New System.Windows.Forms.Button
        Me.txtVideosDefault = New System.Windows.Forms.TextBox
        Me.lblVideoOut = New System.Windows.Forms.Label
        Me.btnVideoFolder = New System.Windows.Forms.Button
        Me.chkiTunes = New System.Windows.Forms.CheckBox
        Me.cacheTab = New System.Windows.Forms.TabPage
        Me.btnCleanCache = New System.Windows.Forms.Button
        Me.videoCacheSize = New System.Windows.Forms.NumericUpDown
        Me.pageCacheSize = New System.Windows.Forms.NumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.thumbCacheSize = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.debugTab = New System.Windows.Forms.TabPage
        Me.logDebugInfo = New System.Windows.Forms.CheckBox
        Me.deleteTempVideos = New System.Windows.Forms.CheckBox
        Me.aboutTab = New System.Windows.Forms.TabPage
        Me.grpLicense = New System.Windows.Forms.GroupBox
        Me.lblMachId = New System.Windows.Forms.Label
        Me.lblKey = New System.Windows.Forms.Label
        Me.lblLicense = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblUpdateStatus = New System.Windows.Forms.Label
        Me.lstVersions = New System.Windows.Forms.ListBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.btnWizard = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.findFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.tmrUpdates = New System.Windows.Forms.Timer(Me.components)
        Me.tbAll.SuspendLayout()
        Me.generalTab.SuspendLayout()
        CType(Me.thumbLimitBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.encoderLimitBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.downloadLimitBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.downloadTab.SuspendLayout()
        CType(Me.automateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCacheExpire, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.downloadBufferSizeBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.downloadUpdateFrequencyBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.encodingTab.SuspendLayout()
        Me.outputTab.SuspendLayout()
        CType(Me.PSPNumberStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cacheTab.SuspendLayout()
        CType(Me.videoCacheSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pageCacheSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.thumbCacheSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.debugTab.SuspendLayout()
        Me.aboutTab.SuspendLayout()
        Me.grpLicense.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbAll
        '
        Me.tbAll.Controls.Add(Me.generalTab)
        Me.tbAll.Controls.Add(Me.downloadTab)
        Me.tbAll.Controls.Add(Me.encodingTab)
        Me.tbAll.Controls.Add(Me.outputTab)
        Me.tbAll.Controls.Add(Me.cacheTab)
        Me.tbAll.Controls.Add(Me.debugTab)
        Me.tbAll.Controls.Add(Me.aboutTab)
        Me.tbAll.Location = New System.Drawing.Point(12, 12)
        Me.tbAll.Name = "tbAll"
        Me.tbAll.SelectedIndex = 0
        Me.tbAll.Size = New System.Drawing.Size(380, 368)
        Me.tbAll.TabIndex = 0
        '
        'generalTab
        '
        Me.generalTab.Controls.Add(Me.btnPlugins)
        Me.generalTab.Controls.Add(Me.adultWarnings)
        Me.generalTab.Controls.Add(Me.minimizeToSystray)
        Me.generalTab.Controls.Add(Me.showInSystemtrayBox)
        Me.generalTab.Controls.Add(Me.Label11)
        Me.generalTab.Controls.Add(Me.defaultPluginBox)
        Me.generalTab.Controls.Add(Me.Label10)
        Me.generalTab.Controls.Add(Me.Label9)
        Me.generalTab.Controls.Add(Me.Label4)
        Me.generalTab.Controls.Add(Me.thumbLimitBox)
        Me.generalTab.Controls.Add(Me.encoderLimitBox)
        Me.generalTab.Controls.Add(Me.downloadLimitBox)
        Me.generalTab.Controls.Add(Me.Label3)
        Me.generalTab.Controls.Add(Me.Label2)
        Me.generalTab.Controls.Add(Me.Label1)
        Me.generalTab.Location = New System.Drawing.Point(4, 22)
        Me.generalTab.Name = "generalTab"
        Me.generalTab.Size = New System.Drawing.Size(372, 342)
        Me.generalTab.TabIndex = 0
        Me.generalTab.Text = "General"
        Me.generalTab.UseVisualStyleBackColor = True
        '
        'btnPlugins
        '
        Me.btnPlugins.Location = New System.Drawing.Point(208, 213)
        Me.btnPlugins.Name = "btnPlugins"
        Me.btnPlugins.Size = New System.Drawing.Size(93, 21)
        Me.btnPlugins.TabIndex = 31
        Me.btnPlugins.Text = "Plugin Manager"
        Me.btnPlugins.UseVisualStyleBackColor = True
        '
        'adultWarnings
        '
        Me.adultWarnings.AutoSize = True
        Me.adultWarnings.Checked = True
        Me.adultWarnings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.adultWarnings.Location = New System.Drawing.Point(32, 313)
        Me.adultWarnings.Name = "adultWarnings"
        Me.adultWarnings.Size = New System.Drawing.Size(183, 17)
        Me.adultWarnings.TabIndex = 15
        Me.adultWarnings.Text = "Show Warnings for Adult Content"
        Me.adultWarnings.UseVisualStyleBackColor = True
        '
        'minimizeToSystray
        '
        Me.minimizeToSystray.AutoSize = True
        Me.minimizeToSystray.Location = New System.Drawing.Point(51, 289)
        Me.minimizeToSystray.Name = "minimizeToSystray"
        Me.minimizeToSystray.Size = New System.Drawing.Size(139, 17)
        Me.minimizeToSystray.TabIndex = 14
        Me.minimizeToSystray.Text = "Minimize to System Tray"
        Me.minimizeToSystray.UseVisualStyleBackColor = True
        '
        'showInSystemtrayBox
        '
        Me.showInSystemtrayBox.AutoSize = True
        Me.showInSystemtrayBox.Checked = True
        Me.showInSystemtrayBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.showInSystemtrayBox.Location = New System.Drawing.Point(32, 266)
        Me.showInSystemtrayBox.Name = "showInSystemtrayBox"
        Me.showInSystemtrayBox.Size = New System.Drawing.Size(183, 17)
        Me.showInSystemtrayBox.TabIndex = 13
        Me.showInSystemtrayBox.Text = "Show in System Tray when Open"
        Me.showInSystemtrayBox.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 240)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(44, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Display:"
        '
        'defaultPluginBox
        '
        Me.defaultPluginBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.defaultPluginBox.FormattingEnabled = True
        Me.defaultPluginBox.Location = New System.Drawing.Point(159, 186)
        Me.defaultPluginBox.Name = "defaultPluginBox"
        Me.defaultPluginBox.Size = New System.Drawing.Size(142, 21)
        Me.defaultPluginBox.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(19, 164)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Plugins:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(29, 189)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Default Plugin:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Limits:"
        '
        'thumbLimitBox
        '
        Me.thumbLimitBox.Location = New System.Drawing.Point(159, 120)
        Me.thumbLimitBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.thumbLimitBox.Name = "thumbLimitBox"
        Me.thumbLimitBox.Size = New System.Drawing.Size(114, 20)
        Me.thumbLimitBox.TabIndex = 5
        Me.thumbLimitBox.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'encoderLimitBox
        '
        Me.encoderLimitBox.Location = New System.Drawing.Point(159, 84)
        Me.encoderLimitBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.encoderLimitBox.Name = "encoderLimitBox"
        Me.encoderLimitBox.Size = New System.Drawing.Size(114, 20)
        Me.encoderLimitBox.TabIndex = 4
        Me.encoderLimitBox.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'downloadLimitBox
        '
        Me.downloadLimitBox.Location = New System.Drawing.Point(159, 48)
        Me.downloadLimitBox.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.downloadLimitBox.Name = "downloadLimitBox"
        Me.downloadLimitBox.Size = New System.Drawing.Size(114, 20)
        Me.downloadLimitBox.TabIndex = 3
        Me.downloadLimitBox.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 26)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Maximum Thumbnail" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " Downloads:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Maximum Encodes:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Maximum Downloads:"
        '
        'downloadTab
        '
        Me.downloadTab.Controls.Add(Me.optPM)
        Me.downloadTab.Controls.Add(Me.optAM)
        Me.downloadTab.Controls.Add(Me.automateTime)
        Me.downloadTab.Controls.Add(Me.Label16)
        Me.downloadTab.Controls.Add(Me.Label14)
        Me.downloadTab.Controls.Add(Me.nudCacheExpire)
        Me.downloadTab.Controls.Add(Me.Label6)
        Me.downloadTab.Controls.Add(Me.downloadBufferSizeBox)
        Me.downloadTab.Controls.Add(Me.downloadUpdateFrequencyBox)
        Me.downloadTab.Controls.Add(Me.Label5)
        Me.downloadTab.Location = New System.Drawing.Point(4, 22)
        Me.downloadTab.Name = "downloadTab"
        Me.downloadTab.Padding = New System.Windows.Forms.Padding(3)
        Me.downloadTab.Size = New System.Drawing.Size(372, 342)
        Me.downloadTab.TabIndex = 3
        Me.downloadTab.Text = "Downloading"
        Me.downloadTab.UseVisualStyleBackColor = True
        '
        'optPM
        '
        Me.optPM.AutoSize = True
        Me.optPM.Location = New System.Drawing.Point(298, 229)
        Me.optPM.Name = "optPM"
        Me.optPM.Size = New System.Drawing.Size(41, 17)
        Me.optPM.TabIndex = 9
        Me.optPM.Text = "PM"
        Me.optPM.UseVisualStyleBackColor = True
        '
        'optAM
        '
        Me.optAM.AutoSize = True
        Me.optAM.Checked = True
        Me.optAM.Location = New System.Drawing.Point(254, 229)
        Me.optAM.Name = "optAM"
        Me.optAM.Size = New System.Drawing.Size(41, 17)
        Me.optAM.TabIndex = 8
        Me.optAM.TabStop = True
        Me.optAM.Text = "AM"
        Me.optAM.UseVisualStyleBackColor = True
        '
        'automateTime
        '
        Me.automateTime.Location = New System.Drawing.Point(188, 226)
        Me.automateTime.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.automateTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.automateTime.Name = "automateTime"
        Me.automateTime.Size = New System.Drawing.Size(60, 20)
        Me.automateTime.TabIndex = 7
        Me.automateTime.ThousandsSeparator = True
        Me.automateTime.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(15, 228)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(108, 13)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "Time to run Automate"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(16, 172)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(135, 26)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Cache Expire Time minutes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(60 minutes recommended" & _
            ")"
        '
        'nudCacheExpire
        '
        Me.nudCacheExpire.Location = New System.Drawing.Point(188, 172)
        Me.nudCacheExpire.Maximum = New Decimal(New Integer() {65536, 0, 0, 0})
        Me.nudCacheExpire.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudCacheExpire.Name = "nudCacheExpire"
        Me.nudCacheExpire.Size = New System.Drawing.Size(139, 20)
        Me.nudCacheExpire.TabIndex = 4
        Me.nudCacheExpire.ThousandsSeparator = True
        Me.nudCacheExpire.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(110, 26)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Download buffer size" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(4096 recommended):"
        '
        'downloadBufferSizeBox
        '
        Me.downloadBufferSizeBox.Location = New System.Drawing.Point(187, 112)
        Me.downloadBufferSizeBox.Maximum = New Decimal(New Integer() {65536, 0, 0, 0})
        Me.downloadBufferSizeBox.Name = "downloadBufferSizeBox"
        Me.downloadBufferSizeBox.Size = New System.Drawing.Size(139, 20)
        Me.downloadBufferSizeBox.TabIndex = 2
        Me.downloadBufferSizeBox.Value = New Decimal(New Integer() {4096, 0, 0, 0})
        '
        'downloadUpdateFrequencyBox
        '
        Me.downloadUpdateFrequencyBox.Location = New System.Drawing.Point(187, 40)
        Me.downloadUpdateFrequencyBox.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.downloadUpdateFrequencyBox.Name = "downloadUpdateFrequencyBox"
        Me.downloadUpdateFrequencyBox.Size = New System.Drawing.Size(140, 20)
        Me.downloadUpdateFrequencyBox.TabIndex = 1
        Me.downloadUpdateFrequencyBox.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 34)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(147, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Download update Frequency:"
        '
        'encodingTab
        '
        Me.encodingTab.Controls.Add(Me.Label19)
        Me.encodingTab.Controls.Add(Me.cbDVDProfiles)
        Me.encodingTab.Controls.Add(Me.Label15)
        Me.encodingTab.Controls.Add(Me.cbProfiles)
        Me.encodingTab.Location = New System.Drawing.Point(4, 22)
        Me.encodingTab.Name = "encodingTab"
        Me.encodingTab.Padding = New System.Windows.Forms.Padding(3)
        Me.encodingTab.Size = New System.Drawing.Size(372, 342)
        Me.encodingTab.TabIndex = 2
        Me.encodingTab.Text = "Encoding"
        Me.encodingTab.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(25, 115)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 13)
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "DVD Profile :"
        '
        'cbDVDProfiles
        '
        Me.cbDVDProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDVDProfiles.FormattingEnabled = True
        Me.cbDVDProfiles.Location = New System.Drawing.Point(141, 112)
        Me.cbDVDProfiles.Name = "cbDVDProfiles"
        Me.cbDVDProfiles.Size = New System.Drawing.Size(213, 21)
        Me.cbDVDProfiles.TabIndex = 12
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(25, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(78, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Current profile :"
        '
        'cbProfiles
        '
        Me.cbProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProfiles.FormattingEnabled = True
        Me.cbProfiles.Location = New System.Drawing.Point(141, 41)
        Me.cbProfiles.Name = "cbProfiles"
        Me.cbProfiles.Size = New System.Drawing.Size(213, 21)
        Me.cbProfiles.TabIndex = 10
        '
        'outputTab
        '
        Me.outputTab.Controls.Add(Me.chkWatchDefault)
        Me.outputTab.Controls.Add(Me.PSPNumberStart)
        Me.outputTab.Controls.Add(Me.Label18)
        Me.outputTab.Controls.Add(Me.chkPSPRename)
        Me.outputTab.Controls.Add(Me.btnDefault)
        Me.outputTab.Controls.Add(Me.txtVideosDefault)
        Me.outputTab.Controls.Add(Me.lblVideoOut)
        Me.outputTab.Controls.Add(Me.btnVideoFolder)
        Me.outputTab.Controls.Add(Me.chkiTunes)
        Me.outputTab.Location = New System.Drawing.Point(4, 22)
        Me.outputTab.Name = "outputTab"
        Me.outputTab.Size = New System.Drawing.Size(372, 342)
        Me.outputTab.TabIndex = 4
        Me.outputTab.Text = "Output"
        Me.outputTab.UseVisualStyleBackColor = True
        '
        'chkWatchDefault
        '
        Me.chkWatchDefault.AutoSize = True
        Me.chkWatchDefault.Location = New System.Drawing.Point(20, 244)
        Me.chkWatchDefault.Name = "chkWatchDefault"
        Me.chkWatchDefault.Size = New System.Drawing.Size(185, 17)
        Me.chkWatchDefault.TabIndex = 8
        Me.chkWatchDefault.Text = "Watch in default external program"
        Me.chkWatchDefault.UseVisualStyleBackColor = True
        '
        'PSPNumberStart
        '
        Me.PSPNumberStart.Location = New System.Drawing.Point(215, 167)
        Me.PSPNumberStart.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.PSPNumberStart.Name = "PSPNumberStart"
        Me.PSPNumberStart.Size = New System.Drawing.Size(77, 20)
        Me.PSPNumberStart.TabIndex = 7
        Me.PSPNumberStart.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(91, 169)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(115, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Current Number Start : "
        '
        'chkPSPRename
        '
        Me.chkPSPRename.AutoSize = True
        Me.chkPSPRename.Location = New System.Drawing.Point(20, 144)
        Me.chkPSPRename.Name = "chkPSPRename"
        Me.chkPSPRename.Size = New System.Drawing.Size(186, 17)
        Me.chkPSPRename.TabIndex = 5
        Me.chkPSPRename.Text = "Rename files for PSP compatibility"
        Me.chkPSPRename.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(232, 72)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(59, 26)
        Me.btnDefault.TabIndex = 4
        Me.btnDefault.Text = "Default"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'txtVideosDefault
        '
        Me.txtVideosDefault.Location = New System.Drawing.Point(103, 46)
        Me.txtVideosDefault.Name = "txtVideosDefault"
        Me.txtVideosDefault.ReadOnly = True
        Me.txtVideosDefault.Size = New System.Drawing.Size(253, 20)
        Me.txtVideosDefault.TabIndex = 3
        '
        'lblVideoOut
        '
        Me.lblVideoOut.AutoSize = True
        Me.lblVideoOut.Location = New System.Drawing.Point(17, 49)
        Me.lblVideoOut.Name = "lblVideoOut"
        Me.lblVideoOut.Size = New System.Drawing.Size(80, 13)
        Me.lblVideoOut.TabIndex = 2
        Me.lblVideoOut.Text = "Videos Folder : "
        '
        'btnVideoFolder
        '
        Me.btnVideoFolder.Location = New System.Drawing.Point(297, 72)
        Me.btnVideoFolder.Name = "btnVideoFolder"
        Me.btnVideoFolder.Size = New System.Drawing.Size(59, 26)
        Me.btnVideoFolder.TabIndex = 1
        Me.btnVideoFolder.Text = "Browse"
        Me.btnVideoFolder.UseVisualStyleBackColor = True
        '
        'chkiTunes
        '
        Me.chkiTunes.AutoSize = True
        Me.chkiTunes.Location = New System.Drawing.Point(20, 203)
        Me.chkiTunes.Name = "chkiTunes"
        Me.chkiTunes.Size = New System.Drawing.Size(206, 17)
        Me.chkiTunes.TabIndex = 0
        Me.chkiTunes.Text = "Add to iTunes after encode completes"
        Me.chkiTunes.UseVisualStyleBackColor = True
        '
        'cacheTab
        '
        Me.cacheTab.Controls.Add(Me.btnCleanCache)
        Me.cacheTab.Controls.Add(Me.videoCacheSize)
        Me.cacheTab.Controls.Add(Me.pageCacheSize)
        Me.cacheTab.Controls.Add(Me.Label13)
        Me.cacheTab.Controls.Add(Me.Label12)
        Me.cacheTab.Controls.Add(Me.Label8)
        Me.cacheTab.Controls.Add(Me.thumbCacheSize)
        Me.cacheTab.Controls.Add(Me.Label7)
        Me.cacheTab.Location = New System.Drawing.Point(4, 22)
        Me.cacheTab.Name = "cacheTab"
        Me.cacheTab.Size = New System.Drawing.Size(372, 342)
        Me.cacheTab.TabIndex = 5
        Me.cacheTab.Text = "Cache"
        Me.cacheTab.UseVisualStyleBackColor = True
        '
        'btnCleanCache
        '
        Me.btnCleanCache.Location = New System.Drawing.Point(116, 185)
        Me.btnCleanCache.Name = "btnCleanCache"
        Me.btnCleanCache.Size = New System.Drawing.Size(146, 24)
        Me.btnCleanCache.TabIndex = 8
        Me.btnCleanCache.Text = "Clean Cache Now"
        Me.btnCleanCache.UseVisualStyleBackColor = True
        '
        'videoCacheSize
        '
        Me.videoCacheSize.Location = New System.Drawing.Point(225, 87)
        Me.videoCacheSize.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.videoCacheSize.Name = "videoCacheSize"
        Me.videoCacheSize.Size = New System.Drawing.Size(134, 20)
        Me.videoCacheSize.TabIndex = 6
        Me.videoCacheSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'pageCacheSize
        '
        Me.pageCacheSize.Location = New System.Drawing.Point(225, 57)
        Me.pageCacheSize.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.pageCacheSize.Name = "pageCacheSize"
        Me.pageCacheSize.Size = New System.Drawing.Size(134, 20)
        Me.pageCacheSize.TabIndex = 5
        Me.pageCacheSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 87)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(165, 13)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Max Video Error Cache Size (mb):"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(13, 57)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(138, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Max Page Cache Size (mb):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 154)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(315, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Cache is cleaned on program startup or when activated manually."
        '
        'thumbCacheSize
        '
        Me.thumbCacheSize.Location = New System.Drawing.Point(225, 28)
        Me.thumbCacheSize.Maximum = New Decimal(New Integer() {1024, 0, 0, 0})
        Me.thumbCacheSize.Name = "thumbCacheSize"
        Me.thumbCacheSize.Size = New System.Drawing.Size(134, 20)
        Me.thumbCacheSize.TabIndex = 1
        Me.thumbCacheSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(186, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Maximum Thumbnail Cache Size (mb):"
        '
        'debugTab
        '
        Me.debugTab.Controls.Add(Me.logDebugInfo)
        Me.debugTab.Controls.Add(Me.deleteTempVideos)
        Me.debugTab.Location = New System.Drawing.Point(4, 22)
        Me.debugTab.Name = "debugTab"
        Me.debugTab.Padding = New System.Windows.Forms.Padding(3)
        Me.debugTab.Size = New System.Drawing.Size(372, 342)
        Me.debugTab.TabIndex = 1
        Me.debugTab.Text = "Debug"
        Me.debugTab.UseVisualStyleBackColor = True
        '
        'logDebugInfo
        '
        Me.logDebugInfo.AutoSize = True
        Me.logDebugInfo.Checked = True
        Me.logDebugInfo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.logDebugInfo.Location = New System.Drawing.Point(17, 55)
        Me.logDebugInfo.Name = "logDebugInfo"
        Me.logDebugInfo.Size = New System.Drawing.Size(134, 17)
        Me.logDebugInfo.TabIndex = 2
        Me.logDebugInfo.Text = "Log Debug Information"
        Me.logDebugInfo.UseVisualStyleBackColor = True
        '
        'deleteTempVideos
        '
        Me.deleteTempVideos.AutoSize = True
        Me.deleteTempVideos.Location = New System.Drawing.Point(17, 24)
        Me.deleteTempVideos.Name = "deleteTempVideos"
        Me.deleteTempVideos.Size = New System.Drawing.Size(164, 17)
        Me.deleteTempVideos.TabIndex = 1
        Me.deleteTempVideos.Text = "Delete Temporary Video Files"
        Me.deleteTempVideos.UseVisualStyleBackColor = True
        '
        'aboutTab
        '
        Me.aboutTab.Controls.Add(Me.grpLicense)
        Me.aboutTab.Controls.Add(Me.GroupBox1)
        Me.aboutTab.Controls.Add(Me.Label17)
        Me.aboutTab.Location = New System.Drawing.Point(4, 22)
        Me.aboutTab.Name = "aboutTab"
        Me.aboutTab.Padding = New System.Windows.Forms.Padding(3)
        Me.aboutTab.Size = New System.Drawing.Size(372, 342)
        Me.aboutTab.TabIndex = 6
        Me.aboutTab.Text = "About"
        Me.aboutTab.UseVisualStyleBackColor = True
        '
        'grpLicense
        '
        Me.grpLicense.Controls.Add(Me.lblMachId)
        Me.grpLicense.Controls.Add(Me.lblKey)
        Me.grpLicense.Controls.Add(Me.lblLicense)
        Me.grpLicense.Location = New System.Drawing.Point(17, 69)
        Me.grpLicense.Name = "grpLicense"
        Me.grpLicense.Size = New System.Drawing.Size(341, 85)
        Me.grpLicense.TabIndex = 7
        Me.grpLicense.TabStop = False
        Me.grpLicense.Text = "License Information"
        '
        'lblMachId
        '
        Me.lblMachId.AutoSize = True
        Me.lblMachId.Location = New System.Drawing.Point(23, 45)
        Me.lblMachId.Name = "lblMachId"
        Me.lblMachId.Size = New System.Drawing.Size(80, 13)
        Me.lblMachId.TabIndex = 9
        Me.lblMachId.Text = "Licensed to ....."
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.Location = New System.Drawing.Point(23, 58)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(0, 13)
        Me.lblKey.TabIndex = 8
        Me.lblKey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLicense
        '
        Me.lblLicense.AutoSize = True
        Me.lblLicense.Location = New System.Drawing.Point(23, 27)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.Size = New System.Drawing.Size(80, 13)
        Me.lblLicense.TabIndex = 6
        Me.lblLicense.Text = "Licensed to ....."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblUpdateStatus)
        Me.GroupBox1.Controls.Add(Me.lstVersions)
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 175)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(341, 164)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Updates"
        '
        'lblUpdateStatus
        '
        Me.lblUpdateStatus.Location = New System.Drawing.Point(6, 131)
        Me.lblUpdateStatus.Name = "lblUpdateStatus"
        Me.lblUpdateStatus.Size = New System.Drawing.Size(198, 19)
        Me.lblUpdateStatus.TabIndex = 4
        Me.lblUpdateStatus.Text = "Label20"
        '
        'lstVersions
        '
        Me.lstVersions.FormattingEnabled = True
        Me.lstVersions.Location = New System.Drawing.Point(9, 25)
        Me.lstVersions.Name = "lstVersions"
        Me.lstVersions.Size = New System.Drawing.Size(320, 82)
        Me.lstVersions.TabIndex = 3
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(210, 125)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(125, 24)
        Me.btnUpdate.TabIndex = 2
        Me.btnUpdate.Text = "Check Updates"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(23, 31)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(323, 51)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "This program created and designed by Jordan Pike and Sam Hollis"
        '
        'btnWizard
        '
        Me.btnWizard.Location = New System.Drawing.Point(12, 382)
        Me.btnWizard.Name = "btnWizard"
        Me.btnWizard.Size = New System.Drawing.Size(139, 24)
        Me.btnWizard.TabIndex = 8
        Me.btnWizard.Text = "Re-run Wizard"
        Me.btnWizard.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(230, 382)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(78, 24)
        Me.btnApply.TabIndex = 1
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(314, 382)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tmrUpdates
        '
        Me.tmrUpdates.Enabled = True
        '
        'Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 409)
        Me.Controls.Add(Me.btnWizard)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tbAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.tbAll.ResumeLayout(False)
        Me.generalTab.ResumeLayout(False)
        Me.generalTab.PerformLayout()
        CType(Me.thumbLimitBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.encoderLimitBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.downloadLimitBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.downloadTab.ResumeLayout(False)
        Me.downloadTab.PerformLayout()
        CType(Me.automateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCacheExpire, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.downloadBufferSizeBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.downloadUpdateFrequencyBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.encodingTab.ResumeLayout(False)
        Me.encodingTab.PerformLayout()
        Me.outputTab.ResumeLayout(False)
        Me.outputTab.PerformLayout()
        CType(Me.PSPNumberStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cacheTab.ResumeLayout(False)
        Me.cacheTab.PerformLayout()
        CType(Me.videoCacheSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pageCacheSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.thumbCacheSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.debugTab.ResumeLayout(False)
        Me.debugTab.PerformLayout()
        Me.aboutTab.ResumeLayout(False)
        Me.grpLicense.ResumeLayout(False)
        Me.grpLicense.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbAll As System.Windows.Forms.TabControl
    Friend WithEvents generalTab As System.Windows.Forms.TabPage
    Friend WithEvents thumbLimitBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents encoderLimitBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents downloadLimitBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents debugTab As System.Windows.Forms.TabPage
    Friend WithEvents deleteTempVideos As System.Windows.Forms.CheckBox
    Friend WithEvents logDebugInfo As System.Windows.Forms.CheckBox
    Friend WithEvents downloadTab As System.Windows.Forms.TabPage
    Friend WithEvents downloadUpdateFrequencyBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents encodingTab As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents downloadBufferSizeBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents outputTab As System.Windows.Forms.TabPage
    Friend WithEvents cacheTab As System.Windows.Forms.TabPage
    Friend WithEvents thumbCacheSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents defaultPluginBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents showInSystemtrayBox As System.Windows.Forms.CheckBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents minimizeToSystray As System.Windows.Forms.CheckBox
    Friend WithEvents videoCacheSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents pageCacheSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnCleanCache As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cbProfiles As System.Windows.Forms.ComboBox
    Friend WithEvents adultWarnings As System.Windows.Forms.CheckBox
    Friend WithEvents chkiTunes As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nudCacheExpire As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents automateTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnPlugins As System.Windows.Forms.Button
    Friend WithEvents optPM As System.Windows.Forms.RadioButton
    Friend WithEvents optAM As System.Windows.Forms.RadioButton
    Friend WithEvents aboutTab As System.Windows.Forms.TabPage
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnVideoFolder As System.Windows.Forms.Button
    Friend WithEvents lblVideoOut As System.Windows.Forms.Label
    Friend WithEvents txtVideosDefault As System.Windows.Forms.TextBox
    Friend WithEvents findFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents chkPSPRename As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PSPNumberStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnWizard As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cbDVDProfiles As System.Windows.Forms.ComboBox
    Friend WithEvents chkWatchDefault As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lstVersions As System.Windows.Forms.ListBox
    Friend WithEvents lblUpdateStatus As System.Windows.Forms.Label
    Friend WithEvents tmrUpdates As System.Windows.Forms.Timer
    Friend WithEvents grpLicense As System.Windows.Forms.GroupBox
    Friend WithEvents lblMachId As System.Windows.Forms.Label
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents lblLicense As System.Windows.Forms.Label
End Class
