<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Wizard))
        Me.tbSteps = New System.Windows.Forms.TabControl()
        Me.Welcome = New System.Windows.Forms.TabPage()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Device = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblProfileContext = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstProfiles = New System.Windows.Forms.ListBox()
        Me.Storage = New System.Windows.Forms.TabPage()
        Me.grpPSP = New System.Windows.Forms.GroupBox()
        Me.optPSPNo = New System.Windows.Forms.RadioButton()
        Me.optPSPYes = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.txtVideosDefault = New System.Windows.Forms.TextBox()
        Me.lblVideoOut = New System.Windows.Forms.Label()
        Me.btnVideoFolder = New System.Windows.Forms.Button()
        Me.grpiTunes = New System.Windows.Forms.GroupBox()
        Me.optiTunesNo = New System.Windows.Forms.RadioButton()
        Me.optiTunesYes = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Network = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.picTray = New System.Windows.Forms.PictureBox()
        Me.optTrayNo = New System.Windows.Forms.RadioButton()
        Me.optTrayYesMinimizeYes = New System.Windows.Forms.RadioButton()
        Me.optTrayYesMinimizeNo = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnAutomaticGuess = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lstNetType = New System.Windows.Forms.ListBox()
        Me.Plugins = New System.Windows.Forms.TabPage()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.lblPluginDescription = New System.Windows.Forms.Label()
        Me.lstNew = New System.Windows.Forms.CheckedListBox()
        Me.Finish = New System.Windows.Forms.TabPage()
        Me.lblUpdateLabel = New System.Windows.Forms.Label()
        Me.lblFinishLabel = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblTaskName = New System.Windows.Forms.Label()
        Me.findFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.tbSteps.SuspendLayout()
        Me.Welcome.SuspendLayout()
        Me.Device.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Storage.SuspendLayout()
        Me.grpPSP.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpiTunes.SuspendLayout()
        Me.Network.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.picTray, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Plugins.SuspendLayout()
        Me.Finish.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbSteps
        '
        Me.tbSteps.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tbSteps.Controls.Add(Me.Welcome)
        Me.tbSteps.Controls.Add(Me.Device)
        Me.tbSteps.Controls.Add(Me.Storage)
        Me.tbSteps.Controls.Add(Me.Network)
        Me.tbSteps.Controls.Add(Me.Plugins)
        Me.tbSteps.Controls.Add(Me.Finish)
        Me.tbSteps.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tbSteps.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbSteps.ItemSize = New System.Drawing.Size(10, 10)
        Me.tbSteps.Location = New System.Drawing.Point(12, 76)
        Me.tbSteps.Multiline = True
        Me.tbSteps.Name = "tbSteps"
        Me.tbSteps.SelectedIndex = 0
        Me.tbSteps.Size = New System.Drawing.Size(532, 293)
        Me.tbSteps.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbSteps.TabIndex = 0
        '
        'Welcome
        '
        Me.Welcome.BackColor = System.Drawing.SystemColors.Control
        Me.Welcome.Controls.Add(Me.lblWelcome)
        Me.Welcome.Controls.Add(Me.Label1)
        Me.Welcome.Location = New System.Drawing.Point(4, 14)
        Me.Welcome.Name = "Welcome"
        Me.Welcome.Padding = New System.Windows.Forms.Padding(3)
        Me.Welcome.Size = New System.Drawing.Size(524, 275)
        Me.Welcome.TabIndex = 0
        Me.Welcome.Tag = "This wizard will guide you through some basic options.."
        Me.Welcome.Text = "Welcome"
        Me.Welcome.UseVisualStyleBackColor = True
        '
        'lblWelcome
        '
        Me.lblWelcome.Location = New System.Drawing.Point(24, 26)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(473, 197)
        Me.lblWelcome.TabIndex = 1
        Me.lblWelcome.Text = resources.GetString("lblWelcome.Text")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 249)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please note that you may lose any existing settings."
        '
        'Device
        '
        Me.Device.Controls.Add(Me.Label4)
        Me.Device.Controls.Add(Me.GroupBox2)
        Me.Device.Location = New System.Drawing.Point(4, 14)
        Me.Device.Name = "Device"
        Me.Device.Size = New System.Drawing.Size(524, 275)
        Me.Device.TabIndex = 2
        Me.Device.Tag = "Choose what type of video file to create for your portable devices"
        Me.Device.Text = "Portable Devices"
        Me.Device.ToolTipText = "Choose the type of video file to create for any portable devices"
        Me.Device.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 249)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(379, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Please check the Options dialog for more advanced options on output file type."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblProfileContext)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lstProfiles)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 35)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(486, 131)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Choose type of device to create files for"
        '
        'lblProfileContext
        '
        Me.lblProfileContext.Location = New System.Drawing.Point(177, 62)
        Me.lblProfileContext.Name = "lblProfileContext"
        Me.lblProfileContext.Size = New System.Drawing.Size(303, 50)
        Me.lblProfileContext.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(177, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(275, 32)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Files created for the iPod will also be playable on the PSP."
        '
        'lstProfiles
        '
        Me.lstProfiles.FormattingEnabled = True
        Me.lstProfiles.Items.AddRange(New Object() {"iPod Video", "Sony PSP", "Desktop"})
        Me.lstProfiles.Location = New System.Drawing.Point(16, 30)
        Me.lstProfiles.Name = "lstProfiles"
        Me.lstProfiles.Size = New System.Drawing.Size(136, 82)
        Me.lstProfiles.TabIndex = 0
        '
        'Storage
        '
        Me.Storage.Controls.Add(Me.grpPSP)
        Me.Storage.Controls.Add(Me.GroupBox1)
        Me.Storage.Controls.Add(Me.grpiTunes)
        Me.Storage.Location = New System.Drawing.Point(4, 14)
        Me.Storage.Name = "Storage"
        Me.Storage.Padding = New System.Windows.Forms.Padding(3)
        Me.Storage.Size = New System.Drawing.Size(524, 275)
        Me.Storage.TabIndex = 1
        Me.Storage.Tag = "Choose where your videos should be downloaded to"
        Me.Storage.Text = "Videos Output"
        Me.Storage.ToolTipText = "Choose where the videos created should be stored"
        Me.Storage.UseVisualStyleBackColor = True
        '
        'grpPSP
        '
        Me.grpPSP.Controls.Add(Me.optPSPNo)
        Me.grpPSP.Controls.Add(Me.optPSPYes)
        Me.grpPSP.Controls.Add(Me.Label2)
        Me.grpPSP.Location = New System.Drawing.Point(16, 176)
        Me.grpPSP.Name = "grpPSP"
        Me.grpPSP.Size = New System.Drawing.Size(485, 75)
        Me.grpPSP.TabIndex = 17
        Me.grpPSP.TabStop = False
        Me.grpPSP.Text = "Rename files for PSP"
        '
        'optPSPNo
        '
        Me.optPSPNo.AutoSize = True
        Me.optPSPNo.Checked = True
        Me.optPSPNo.Location = New System.Drawing.Point(18, 44)
        Me.optPSPNo.Name = "optPSPNo"
        Me.optPSPNo.Size = New System.Drawing.Size(39, 17)
        Me.optPSPNo.TabIndex = 14
        Me.optPSPNo.TabStop = True
        Me.optPSPNo.Text = "No"
        Me.optPSPNo.UseVisualStyleBackColor = True
        '
        'optPSPYes
        '
        Me.optPSPYes.AutoSize = True
        Me.optPSPYes.Location = New System.Drawing.Point(18, 28)
        Me.optPSPYes.Name = "optPSPYes"
        Me.optPSPYes.Size = New System.Drawing.Size(43, 17)
        Me.optPSPYes.TabIndex = 13
        Me.optPSPYes.Text = "Yes"
        Me.optPSPYes.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(121, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(321, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Files can be renamed to the PSP compatible file naming structures."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnDefault)
        Me.GroupBox1.Controls.Add(Me.txtVideosDefault)
        Me.GroupBox1.Controls.Add(Me.lblVideoOut)
        Me.GroupBox1.Controls.Add(Me.btnVideoFolder)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(485, 88)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Choose location for videos"
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(324, 48)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(59, 26)
        Me.btnDefault.TabIndex = 14
        Me.btnDefault.Text = "Default"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'txtVideosDefault
        '
        Me.txtVideosDefault.Location = New System.Drawing.Point(101, 22)
        Me.txtVideosDefault.Name = "txtVideosDefault"
        Me.txtVideosDefault.Size = New System.Drawing.Size(347, 20)
        Me.txtVideosDefault.TabIndex = 13
        '
        'lblVideoOut
        '
        Me.lblVideoOut.AutoSize = True
        Me.lblVideoOut.Location = New System.Drawing.Point(15, 25)
        Me.lblVideoOut.Name = "lblVideoOut"
        Me.lblVideoOut.Size = New System.Drawing.Size(80, 13)
        Me.lblVideoOut.TabIndex = 12
        Me.lblVideoOut.Text = "Videos Folder : "
        '
        'btnVideoFolder
        '
        Me.btnVideoFolder.Location = New System.Drawing.Point(389, 48)
        Me.btnVideoFolder.Name = "btnVideoFolder"
        Me.btnVideoFolder.Size = New System.Drawing.Size(59, 26)
        Me.btnVideoFolder.TabIndex = 11
        Me.btnVideoFolder.Text = "Browse"
        Me.btnVideoFolder.UseVisualStyleBackColor = True
        '
        'grpiTunes
        '
        Me.grpiTunes.Controls.Add(Me.optiTunesNo)
        Me.grpiTunes.Controls.Add(Me.optiTunesYes)
        Me.grpiTunes.Controls.Add(Me.Label5)
        Me.grpiTunes.Location = New System.Drawing.Point(16, 106)
        Me.grpiTunes.Name = "grpiTunes"
        Me.grpiTunes.Size = New System.Drawing.Size(485, 58)
        Me.grpiTunes.TabIndex = 15
        Me.grpiTunes.TabStop = False
        Me.grpiTunes.Text = "Add to iTunes automatically"
        '
        'optiTunesNo
        '
        Me.optiTunesNo.AutoSize = True
        Me.optiTunesNo.Location = New System.Drawing.Point(18, 34)
        Me.optiTunesNo.Name = "optiTunesNo"
        Me.optiTunesNo.Size = New System.Drawing.Size(39, 17)
        Me.optiTunesNo.TabIndex = 14
        Me.optiTunesNo.Text = "No"
        Me.optiTunesNo.UseVisualStyleBackColor = True
        '
        'optiTunesYes
        '
        Me.optiTunesYes.AutoSize = True
        Me.optiTunesYes.Checked = True
        Me.optiTunesYes.Location = New System.Drawing.Point(18, 18)
        Me.optiTunesYes.Name = "optiTunesYes"
        Me.optiTunesYes.Size = New System.Drawing.Size(43, 17)
        Me.optiTunesYes.TabIndex = 13
        Me.optiTunesYes.TabStop = True
        Me.optiTunesYes.Text = "Yes"
        Me.optiTunesYes.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(118, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(358, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "iTunes will be started if it is not running when a video is about to be added."
        '
        'Network
        '
        Me.Network.Controls.Add(Me.GroupBox4)
        Me.Network.Controls.Add(Me.GroupBox3)
        Me.Network.Location = New System.Drawing.Point(4, 14)
        Me.Network.Name = "Network"
        Me.Network.Size = New System.Drawing.Size(524, 275)
        Me.Network.TabIndex = 4
        Me.Network.Tag = "Choose your internet connection type, and system tray options"
        Me.Network.Text = "Internet and Other Options"
        Me.Network.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.picTray)
        Me.GroupBox4.Controls.Add(Me.optTrayNo)
        Me.GroupBox4.Controls.Add(Me.optTrayYesMinimizeYes)
        Me.GroupBox4.Controls.Add(Me.optTrayYesMinimizeNo)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 165)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(486, 98)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Choose system tray options"
        '
        'picTray
        '
        Me.picTray.Location = New System.Drawing.Point(282, 15)
        Me.picTray.Name = "picTray"
        Me.picTray.Size = New System.Drawing.Size(189, 77)
        Me.picTray.TabIndex = 3
        Me.picTray.TabStop = False
        '
        'optTrayNo
        '
        Me.optTrayNo.AutoSize = True
        Me.optTrayNo.Location = New System.Drawing.Point(26, 71)
        Me.optTrayNo.Name = "optTrayNo"
        Me.optTrayNo.Size = New System.Drawing.Size(169, 17)
        Me.optTrayNo.TabIndex = 2
        Me.optTrayNo.TabStop = True
        Me.optTrayNo.Text = "Don't show in system tray at all"
        Me.optTrayNo.UseVisualStyleBackColor = True
        '
        'optTrayYesMinimizeYes
        '
        Me.optTrayYesMinimizeYes.AutoSize = True
        Me.optTrayYesMinimizeYes.Location = New System.Drawing.Point(26, 48)
        Me.optTrayYesMinimizeYes.Name = "optTrayYesMinimizeYes"
        Me.optTrayYesMinimizeYes.Size = New System.Drawing.Size(218, 17)
        Me.optTrayYesMinimizeYes.TabIndex = 1
        Me.optTrayYesMinimizeYes.TabStop = True
        Me.optTrayYesMinimizeYes.Text = "Show in system tray AND minimize to tray"
        Me.optTrayYesMinimizeYes.UseVisualStyleBackColor = True
        '
        'optTrayYesMinimizeNo
        '
        Me.optTrayYesMinimizeNo.AutoSize = True
        Me.optTrayYesMinimizeNo.Checked = True
        Me.optTrayYesMinimizeNo.Location = New System.Drawing.Point(26, 25)
        Me.optTrayYesMinimizeNo.Name = "optTrayYesMinimizeNo"
        Me.optTrayYesMinimizeNo.Size = New System.Drawing.Size(224, 17)
        Me.optTrayYesMinimizeNo.TabIndex = 0
        Me.optTrayYesMinimizeNo.TabStop = True
        Me.optTrayYesMinimizeNo.Text = "Show in system tray but don't minimize to it"
        Me.optTrayYesMinimizeNo.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnAutomaticGuess)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.lstNetType)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 13)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(486, 146)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Choose the type of internet connection you have"
        '
        'btnAutomaticGuess
        '
        Me.btnAutomaticGuess.Location = New System.Drawing.Point(267, 93)
        Me.btnAutomaticGuess.Name = "btnAutomaticGuess"
        Me.btnAutomaticGuess.Size = New System.Drawing.Size(150, 22)
        Me.btnAutomaticGuess.TabIndex = 2
        Me.btnAutomaticGuess.Text = "Automatically Determine"
        Me.btnAutomaticGuess.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(496, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "This settings will help determine how many downloads should be allowed at once"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(177, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(294, 82)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Cable and ADSL2+ are considered fast, while ADSL is considered average." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Choosing Automatically Det" & _
            "ermine will run some tests and automatically choose a value from the list."
        '
        'lstNetType
        '
        Me.lstNetType.FormattingEnabled = True
        Me.lstNetType.Items.AddRange(New Object() {"Fast Broadband", "Average Broadband", "Dial up", "Don't Know"})
        Me.lstNetType.Location = New System.Drawing.Point(16, 30)
        Me.lstNetType.Name = "lstNetType"
        Me.lstNetType.Size = New System.Drawing.Size(136, 82)
        Me.lstNetType.TabIndex = 0
        '
        'Plugins
        '
        Me.Plugins.Controls.Add(Me.lblCopyRight)
        Me.Plugins.Controls.Add(Me.lblPluginDescription)
        Me.Plugins.Controls.Add(Me.lstNew)
        Me.Plugins.Location = New System.Drawing.Point(4, 14)
        Me.Plugins.Name = "Plugins"
        Me.Plugins.Size = New System.Drawing.Size(524, 275)
        Me.Plugins.TabIndex = 5
        Me.Plugins.Tag = "Choose which plugins you would like to install"
        Me.Plugins.Text = "Plugins"
        Me.Plugins.UseVisualStyleBackColor = True
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Location = New System.Drawing.Point(80, 232)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(372, 32)
        Me.lblCopyRight.TabIndex = 3
        Me.lblCopyRight.Text = "Please note that plugins are not officially part of [[ProgramName]]. Only plugins " & _
            "you select will be installed."
        '
        'lblPluginDescription
        '
        Me.lblPluginDescription.Location = New System.Drawing.Point(320, 47)
        Me.lblPluginDescription.Name = "lblPluginDescription"
        Me.lblPluginDescription.Size = New System.Drawing.Size(189, 134)
        Me.lblPluginDescription.TabIndex = 1
        Me.lblPluginDescription.Tag = ""
        Me.lblPluginDescription.Text = "Plugins allow [[ProgramName]] to download videos from different sources on the in" & _
            "ternet." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Installing plugins will give" & _
            " you quick access to any videos you would like from within [[ProgramName]]."
        '
        'lstNew
        '
        Me.lstNew.Enabled = False
        Me.lstNew.FormattingEnabled = True
        Me.lstNew.Items.AddRange(New Object() {"Loading.. please wait"})
        Me.lstNew.Location = New System.Drawing.Point(16, 22)
        Me.lstNew.Name = "lstNew"
        Me.lstNew.Size = New System.Drawing.Size(288, 184)
        Me.lstNew.TabIndex = 0
        '
        'Finish
        '
        Me.Finish.Controls.Add(Me.lblUpdateLabel)
        Me.Finish.Controls.Add(Me.lblFinishLabel)
        Me.Finish.Location = New System.Drawing.Point(4, 14)
        Me.Finish.Name = "Finish"
        Me.Finish.Size = New System.Drawing.Size(524, 275)
        Me.Finish.TabIndex = 3
        Me.Finish.Tag = "Wizard complete!"
        Me.Finish.Text = "Finish"
        Me.Finish.ToolTipText = "Wizard complete!"
        Me.Finish.UseVisualStyleBackColor = True
        '
        'lblUpdateLabel
        '
        Me.lblUpdateLabel.Location = New System.Drawing.Point(13, 13)
        Me.lblUpdateLabel.Name = "lblUpdateLabel"
        Me.lblUpdateLabel.Size = New System.Drawing.Size(486, 197)
        Me.lblUpdateLabel.TabIndex = 1
        Me.lblUpdateLabel.Text = resources.GetString("lblUpdateLabel.Text")
        '
        'lblFinishLabel
        '
        Me.lblFinishLabel.Location = New System.Drawing.Point(13, 13)
        Me.lblFinishLabel.Name = "lblFinishLabel"
        Me.lblFinishLabel.Size = New System.Drawing.Size(486, 197)
        Me.lblFinishLabel.TabIndex = 0
        Me.lblFinishLabel.Text = resources.GetString("lblFinishLabel.Text")
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(373, 375)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 25)
        Me.btnNext.TabIndex = 1
        Me.btnNext.Text = "&Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(293, 375)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(80, 25)
        Me.btnBack.TabIndex = 2
        Me.btnBack.Text = "&Back"
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(464, 375)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.lblSub)
        Me.Panel1.Controls.Add(Me.lblTaskName)
        Me.Panel1.Location = New System.Drawing.Point(-18, -14)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(565, 75)
        Me.Panel1.TabIndex = 4
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.Location = New System.Drawing.Point(47, 43)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(39, 13)
        Me.lblSub.TabIndex = 1
        Me.lblSub.Text = "Label1"
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskName.Location = New System.Drawing.Point(31, 23)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(55, 16)
        Me.lblTaskName.TabIndex = 0
        Me.lblTaskName.Text = "Label1"
        '
        'Wizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 401)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.tbSteps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Initial Setup Wizard"
        Me.tbSteps.ResumeLayout(False)
        Me.Welcome.ResumeLayout(False)
        Me.Welcome.PerformLayout()
        Me.Device.ResumeLayout(False)
        Me.Device.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Storage.ResumeLayout(False)
        Me.grpPSP.ResumeLayout(False)
        Me.grpPSP.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpiTunes.ResumeLayout(False)
        Me.grpiTunes.PerformLayout()
        Me.Network.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.picTray, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.Plugins.ResumeLayout(False)
        Me.Finish.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbSteps As System.Windows.Forms.TabControl
    Friend WithEvents Welcome As System.Windows.Forms.TabPage
    Friend WithEvents Storage As System.Windows.Forms.TabPage
    Friend WithEvents Device As System.Windows.Forms.TabPage
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Finish As System.Windows.Forms.TabPage
    Friend WithEvents lblFinishLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents findFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents grpiTunes As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents txtVideosDefault As System.Windows.Forms.TextBox
    Friend WithEvents lblVideoOut As System.Windows.Forms.Label
    Friend WithEvents btnVideoFolder As System.Windows.Forms.Button
    Friend WithEvents optiTunesYes As System.Windows.Forms.RadioButton
    Friend WithEvents optiTunesNo As System.Windows.Forms.RadioButton
    Friend WithEvents grpPSP As System.Windows.Forms.GroupBox
    Friend WithEvents optPSPNo As System.Windows.Forms.RadioButton
    Friend WithEvents optPSPYes As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lstProfiles As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Network As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lstNetType As System.Windows.Forms.ListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnAutomaticGuess As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optTrayYesMinimizeNo As System.Windows.Forms.RadioButton
    Friend WithEvents optTrayNo As System.Windows.Forms.RadioButton
    Friend WithEvents optTrayYesMinimizeYes As System.Windows.Forms.RadioButton
    Friend WithEvents picTray As System.Windows.Forms.PictureBox
    Friend WithEvents lblProfileContext As System.Windows.Forms.Label
    Friend WithEvents Plugins As System.Windows.Forms.TabPage
    Friend WithEvents lstNew As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblPluginDescription As System.Windows.Forms.Label
    Friend WithEvents lblUpdateLabel As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label

End Class
