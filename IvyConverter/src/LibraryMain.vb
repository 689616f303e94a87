Public Class LibraryMain
    Private Const ITEMS_PER_PAGE As Integer = 99

    Public Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'get record count + page count
        Dim allRows As Integer = mdlLibrary.getLibraryCount()
        ' Floating division before rounding up, so 250 rows give 250 / 99 = 2.53, which becomes 3
        ' pages.
        Dim maxPage As Integer = Math.Ceiling(allRows / Me.ITEMS_PER_PAGE)

        Me.page.currentPage = 1
        Me.page.maxPage = maxPage

        repopulate(1)
    End Sub

    ''' <summary>
    ''' Re-runs the load step so the page count is recounted and the view goes back to page 1.
    ''' </summary>
    Public Sub forceRepopulate()
        Me.Form_Load(Nothing, Nothing)
    End Sub

    Public Sub repopulate(ByVal newPage As Integer) Handles page.pageChange
        libraryView.Clear()
        Me.Cursor = Cursors.WaitCursor

        'get a list of items from the library
        Dim libraryItems As ArrayList = mdlLibrary.getLibrary((newPage - 1) * Me.ITEMS_PER_PAGE, Me.ITEMS_PER_PAGE)

        For Each item As mdlLibrary.libraryItem In libraryItems
            Dim aBox As New LibraryItemBox
            aBox.loadThumb(item.thumbpath)

            aBox.vidName.Text = item.name
            aBox.vidDuration.Text = item.duration
            aBox.vidStatus.Text = ""

            ' The box carries its file name in Tag, and callers read it from there.
            aBox.Tag = item.filename

            AddHandler aBox.reshufflePlease, AddressOf Me.forceRepopulate

            libraryView.AddControl(aBox)
        Next

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub libraryView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles libraryView.DragDrop
        Dim dragfiles() As Object
        dragfiles = e.Data.GetData(DataFormats.FileDrop)

        'add these files to the libary View
        Dim c As Integer
        For c = 0 To UBound(dragfiles)
            Dim fileName As String = dragfiles(c).ToString
            Dim title As String = System.IO.Path.GetFileNameWithoutExtension(fileName)
            mdlLibrary.addToLibrary(title, fileName)
        Next c

        ' Stays on the current page after adding, with the page count recounted.
        page.maxPage = Math.Ceiling(mdlLibrary.getLibraryCount() / Me.ITEMS_PER_PAGE)
        repopulate(page.currentPage)
    End Sub
    Private Sub libraryView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles libraryView.DragEnter
        ' Only files are taken; other data is refused, so it is never dropped.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Link Else e.Effect = DragDropEffects.None
    End Sub
End Class
