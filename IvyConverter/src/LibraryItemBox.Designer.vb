<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibraryItemBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.thumb = New System.Windows.Forms.PictureBox()
        Me.vidName = New System.Windows.Forms.Label()
        Me.vidDuration = New System.Windows.Forms.Label()
        Me.vidStatus = New System.Windows.Forms.Label()
        Me.nameTextBox = New System.Windows.Forms.TextBox()
        Me.cmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.WatchVideoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteCompletelyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.thumb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'thumb
        '
        Me.thumb.Location = New System.Drawing.Point(6, 3)
        Me.thumb.Name = "thumb"
        Me.thumb.Size = New System.Drawing.Size(100, 75)
        Me.thumb.TabIndex = 0
        Me.thumb.TabStop = False
        '
        'vidName
        '
        Me.vidName.AutoEllipsis = True
        Me.vidName.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vidName.ForeColor = System.Drawing.Color.White
        Me.vidName.Location = New System.Drawing.Point(109, 3)
        Me.vidName.Name = "vidName"
        Me.vidName.Size = New System.Drawing.Size(138, 13)
        Me.vidName.TabIndex = 1
        Me.vidName.Text = "Name"
        '
        'vidDuration
        '
        Me.vidDuration.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vidDuration.ForeColor = System.Drawing.Color.White
        Me.vidDuration.Location = New System.Drawing.Point(109, 22)
        Me.vidDuration.Name = "vidDuration"
        Me.vidDuration.Size = New System.Drawing.Size(138, 13)
        Me.vidDuration.TabIndex = 2
        Me.vidDuration.Text = "Duration"
        '
        'vidStatus
        '
        Me.vidStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.vidStatus.ForeColor = System.Drawing.Color.White
        Me.vidStatus.Location = New System.Drawing.Point(109, 34)
        Me.vidStatus.Name = "vidStatus"
        Me.vidStatus.Size = New System.Drawing.Size(138, 13)
        Me.vidStatus.TabIndex = 3
        Me.vidStatus.Text = "Status"
        '
        'nameTextBox
        '
        Me.nameTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.nameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nameTextBox.ForeColor = System.Drawing.Color.White
        Me.nameTextBox.Location = New System.Drawing.Point(111, 3)
        Me.nameTextBox.Multiline = True
        Me.nameTextBox.Name = "nameTextBox"
        Me.nameTextBox.Size = New System.Drawing.Size(136, 16)
        Me.nameTextBox.TabIndex = 4
        Me.nameTextBox.Visible = False
        '
        'cmenu
        '
        Me.cmenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WatchVideoToolStripMenuItem, Me.RenameEntryToolStripMenuItem, Me.RemoveEntryToolStripMenuItem, Me.DeleteCompletelyMenuItem})
        Me.cmenu.Name = "cmenu"
        Me.cmenu.ShowImageMargin = False
        Me.cmenu.Size = New System.Drawing.Size(129, 114)
        '
        'WatchVideoToolStripMenuItem
        '
        Me.WatchVideoToolStripMenuItem.Name = "WatchVideoToolStripMenuItem"
        Me.WatchVideoToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.WatchVideoToolStripMenuItem.Text = "Watch Video"
        Me.WatchVideoToolStripMenuItem.ToolTipText = "Start playing the video"
        '
        'RenameEntryToolStripMenuItem
        '
        Me.RenameEntryToolStripMenuItem.Name = "RenameEntryToolStripMenuItem"
        Me.RenameEntryToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.RenameEntryToolStripMenuItem.Text = "Rename Video"
        Me.RenameEntryToolStripMenuItem.ToolTipText = "Rename the title in the library"
        '
        'RemoveEntryToolStripMenuItem
        '
        Me.RemoveEntryToolStripMenuItem.Name = "RemoveEntryToolStripMenuItem"
        Me.RemoveEntryToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.RemoveEntryToolStripMenuItem.Text = "Delete Video"
        Me.RemoveEntryToolStripMenuItem.ToolTipText = "Delete the file from the library"
        '
        'DeleteCompletelyMenuItem
        '
        Me.DeleteCompletelyMenuItem.Name = "DeleteCompletelyMenuItem"
        Me.DeleteCompletelyMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.DeleteCompletelyMenuItem.Text = "Delete File"
        Me.DeleteCompletelyMenuItem.ToolTipText = "Delete the file from the library and the system"
        '
        'LibraryItemBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ContextMenuStrip = Me.cmenu
        Me.Controls.Add(Me.vidStatus)
        Me.Controls.Add(Me.vidDuration)
        Me.Controls.Add(Me.vidName)
        Me.Controls.Add(Me.thumb)
        Me.Controls.Add(Me.nameTextBox)
        Me.Name = "LibraryItemBox"
        Me.Size = New System.Drawing.Size(250, 105)
        CType(Me.thumb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents thumb As System.Windows.Forms.PictureBox
    Friend WithEvents vidName As System.Windows.Forms.Label
    Friend WithEvents vidDuration As System.Windows.Forms.Label
    Friend WithEvents vidStatus As System.Windows.Forms.Label
    Friend WithEvents nameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents cmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents WatchVideoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameEntryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveEntryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCompletelyMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
