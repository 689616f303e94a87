<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LibraryMain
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
        Me.page = New IvyConverter.PageSelector
        Me.libraryView = New IvyConverter.LibraryContainer
        Me.SuspendLayout()
        '
        'page
        '
        Me.page.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.page.BackColor = System.Drawing.Color.Black
        Me.page.currentPage = 1
        Me.page.Location = New System.Drawing.Point(320, 456)
        Me.page.maxPage = 1
        Me.page.Name = "page"
        Me.page.Size = New System.Drawing.Size(158, 29)
        Me.page.TabIndex = 1
        '
        'libraryView
        '
        Me.libraryView.AllowDrop = True
        Me.libraryView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.libraryView.Location = New System.Drawing.Point(1, 1)
        Me.libraryView.Name = "libraryView"
        Me.libraryView.Size = New System.Drawing.Size(479, 448)
        Me.libraryView.TabIndex = 0
        '
        'LibraryMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.page)
        Me.Controls.Add(Me.libraryView)
        Me.Name = "LibraryMain"
        Me.Size = New System.Drawing.Size(481, 485)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents libraryView As IvyConverter.LibraryContainer
    Friend WithEvents page As IvyConverter.PageSelector

End Class
