<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plugins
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
        Me.grpInstalled = New System.Windows.Forms.GroupBox
        Me.btnUninstall = New System.Windows.Forms.Button
        Me.lstInstalled = New System.Windows.Forms.ListBox
        Me.grpInstall = New System.Windows.Forms.GroupBox
        Me.progInstall = New System.Windows.Forms.ProgressBar
        Me.btnInstall = New System.Windows.Forms.Button
        Me.lstNew = New System.Windows.Forms.ListBox
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.grpInstalled.SuspendLayout()
        Me.grpInstall.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpInstalled
        '
        Me.grpInstalled.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInstalled.Controls.Add(Me.btnUninstall)
        Me.grpInstalled.Controls.Add(Me.lstInstalled)
        Me.grpInstalled.Location = New System.Drawing.Point(12, 12)
        Me.grpInstalled.Name = "grpInstalled"
        Me.grpInstalled.Size = New System.Drawing.Size(400, 224)
        Me.grpInstalled.TabIndex = 0
        Me.grpInstalled.TabStop = False
        Me.grpInstalled.Text = "Installed Plugins"
        '
        'btnUninstall
        '
        Me.btnUninstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUninstall.Location = New System.Drawing.Point(239, 191)
        Me.btnUninstall.Name = "btnUninstall"
        Me.btnUninstall.Size = New System.Drawing.Size(145, 27)
        Me.btnUninstall.TabIndex = 1
        Me.btnUninstall.Text = "&Uninstall"
        Me.btnUninstall.UseVisualStyleBackColor = True
        '
        'lstInstalled
        '
        Me.lstInstalled.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstInstalled.FormattingEnabled = True
        Me.lstInstalled.Location = New System.Drawing.Point(16, 29)
        Me.lstInstalled.Name = "lstInstalled"
        Me.lstInstalled.Size = New System.Drawing.Size(368, 147)
        Me.lstInstalled.TabIndex = 0
        '
        'grpInstall
        '
        Me.grpInstall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInstall.Controls.Add(Me.progInstall)
        Me.grpInstall.Controls.Add(Me.btnInstall)
        Me.grpInstall.Controls.Add(Me.lstNew)
        Me.grpInstall.Enabled = False
        Me.grpInstall.Location = New System.Drawing.Point(12, 242)
        Me.grpInstall.Name = "grpInstall"
        Me.grpInstall.Size = New System.Drawing.Size(400, 180)
        Me.grpInstall.TabIndex = 1
        Me.grpInstall.TabStop = False
        Me.grpInstall.Text = "New Plugins"
        '
        'progInstall
        '
        Me.progInstall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progInstall.Location = New System.Drawing.Point(16, 151)
        Me.progInstall.Name = "progInstall"
        Me.progInstall.Size = New System.Drawing.Size(217, 20)
        Me.progInstall.TabIndex = 2
        Me.progInstall.Visible = False
        '
        'btnInstall
        '
        Me.btnInstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstall.Location = New System.Drawing.Point(239, 147)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(145, 27)
        Me.btnInstall.TabIndex = 1
        Me.btnInstall.Text = "&Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'lstNew
        '
        Me.lstNew.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstNew.FormattingEnabled = True
        Me.lstNew.Items.AddRange(New Object() {"Loading list.. please wait"})
        Me.lstNew.Location = New System.Drawing.Point(16, 29)
        Me.lstNew.Name = "lstNew"
        Me.lstNew.Size = New System.Drawing.Size(368, 95)
        Me.lstNew.TabIndex = 0
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Location = New System.Drawing.Point(25, 431)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(372, 32)
        Me.lblCopyRight.TabIndex = 2
        Me.lblCopyRight.Text = "Please note that plugins are not officially part of [[ProgramName]]. Only plugins" & _
            " you select will be installed."
        '
        'Plugins
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 469)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.grpInstall)
        Me.Controls.Add(Me.grpInstalled)
        Me.Name = "Plugins"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plugins"
        Me.grpInstalled.ResumeLayout(False)
        Me.grpInstall.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpInstalled As System.Windows.Forms.GroupBox
    Friend WithEvents lstInstalled As System.Windows.Forms.ListBox
    Friend WithEvents btnUninstall As System.Windows.Forms.Button
    Friend WithEvents grpInstall As System.Windows.Forms.GroupBox
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents lstNew As System.Windows.Forms.ListBox
    Friend WithEvents progInstall As System.Windows.Forms.ProgressBar
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
End Class
