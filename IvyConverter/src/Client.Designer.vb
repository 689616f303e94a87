<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Client
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.slSummaryList = New IvyConverter.SummaryList
        Me.slSiteList = New IvyConverter.SiteList
        Me.topList = New IvyConverter.ListHeader
        Me.ListHeader = New IvyConverter.ListHeader
        Me.SearchBox = New System.Windows.Forms.TextBox
        Me.loadingIndicator = New MRG.Controls.UI.LoadingCircle
        Me.currentListBackground = New System.Windows.Forms.Panel
        Me.currentList = New GlacialComponents.Controls.GlacialList
        Me.lblNoResults = New System.Windows.Forms.Label
        Me.downloadListBackground = New System.Windows.Forms.Panel
        Me.downloadList = New GlacialComponents.Controls.GlacialList
        Me.LibraryCont = New IvyConverter.LibraryMain
        Me.btnDownload = New System.Windows.Forms.Button
        Me.btnPause = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnWatch = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.btnFindMore = New System.Windows.Forms.Button
        Me.btnDownloadCancel = New System.Windows.Forms.Button
        Me.btnDownloadPause = New System.Windows.Forms.Button
        Me.btnDownloadWatch = New System.Windows.Forms.Button
        Me.btnDownloadFolder = New System.Windows.Forms.Button
        Me.btnDownloadClean = New System.Windows.Forms.Button
        Me.lblDemo = New System.Windows.Forms.Label
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.thumbList = New System.Windows.Forms.ImageList(Me.components)
        Me.thumbDefaults = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrAutomate = New System.Windows.Forms.Timer(Me.components)
        Me.currentListBackground.SuspendLayout()
        Me.downloadListBackground.SuspendLayout()
        Me.SuspendLayout()
        '
        'slSummaryList
        '
        Me.slSummaryList.Location = New System.Drawing.Point(8, 8)
        Me.slSummaryList.Name = "slSummaryList"
        Me.slSummaryList.Size = New System.Drawing.Size(180, 203)
        '
        'slSiteList
        '
        Me.slSiteList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.slSiteList.Location = New System.Drawing.Point(8, 218)
        Me.slSiteList.Name = "slSiteList"
        Me.slSiteList.Size = New System.Drawing.Size(180, 350)
        '
        'topList
        '
        Me.topList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.topList.Location = New System.Drawing.Point(196, 8)
        Me.topList.Name = "topList"
        Me.topList.Size = New System.Drawing.Size(696, 26)
        '
        'ListHeader
        '
        Me.ListHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListHeader.Location = New System.Drawing.Point(196, 38)
        Me.ListHeader.Name = "ListHeader"
        Me.ListHeader.Size = New System.Drawing.Size(476, 26)
        '
        'loadingIndicator
        '
        Me.loadingIndicator.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.loadingIndicator.Location = New System.Drawing.Point(676, 39)
        Me.loadingIndicator.Name = "loadingIndicator"
        Me.loadingIndicator.Size = New System.Drawing.Size(24, 24)
        '
        'SearchBox
        '
        Me.SearchBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchBox.Location = New System.Drawing.Point(706, 41)
        Me.SearchBox.Name = "SearchBox"
        Me.SearchBox.Size = New System.Drawing.Size(186, 20)
        '
        'currentListBackground
        '
        Me.currentListBackground.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.currentListBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.currentListBackground.Controls.Add(Me.currentList)
        Me.currentListBackground.Location = New System.Drawing.Point(196, 68)
        Me.currentListBackground.Name = "currentListBackground"
        Me.currentListBackground.Size = New System.Drawing.Size(696, 500)
        '
        'currentList
        '
        Me.currentList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.currentList.HeaderVisible = False
        Me.currentList.Name = "currentList"
        '
        'lblNoResults
        '
        Me.lblNoResults.Location = New System.Drawing.Point(0, 40)
        Me.lblNoResults.Name = "lblNoResults"
        Me.lblNoResults.Size = New System.Drawing.Size(696, 24)
        Me.lblNoResults.Text = "No videos were found."
        Me.lblNoResults.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoResults.Visible = False
        '
        'downloadListBackground
        '
        Me.downloadListBackground.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.downloadListBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.downloadListBackground.Controls.Add(Me.downloadList)
        Me.downloadListBackground.Location = New System.Drawing.Point(196, 8)
        Me.downloadListBackground.Name = "downloadListBackground"
        Me.downloadListBackground.Size = New System.Drawing.Size(696, 560)
        Me.downloadListBackground.Visible = False
        '
        'downloadList
        '
        Me.downloadList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.downloadList.ItemHeight = 26
        Me.downloadList.Name = "downloadList"
        '
        'LibraryCont
        '
        Me.LibraryCont.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LibraryCont.Location = New System.Drawing.Point(196, 8)
        Me.LibraryCont.Name = "LibraryCont"
        Me.LibraryCont.Size = New System.Drawing.Size(696, 560)
        Me.LibraryCont.Visible = False
        '
        'the buttons of the list and of the downloads view, in one row under them
        '
        Dim buttonLeft As Integer = 196
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnDownload, Me.btnPause, Me.btnCancel, Me.btnWatch, Me.btnBrowse, Me.btnFindMore}
            b.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            b.Location = New System.Drawing.Point(buttonLeft, 576)
            b.Size = New System.Drawing.Size(110, 30)
            buttonLeft += 116
        Next
        buttonLeft = 196
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.btnDownloadCancel, Me.btnDownloadPause, Me.btnDownloadWatch, Me.btnDownloadFolder, Me.btnDownloadClean}
            b.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            b.Location = New System.Drawing.Point(buttonLeft, 576)
            b.Size = New System.Drawing.Size(110, 30)
            b.Visible = False
            buttonLeft += 116
        Next
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Text = "Download"
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Text = "Pause / Resume"
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.btnWatch.Name = "btnWatch"
        Me.btnWatch.Text = "Watch"
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Text = "Browse"
        Me.btnFindMore.Name = "btnFindMore"
        Me.btnFindMore.Text = "Find More"
        Me.btnDownloadCancel.Name = "btnDownloadCancel"
        Me.btnDownloadCancel.Text = "Cancel"
        Me.btnDownloadPause.Name = "btnDownloadPause"
        Me.btnDownloadPause.Text = "Pause / Resume"
        Me.btnDownloadWatch.Name = "btnDownloadWatch"
        Me.btnDownloadWatch.Text = "Watch"
        Me.btnDownloadFolder.Name = "btnDownloadFolder"
        Me.btnDownloadFolder.Text = "Open Folder"
        Me.btnDownloadClean.Name = "btnDownloadClean"
        Me.btnDownloadClean.Text = "Clean List"
        '
        'lblDemo
        '
        Me.lblDemo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDemo.Location = New System.Drawing.Point(8, 576)
        Me.lblDemo.Name = "lblDemo"
        Me.lblDemo.Size = New System.Drawing.Size(180, 30)
        '
        'thumbList, thumbDefaults
        '
        Me.thumbList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.thumbList.ImageSize = New System.Drawing.Size(120, 90)
        Me.thumbDefaults.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.thumbDefaults.ImageSize = New System.Drawing.Size(120, 90)
        '
        'tmrAutomate
        '
        Me.tmrAutomate.Interval = 60000
        '
        'Client
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 614)
        Me.Controls.Add(Me.slSummaryList)
        Me.Controls.Add(Me.slSiteList)
        Me.Controls.Add(Me.topList)
        Me.Controls.Add(Me.ListHeader)
        Me.Controls.Add(Me.loadingIndicator)
        Me.Controls.Add(Me.SearchBox)
        Me.Controls.Add(Me.currentListBackground)
        Me.Controls.Add(Me.downloadListBackground)
        Me.Controls.Add(Me.LibraryCont)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnDownload, Me.btnPause, Me.btnCancel, Me.btnWatch, Me.btnBrowse, Me.btnFindMore})
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnDownloadCancel, Me.btnDownloadPause, Me.btnDownloadWatch, Me.btnDownloadFolder, Me.btnDownloadClean})
        Me.Controls.Add(Me.lblDemo)
        Me.MinimumSize = New System.Drawing.Size(760, 520)
        Me.Name = "Client"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ivy"
        Me.currentListBackground.ResumeLayout(False)
        Me.downloadListBackground.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents slSummaryList As IvyConverter.SummaryList
    Friend WithEvents slSiteList As IvyConverter.SiteList
    Friend WithEvents topList As IvyConverter.ListHeader
    Friend WithEvents ListHeader As IvyConverter.ListHeader
    Friend WithEvents SearchBox As System.Windows.Forms.TextBox
    Friend WithEvents loadingIndicator As MRG.Controls.UI.LoadingCircle
    Friend WithEvents currentListBackground As System.Windows.Forms.Panel
    Friend WithEvents currentList As GlacialComponents.Controls.GlacialList
    Friend WithEvents lblNoResults As System.Windows.Forms.Label
    Friend WithEvents downloadListBackground As System.Windows.Forms.Panel
    Friend WithEvents downloadList As GlacialComponents.Controls.GlacialList
    Friend WithEvents LibraryCont As IvyConverter.LibraryMain
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnWatch As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnFindMore As System.Windows.Forms.Button
    Friend WithEvents btnDownloadCancel As System.Windows.Forms.Button
    Friend WithEvents btnDownloadPause As System.Windows.Forms.Button
    Friend WithEvents btnDownloadWatch As System.Windows.Forms.Button
    Friend WithEvents btnDownloadFolder As System.Windows.Forms.Button
    Friend WithEvents btnDownloadClean As System.Windows.Forms.Button
    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents thumbList As System.Windows.Forms.ImageList
    Friend WithEvents thumbDefaults As System.Windows.Forms.ImageList
    Friend WithEvents tmrAutomate As System.Windows.Forms.Timer
End Class
