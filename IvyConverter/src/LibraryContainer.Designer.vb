<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibraryContainer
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

    'Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.itemPanel = New System.Windows.Forms.Panel()
        Me.noVideos = New System.Windows.Forms.Label()
        Me.itemPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'itemPanel
        '
        Me.itemPanel.AutoScroll = True
        Me.itemPanel.Controls.Add(Me.noVideos)
        Me.itemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemPanel.Location = New System.Drawing.Point(0, 0)
        Me.itemPanel.Name = "itemPanel"
        Me.itemPanel.Size = New System.Drawing.Size(665, 572)
        Me.itemPanel.TabIndex = 1
        '
        'noVideos
        '
        Me.noVideos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.noVideos.AutoSize = True
        Me.noVideos.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.noVideos.ForeColor = System.Drawing.Color.White
        Me.noVideos.Location = New System.Drawing.Point(209, 161)
        Me.noVideos.Name = "noVideos"
        Me.noVideos.Size = New System.Drawing.Size(209, 25)
        Me.noVideos.TabIndex = 0
        Me.noVideos.Text = "No Movies in Library"
        '
        'LibraryContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.itemPanel)
        Me.Name = "LibraryContainer"
        Me.Size = New System.Drawing.Size(665, 572)
        Me.itemPanel.ResumeLayout(False)
        Me.itemPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents itemPanel As System.Windows.Forms.Panel
    Friend WithEvents noVideos As System.Windows.Forms.Label

End Class
