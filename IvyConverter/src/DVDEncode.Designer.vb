<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DVDEncode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DVDEncode))
        Me.titleSelect = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.driveList = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.dvdname = New System.Windows.Forms.TextBox
        Me.goEncode = New System.Windows.Forms.Button
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.encoderProf = New System.Windows.Forms.ComboBox
        Me.noDVDLbl = New System.Windows.Forms.Label
        Me.pnlPreview = New System.Windows.Forms.Panel
        Me.volumeDown = New IvyConverter.SimpleButton
        Me.volumeUp = New IvyConverter.SimpleButton
        Me.btnPause = New IvyConverter.SimpleButton
        Me.btnSkipLeft = New IvyConverter.SimpleButton
        Me.btnSkipRight = New IvyConverter.SimpleButton
        Me.btnPlay = New IvyConverter.SimpleButton
        Me.btnBack = New IvyConverter.SimpleButton
        Me.dvdPreview = New System.Windows.Forms.PictureBox
        Me.tp = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.loadingLbl = New System.Windows.Forms.Label
        Me.loadingBG = New System.Windows.Forms.PictureBox
        Me.chkEncodeTest = New System.Windows.Forms.CheckBox
        Me.audioList = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.dvdTitleAutoDetect = New System.Windows.Forms.Button
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPreview.SuspendLayout()
        CType(Me.dvdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.loadingBG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'titleSelect
        '
        Me.titleSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.titleSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.titleSelect.FormattingEnabled = True
        Me.titleSelect.Location = New System.Drawing.Point(179, 118)
        Me.titleSelect.Name = "titleSelect"
        Me.titleSelect.Size = New System.Drawing.Size(151, 21)
        Me.titleSelect.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(161, 99)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "DVD Title Start:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(160, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "DVD Source Drive"
        '
        'driveList
        '
        Me.driveList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.driveList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.driveList.FormattingEnabled = True
        Me.driveList.Location = New System.Drawing.Point(178, 75)
        Me.driveList.Name = "driveList"
        Me.driveList.Size = New System.Drawing.Size(240, 21)
        Me.driveList.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(162, 11)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "DVD Name:"
        '
        'dvdname
        '
        Me.dvdname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dvdname.Location = New System.Drawing.Point(179, 30)
        Me.dvdname.MaxLength = 60
        Me.dvdname.Name = "dvdname"
        Me.dvdname.Size = New System.Drawing.Size(239, 20)
        Me.dvdname.TabIndex = 6
        '
        'goEncode
        '
        Me.goEncode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.goEncode.Location = New System.Drawing.Point(277, 250)
        Me.goEncode.Name = "goEncode"
        Me.goEncode.Size = New System.Drawing.Size(141, 28)
        Me.goEncode.TabIndex = 9
        Me.goEncode.Text = "Encode DVD"
        Me.goEncode.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(10, 10)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(114, 113)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(162, 182)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Encoder Profile:"
        '
        'encoderProf
        '
        Me.encoderProf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.encoderProf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.encoderProf.FormattingEnabled = True
        Me.encoderProf.Location = New System.Drawing.Point(179, 198)
        Me.encoderProf.Name = "encoderProf"
        Me.encoderProf.Size = New System.Drawing.Size(240, 21)
        Me.encoderProf.TabIndex = 13
        '
        'noDVDLbl
        '
        Me.noDVDLbl.ForeColor = System.Drawing.Color.Red
        Me.noDVDLbl.Location = New System.Drawing.Point(11, 187)
        Me.noDVDLbl.Name = "noDVDLbl"
        Me.noDVDLbl.Size = New System.Drawing.Size(132, 32)
        Me.noDVDLbl.TabIndex = 14
        Me.noDVDLbl.Text = "No DVD Found in the specified Drive"
        Me.noDVDLbl.Visible = False
        '
        'pnlPreview
        '
        Me.pnlPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreview.BackColor = System.Drawing.Color.Black
        Me.pnlPreview.Controls.Add(Me.volumeDown)
        Me.pnlPreview.Controls.Add(Me.volumeUp)
        Me.pnlPreview.Controls.Add(Me.btnPause)
        Me.pnlPreview.Controls.Add(Me.btnSkipLeft)
        Me.pnlPreview.Controls.Add(Me.btnSkipRight)
        Me.pnlPreview.Controls.Add(Me.btnPlay)
        Me.pnlPreview.Controls.Add(Me.btnBack)
        Me.pnlPreview.Controls.Add(Me.dvdPreview)
        Me.pnlPreview.Location = New System.Drawing.Point(10, 291)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(408, 266)
        Me.pnlPreview.TabIndex = 15
        '
        'volumeDown
        '
        Me.volumeDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.volumeDown.BackColor = System.Drawing.Color.Black
        Me.volumeDown.imageName = "volumeDown"
        Me.volumeDown.Location = New System.Drawing.Point(283, 241)
        Me.volumeDown.Name = "volumeDown"
        Me.volumeDown.Size = New System.Drawing.Size(20, 15)
        Me.volumeDown.TabIndex = 31
        '
        'volumeUp
        '
        Me.volumeUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.volumeUp.BackColor = System.Drawing.Color.Black
        Me.volumeUp.imageName = "volumeUp"
        Me.volumeUp.Location = New System.Drawing.Point(283, 221)
        Me.volumeUp.Name = "volumeUp"
        Me.volumeUp.Size = New System.Drawing.Size(20, 15)
        Me.volumeUp.TabIndex = 30
        '
        'btnPause
        '
        Me.btnPause.AllowDrop = True
        Me.btnPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPause.AutoSize = True
        Me.btnPause.BackColor = System.Drawing.Color.Black
        Me.btnPause.imageName = "pause"
        Me.btnPause.Location = New System.Drawing.Point(196, 221)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(36, 36)
        Me.btnPause.TabIndex = 26
        Me.btnPause.Visible = False
        '
        'btnSkipLeft
        '
        Me.btnSkipLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSkipLeft.AutoSize = True
        Me.btnSkipLeft.BackColor = System.Drawing.Color.Black
        Me.btnSkipLeft.imageName = "skipLeft"
        Me.btnSkipLeft.Location = New System.Drawing.Point(120, 226)
        Me.btnSkipLeft.Name = "btnSkipLeft"
        Me.btnSkipLeft.Size = New System.Drawing.Size(29, 28)
        Me.btnSkipLeft.TabIndex = 29
        '
        'btnSkipRight
        '
        Me.btnSkipRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSkipRight.AutoSize = True
        Me.btnSkipRight.BackColor = System.Drawing.Color.Black
        Me.btnSkipRight.imageName = "skipRight"
        Me.btnSkipRight.Location = New System.Drawing.Point(239, 226)
        Me.btnSkipRight.Name = "btnSkipRight"
        Me.btnSkipRight.Size = New System.Drawing.Size(29, 28)
        Me.btnSkipRight.TabIndex = 28
        '
        'btnPlay
        '
        Me.btnPlay.AllowDrop = True
        Me.btnPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPlay.BackColor = System.Drawing.Color.Black
        Me.btnPlay.imageName = "play"
        Me.btnPlay.Location = New System.Drawing.Point(196, 221)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(36, 36)
        Me.btnPlay.TabIndex = 27
        '
        'btnBack
        '
        Me.btnBack.AllowDrop = True
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBack.AutoSize = True
        Me.btnBack.BackColor = System.Drawing.Color.Black
        Me.btnBack.imageName = "back"
        Me.btnBack.Location = New System.Drawing.Point(154, 221)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(36, 36)
        Me.btnBack.TabIndex = 25
        '
        'dvdPreview
        '
        Me.dvdPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dvdPreview.Location = New System.Drawing.Point(0, 0)
        Me.dvdPreview.Name = "dvdPreview"
        Me.dvdPreview.Size = New System.Drawing.Size(408, 210)
        Me.dvdPreview.TabIndex = 24
        Me.dvdPreview.TabStop = False
        '
        'tp
        '
        Me.tp.AutoSize = True
        Me.tp.Location = New System.Drawing.Point(7, 265)
        Me.tp.Name = "tp"
        Me.tp.Size = New System.Drawing.Size(71, 13)
        Me.tp.TabIndex = 24
        Me.tp.Text = "Title Preview:"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(132, 58)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Warning: DVD Encoding can take several hours. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You cannot pause it once it has started."
        '
        'loadingLbl
        '
        Me.loadingLbl.AutoSize = True
        Me.loadingLbl.BackColor = System.Drawing.Color.White
        Me.loadingLbl.ForeColor = System.Drawing.Color.Black
        Me.loadingLbl.Location = New System.Drawing.Point(141, 184)
        Me.loadingLbl.Name = "loadingLbl"
        Me.loadingLbl.Size = New System.Drawing.Size(114, 13)
        Me.loadingLbl.TabIndex = 26
        Me.loadingLbl.Text = "Loading... Please Wait"
        Me.loadingLbl.Visible = False
        '
        'loadingBG
        '
        Me.loadingBG.BackColor = System.Drawing.Color.White
        Me.loadingBG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.loadingBG.Location = New System.Drawing.Point(125, 178)
        Me.loadingBG.Name = "loadingBG"
        Me.loadingBG.Size = New System.Drawing.Size(149, 24)
        Me.loadingBG.TabIndex = 27
        Me.loadingBG.TabStop = False
        Me.loadingBG.Visible = False
        '
        'chkEncodeTest
        '
        Me.chkEncodeTest.AutoSize = True
        Me.chkEncodeTest.Checked = True
        Me.chkEncodeTest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncodeTest.Location = New System.Drawing.Point(124, 257)
        Me.chkEncodeTest.Name = "chkEncodeTest"
        Me.chkEncodeTest.Size = New System.Drawing.Size(118, 17)
        Me.chkEncodeTest.TabIndex = 28
        Me.chkEncodeTest.Text = "Quick Encode Test"
        Me.chkEncodeTest.UseVisualStyleBackColor = True
        '
        'audioList
        '
        Me.audioList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.audioList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.audioList.FormattingEnabled = True
        Me.audioList.Location = New System.Drawing.Point(178, 158)
        Me.audioList.Name = "audioList"
        Me.audioList.Size = New System.Drawing.Size(240, 21)
        Me.audioList.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(162, 142)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Audio Track"
        '
        'dvdTitleAutoDetect
        '
        Me.dvdTitleAutoDetect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dvdTitleAutoDetect.Location = New System.Drawing.Point(340, 117)
        Me.dvdTitleAutoDetect.Name = "dvdTitleAutoDetect"
        Me.dvdTitleAutoDetect.Size = New System.Drawing.Size(79, 22)
        Me.dvdTitleAutoDetect.TabIndex = 31
        Me.dvdTitleAutoDetect.Text = "Auto Detect"
        Me.dvdTitleAutoDetect.UseVisualStyleBackColor = True
        '
        'DVDEncode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(427, 567)
        Me.Controls.Add(Me.dvdTitleAutoDetect)
        Me.Controls.Add(Me.loadingLbl)
        Me.Controls.Add(Me.loadingBG)
        Me.Controls.Add(Me.audioList)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.chkEncodeTest)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tp)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.encoderProf)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.dvdname)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.driveList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.titleSelect)
        Me.Controls.Add(Me.goEncode)
        Me.Controls.Add(Me.noDVDLbl)
        Me.MinimumSize = New System.Drawing.Size(407, 533)
        Me.Name = "DVDEncode"
        Me.Text = "Encode DVD"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreview.PerformLayout()
        CType(Me.dvdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.loadingBG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents titleSelect As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents driveList As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dvdname As System.Windows.Forms.TextBox
    Friend WithEvents goEncode As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents encoderProf As System.Windows.Forms.ComboBox
    Friend WithEvents noDVDLbl As System.Windows.Forms.Label
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents btnSkipLeft As IvyConverter.SimpleButton
    Friend WithEvents btnSkipRight As IvyConverter.SimpleButton
    Friend WithEvents btnPause As IvyConverter.SimpleButton
    Friend WithEvents btnPlay As IvyConverter.SimpleButton
    Friend WithEvents btnBack As IvyConverter.SimpleButton
    Friend WithEvents dvdPreview As System.Windows.Forms.PictureBox
    Friend WithEvents tp As System.Windows.Forms.Label
    Friend WithEvents volumeDown As IvyConverter.SimpleButton
    Friend WithEvents volumeUp As IvyConverter.SimpleButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents loadingLbl As System.Windows.Forms.Label
    Friend WithEvents loadingBG As System.Windows.Forms.PictureBox
    Friend WithEvents chkEncodeTest As System.Windows.Forms.CheckBox
    Friend WithEvents audioList As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dvdTitleAutoDetect As System.Windows.Forms.Button
End Class
