<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageSelector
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
        Me.pageText = New System.Windows.Forms.Label
        Me.pageNext = New IvyConverter.SimpleButton
        Me.pagePrevious = New IvyConverter.SimpleButton
        Me.prevPicture = New System.Windows.Forms.PictureBox
        Me.nextPicture = New System.Windows.Forms.PictureBox
        CType(Me.prevPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nextPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pageText
        '
        Me.pageText.ForeColor = System.Drawing.Color.White
        Me.pageText.Location = New System.Drawing.Point(45, 5)
        Me.pageText.Name = "pageText"
        Me.pageText.Size = New System.Drawing.Size(62, 20)
        Me.pageText.TabIndex = 2
        Me.pageText.Text = "1 of 1"
        Me.pageText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pageNext
        '
        Me.pageNext.BackColor = System.Drawing.Color.Black
        Me.pageNext.imageName = "pageNext"
        Me.pageNext.Location = New System.Drawing.Point(113, 5)
        Me.pageNext.Name = "pageNext"
        Me.pageNext.Size = New System.Drawing.Size(35, 20)
        Me.pageNext.TabIndex = 1
        '
        'pagePrevious
        '
        Me.pagePrevious.BackColor = System.Drawing.Color.Black
        Me.pagePrevious.imageName = "pagePrevious"
        Me.pagePrevious.Location = New System.Drawing.Point(4, 5)
        Me.pagePrevious.Name = "pagePrevious"
        Me.pagePrevious.Size = New System.Drawing.Size(35, 20)
        Me.pagePrevious.TabIndex = 0
        '
        'prevPicture
        '
        Me.prevPicture.Location = New System.Drawing.Point(4, 5)
        Me.prevPicture.Name = "prevPicture"
        Me.prevPicture.Size = New System.Drawing.Size(35, 20)
        Me.prevPicture.TabIndex = 3
        Me.prevPicture.TabStop = False
        '
        'nextPicture
        '
        Me.nextPicture.Location = New System.Drawing.Point(113, 5)
        Me.nextPicture.Name = "nextPicture"
        Me.nextPicture.Size = New System.Drawing.Size(35, 20)
        Me.nextPicture.TabIndex = 4
        Me.nextPicture.TabStop = False
        '
        'PageSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pageText)
        Me.Controls.Add(Me.pageNext)
        Me.Controls.Add(Me.pagePrevious)
        Me.Controls.Add(Me.prevPicture)
        Me.Controls.Add(Me.nextPicture)
        Me.Name = "PageSelector"
        Me.Size = New System.Drawing.Size(151, 32)
        CType(Me.prevPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nextPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pagePrevious As IvyConverter.SimpleButton
    Friend WithEvents pageNext As IvyConverter.SimpleButton
    Friend WithEvents pageText As System.Windows.Forms.Label
    Friend WithEvents prevPicture As System.Windows.Forms.PictureBox
    Friend WithEvents nextPicture As System.Windows.Forms.PictureBox

End Class
