<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Preview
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
        Me.picMovie = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnSkipLeft = New IvyConverter.SimpleButton
        Me.btnSkipRight = New IvyConverter.SimpleButton
        Me.btnBack = New IvyConverter.SimpleButton
        Me.btnPause = New IvyConverter.SimpleButton
        Me.progress = New System.Windows.Forms.TrackBar
        Me.btnPlay = New IvyConverter.SimpleButton
        Me.volBar = New System.Windows.Forms.TrackBar
        CType(Me.picMovie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.progress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.volBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picMovie
        '
        Me.picMovie.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMovie.BackColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(16, Byte), Integer), CType(CType(16, Byte), Integer))
        Me.picMovie.Location = New System.Drawing.Point(0, 0)
        Me.picMovie.Name = "picMovie"
        Me.picMovie.Size = New System.Drawing.Size(642, 408)
        Me.picMovie.TabIndex = 0
        Me.picMovie.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnSkipLeft)
        Me.GroupBox1.Controls.Add(Me.btnSkipRight)
        Me.GroupBox1.Controls.Add(Me.btnBack)
        Me.GroupBox1.Controls.Add(Me.btnPause)
        Me.GroupBox1.Controls.Add(Me.progress)
        Me.GroupBox1.Controls.Add(Me.btnPlay)
        Me.GroupBox1.Controls.Add(Me.volBar)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 414)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(615, 82)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Controls"
        '
        'btnSkipLeft
        '
        Me.btnSkipLeft.BackColor = System.Drawing.Color.Black
        Me.btnSkipLeft.imageName = "skipLeft"
        Me.btnSkipLeft.Location = New System.Drawing.Point(144, 48)
        Me.btnSkipLeft.Name = "btnSkipLeft"
        Me.btnSkipLeft.Size = New System.Drawing.Size(29, 28)
        Me.btnSkipLeft.TabIndex = 6
        '
        'btnSkipRight
        '
        Me.btnSkipRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSkipRight.BackColor = System.Drawing.Color.Black
        Me.btnSkipRight.imageName = "skipRight"
        Me.btnSkipRight.Location = New System.Drawing.Point(529, 48)
        Me.btnSkipRight.Name = "btnSkipRight"
        Me.btnSkipRight.Size = New System.Drawing.Size(29, 28)
        Me.btnSkipRight.TabIndex = 5
        '
        'btnBack
        '
        Me.btnBack.AllowDrop = True
        Me.btnBack.BackColor = System.Drawing.Color.Black
        Me.btnBack.imageName = "back"
        Me.btnBack.Location = New System.Drawing.Point(27, 31)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(36, 36)
        Me.btnBack.TabIndex = 4
        '
        'btnPause
        '
        Me.btnPause.AllowDrop = True
        Me.btnPause.BackColor = System.Drawing.Color.Black
        Me.btnPause.imageName = "pause"
        Me.btnPause.Location = New System.Drawing.Point(69, 31)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(36, 36)
        Me.btnPause.TabIndex = 2
        '
        'progress
        '
        Me.progress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progress.LargeChange = 10
        Me.progress.Location = New System.Drawing.Point(144, 22)
        Me.progress.Maximum = 100
        Me.progress.Name = "progress"
        Me.progress.Size = New System.Drawing.Size(414, 42)
        Me.progress.TabIndex = 1
        Me.progress.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'btnPlay
        '
        Me.btnPlay.AllowDrop = True
        Me.btnPlay.BackColor = System.Drawing.Color.Black
        Me.btnPlay.imageName = "play"
        Me.btnPlay.Location = New System.Drawing.Point(69, 31)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(36, 36)
        Me.btnPlay.TabIndex = 3
        '
        'volBar
        '
        Me.volBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.volBar.LargeChange = 10
        Me.volBar.Location = New System.Drawing.Point(568, 13)
        Me.volBar.Maximum = 100
        Me.volBar.Name = "volBar"
        Me.volBar.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.volBar.Size = New System.Drawing.Size(38, 63)
        Me.volBar.TabIndex = 7
        Me.volBar.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'Preview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(639, 508)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picMovie)
        Me.Name = "Preview"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Watch Video"
        CType(Me.picMovie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.progress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.volBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picMovie As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents progress As System.Windows.Forms.TrackBar
    Friend WithEvents btnPause As IvyConverter.SimpleButton
    Friend WithEvents btnPlay As IvyConverter.SimpleButton
    Friend WithEvents btnBack As IvyConverter.SimpleButton
    Friend WithEvents btnSkipLeft As IvyConverter.SimpleButton
    Friend WithEvents btnSkipRight As IvyConverter.SimpleButton
    Friend WithEvents volBar As System.Windows.Forms.TrackBar
End Class
