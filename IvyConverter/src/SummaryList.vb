''' <summary>
''' A hand-painted vertical menu control. On load it reads a normal and a hover image for each row
''' from an images folder. Each paint draws the rows at fixed 22-pixel steps, using the hover image
''' for the row in lastOver, and draws a download/encode counter badge at the top right. Mouse moves
''' update lastOver through the overItem hit-test, and mouse up raises one event per row. The public
''' setters store a flag or count and invalidate, which repaints the control and also rebuilds the
''' tray icon tooltip in Control_Invalidate.
''' </summary>
Public Class SummaryList

    Dim borderBrush As SolidBrush
    Dim backgroundBrush As SolidBrush
    ''' <summary>
    ''' Row number under the mouse as returned by overItem: 0 means no row and -1 is set on
    ''' MouseLeave. cPaint compares it with the row numbers 1 and 3 to 10 to choose hover images.
    ''' </summary>
    Dim lastOver As Integer = 0

    ''' <summary>
    ''' When True, row 1 shows the back-to-list images instead of the downloads images.
    ''' libraryBackToList does the same for row 9.
    ''' </summary>
    Dim downloadsBackToList As Boolean = False
    Dim libraryBackToList As Boolean = False

    Dim imageDownloads As Image
    Dim imageDownloadsOver As Image
    Dim imageBtl As Image
    Dim imageBtlOver As Image
    Dim imageAutomate As Image
    Dim imageAutomateOver As Image
    Dim imageOptions As Image
    Dim imageOptionsOver As Image
    Dim imageHelp As Image
    Dim imageHelpOver As Image
    Dim imageImport As Image
    Dim imageImportOver As Image
    Dim imageImportURL As Image
    Dim imageImportURLOver As Image
    Dim imageRegister As Image
    Dim imageRegisterOver As Image
    Dim imageImportDVD As Image
    Dim imageImportDVDOver As Image
    Dim imageLibrary As Image
    Dim imageLibraryOver As Image

    ''' <summary>
    ''' Shown in the badge as "downloads|encodes" and in the tray tooltip. They change only through
    ''' updateDownloads and updateEncodes.
    ''' </summary>
    Dim encodeCount As Integer = 0
    Dim downloadCount As Integer = 0

    Dim borderColour As Pen = Pens.Gray
    Dim backgroundColour As SolidBrush = Brushes.White

    ''' <summary>
    ''' Raised only from clickOn. The control itself takes no action on a click beyond raising the
    ''' event.
    ''' </summary>
    Public Event summaryDownloadsClick()
    Public Event summaryOptionsClick()
    Public Event summaryImportClick()
    Public Event summaryImportURLClick()
    Public Event summaryHelpClick()
    Public Event summaryAutomateClick()
    Public Event summaryDVDClick()
    Public Event summaryRegisterClick()
    Public Event summaryLibraryClick()

    Public Sub New()
        InitializeComponent()
        '// Required for flicker-free rendering.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        ' The counter badge is placed relative to Me.Width, so a resize must repaint the whole
        ' control rather than only the newly exposed area.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private Sub SummaryList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '// Load images here.
        Dim imageDirectory As String = IO.Path.Combine(GetAppPath, "images")
        ' Image.FromFile throws on a missing or unreadable file. With the empty Catch, loading
        ' stops at that file and every later field stays Nothing.
        Try
            imageDownloads = Image.FromFile(IO.Path.Combine(imageDirectory, "downloads.png"))
            imageBtl = Image.FromFile(IO.Path.Combine(imageDirectory, "btl.png"))
            imageAutomate = Image.FromFile(IO.Path.Combine(imageDirectory, "automate.png"))
            imageOptions = Image.FromFile(IO.Path.Combine(imageDirectory, "options.png"))
            imageHelp = Image.FromFile(IO.Path.Combine(imageDirectory, "help.png"))
            imageImport = Image.FromFile(IO.Path.Combine(imageDirectory, "import.png"))
            imageImportURL = Image.FromFile(IO.Path.Combine(imageDirectory, "import-url.png"))
            imageImportDVD = Image.FromFile(IO.Path.Combine(imageDirectory, "importDVD.png"))
            imageDownloadsOver = Image.FromFile(IO.Path.Combine(imageDirectory, "downloadsOver.png"))
            imageBtlOver = Image.FromFile(IO.Path.Combine(imageDirectory, "btlOver.png"))
            imageAutomateOver = Image.FromFile(IO.Path.Combine(imageDirectory, "automateOver.png"))
            imageOptionsOver = Image.FromFile(IO.Path.Combine(imageDirectory, "optionsOver.png"))
            imageHelpOver = Image.FromFile(IO.Path.Combine(imageDirectory, "helpOver.png"))
            imageImportOver = Image.FromFile(IO.Path.Combine(imageDirectory, "importOver.png"))
            imageImportURLOver = Image.FromFile(IO.Path.Combine(imageDirectory, "import-urlOver.png"))
            imageImportDVDOver = Image.FromFile(IO.Path.Combine(imageDirectory, "importDVDOver.png"))
            imageLibrary = Image.FromFile(IO.Path.Combine(imageDirectory, "library.png"))
            imageLibraryOver = Image.FromFile(IO.Path.Combine(imageDirectory, "libraryOver.png"))
            imageRegister = Image.FromFile(IO.Path.Combine(imageDirectory, "register.png"))
            imageRegisterOver = Image.FromFile(IO.Path.Combine(imageDirectory, "registerOver.png"))
        Catch
        End Try
    End Sub

    '// Handles paint event of client.
    Private Sub cPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        ' The outline ends at Width-1/Height-1 so it lies inside the client area. The fill starts
        ' at 1,1 and is 2 pixels smaller, so it covers only the interior and leaves the outline
        ' visible.
        e.Graphics.DrawRectangle(borderColour, 0, 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.FillRectangle(backgroundColour, 1, 1, Me.Width - 2, Me.Height - 2)
        ' Rows are drawn top-down at y = 3 + 22·k. A Nothing image throws here and skips the
        ' remaining rows, but the counter below is still drawn because it has its own Try.
        Try
            ' Row 1 has two modes set by setBTL. Either way it is hovered as index 1 and clicked
            ' as the downloads event.
            If downloadsBackToList = False Then
                If lastOver <> 1 Then
                    e.Graphics.DrawImage(imageDownloads, 1, 3, imageDownloads.Width, imageDownloads.Height)
                Else
                    e.Graphics.DrawImage(imageDownloadsOver, 1, 3, imageDownloads.Width, imageDownloads.Height)
                End If
            Else
                If lastOver <> 1 Then
                    e.Graphics.DrawImage(imageBtl, 1, 3, imageBtl.Width, imageBtl.Height)
                Else
                    e.Graphics.DrawImage(imageBtlOver, 1, 3, imageBtlOver.Width, imageBtlOver.Height)
                End If
            End If

            ' No row uses index 2. Row numbers jump from 1 to 3 so they match the values overItem
            ' returns for each 22-pixel band.
            If lastOver <> 3 Then
                e.Graphics.DrawImage(imageAutomate, 1, 25, imageAutomate.Width, imageAutomate.Height)
            Else
                e.Graphics.DrawImage(imageAutomateOver, 1, 25, imageAutomate.Width, imageAutomate.Height)
            End If

            If lastOver <> 4 Then
                e.Graphics.DrawImage(imageOptions, 1, 47, imageOptions.Width, imageOptions.Height)
            Else
                e.Graphics.DrawImage(imageOptionsOver, 1, 47, imageOptions.Width, imageOptions.Height)
            End If

            If lastOver <> 5 Then
                e.Graphics.DrawImage(imageHelp, 1, 69, imageHelp.Width, imageHelp.Height)
            Else
                e.Graphics.DrawImage(imageHelpOver, 1, 69, imageHelp.Width, imageHelp.Height)
            End If

            If lastOver <> 6 Then
                e.Graphics.DrawImage(imageImport, 1, 91, imageImport.Width, imageImport.Height)
            Else
                e.Graphics.DrawImage(imageImportOver, 1, 91, imageImportOver.Width, imageImportOver.Height)
            End If

            If lastOver <> 7 Then
                e.Graphics.DrawImage(imageImportURL, 1, 113, imageImportURL.Width, imageImportURL.Height)
            Else
                e.Graphics.DrawImage(imageImportURLOver, 1, 113, imageImportURLOver.Width, imageImportURLOver.Height)
            End If

            If lastOver <> 8 Then
                e.Graphics.DrawImage(imageImportDVD, 1, 135, imageImportDVD.Width, imageImportDVD.Height)
            Else
                e.Graphics.DrawImage(imageImportDVDOver, 1, 135, imageImportDVDOver.Width, imageImportDVDOver.Height)
            End If

            ' Library row (index 9) reuses the same back-to-list images as row 1 when
            ' setLibraryBTL(True) was called.
            If libraryBackToList = False Then
                If lastOver <> 9 Then
                    e.Graphics.DrawImage(imageLibrary, 1, 157, imageLibrary.Width, imageLibrary.Height)
                Else
                    e.Graphics.DrawImage(imageLibraryOver, 1, 157, imageLibraryOver.Width, imageLibraryOver.Height)
                End If
            Else
                If lastOver <> 9 Then
                    e.Graphics.DrawImage(imageBtl, 1, 157, imageBtl.Width, imageBtl.Height)
                Else
                    e.Graphics.DrawImage(imageBtlOver, 1, 157, imageBtlOver.Width, imageBtlOver.Height)
                End If
            End If

            ' Register row exists only for unregistered users. overItem and clickOn repeat this
            ' check, so the hidden row is also neither hoverable nor clickable.
            If Not RegisteredUser() Then
                If lastOver <> 10 Then
                    e.Graphics.DrawImage(imageRegister, 1, 179, imageRegister.Width, imageRegister.Height)
                Else
                    e.Graphics.DrawImage(imageRegisterOver, 1, 179, imageRegisterOver.Width, imageRegisterOver.Height)
                End If
            End If
        Catch
        End Try

        ' For example, 2 downloads and 5 encodes give "2|5".
        Dim counterString As String = downloadCount.ToString + "|" + encodeCount.ToString
        ' MeasureString returns a SizeF, and assigning to Integer rounds the fractional size.
        Dim counterHeight As Integer = e.Graphics.MeasureString(counterString, Me.Font).Height
        Dim counterWidth As Integer = e.Graphics.MeasureString(counterString, Me.Font).Width

        Try
            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

            ' Two overlapping gray rectangles form the badge. This wider, shorter one and the
            ' narrower, taller one below leave each corner trimmed by one pixel. For example, with
            ' Width 200 and a 20-pixel string, the text starts at x 170 and the wider box spans x
            ' 169 to 190.
            e.Graphics.FillRectangle(Brushes.Gray, Me.Width - 10 - counterWidth - 1, 5, counterWidth + 2, counterHeight - 2 - 2)
            e.Graphics.FillRectangle(Brushes.Gray, Me.Width - 10 - counterWidth, 4, counterWidth, counterHeight - 2)

            e.Graphics.DrawString(counterString, Me.Font, System.Drawing.Brushes.White, Me.Width - 10 - counterWidth, 2)
        Catch ex As Exception
            Log("Error on summary list paint : " + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs after every Invalidate, including each setter and hover change. It rebuilds the tray
    ''' tooltip as the project name plus a line per nonzero count, singular for 1. For example, 1
    ''' download and 3 encodes give the name, "1 download" and "3 encodes". It also reapplies the
    ''' tray visibility setting each time.
    ''' </summary>
    Private Sub Control_Invalidate(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        Dim notification As String = ProjectSettings.Settings.ProjectName
        If downloadCount = 1 Then
            notification += vbCrLf + "1 download"
        ElseIf downloadCount > 1 Then
            notification += vbCrLf + downloadCount.ToString + " downloads"
        End If
        If encodeCount = 1 Then
            notification += vbCrLf + "1 encode"
        ElseIf encodeCount > 1 Then
            notification += vbCrLf + encodeCount.ToString + " encodes"
        End If
        Client.NotifyIcon.Text = notification
        Client.NotifyIcon.Visible = ProjectSettings.Settings.showInSystray
    End Sub

    '// mouse moves over control.
    Private Sub mouseOver(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Repaints only when the hovered row changes, so moving within one row causes no redraw.
        Dim overIndex As Integer = overItem(e.X, e.Y)
        If overIndex <> lastOver Then
            lastOver = overIndex
            Me.Invalidate()
            If lastOver > 0 Then
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    '// mouse moves out of the control
    Private Sub mouseOut(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' -1 matches no row and differs from 0. The next MouseMove after re-entry therefore always
        ' counts as a change, repaints and resets the cursor.
        lastOver = -1
        Me.Invalidate()
    End Sub

    '// mouse up over control.
    Private Sub clickOn(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Uses the position at mouse up, so pressing on one row and releasing on another fires the
        ' release row, and releasing in a gap fires nothing.
        Dim clickedItem As Integer = overItem(e.X, e.Y)
        ' Raised whether row 1 shows downloads or back-to-list, so subscribers see the same event
        ' in both modes.
        If clickedItem = 1 Then
            RaiseEvent summaryDownloadsClick()
        End If
        If clickedItem = 2 Then
            RaiseEvent summaryDownloadsClick()
        End If
        If clickedItem = 3 Then
            RaiseEvent summaryAutomateClick()
        End If
        If clickedItem = 4 Then
            RaiseEvent summaryOptionsClick()
        End If
        If clickedItem = 5 Then
            RaiseEvent summaryHelpClick()
        End If
        If clickedItem = 6 Then
            RaiseEvent summaryImportClick()
        End If
        If clickedItem = 7 Then
            RaiseEvent summaryImportURLClick()
        End If
        If clickedItem = 8 Then
            RaiseEvent summaryDVDClick()
        End If
        If clickedItem = 9 Then
            RaiseEvent summaryLibraryClick()
        End If
        If clickedItem = 10 Then
            ' Registration status is checked again at click time, matching the paint and hit-test
            ' checks.
            If Not RegisteredUser() Then
                RaiseEvent summaryRegisterClick()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Invalidate makes cPaint swap the row 1 images on the next paint.
    ''' </summary>
    Public Sub setBTL(ByVal value As Boolean)
        downloadsBackToList = value
        Me.Invalidate()
    End Sub

    Public Sub setLibraryBTL(ByVal value As Boolean)
        libraryBackToList = value
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Hit-test that maps a point to a row index. x must lie strictly between 1 and Width-2,
    ''' keeping the border out. Each band is the 19 pixels strictly inside a 22-pixel step, so the
    ''' pixels between bands return 0. For example, (10, 50) gives 4 (options), and (10, 24) gives
    ''' 0.
    ''' </summary>
    Private Function overItem(ByVal x As Integer, ByVal y As Integer) As Integer
        If x > 1 And x < Me.Width - 2 Then
            If y > 3 And y < 23 Then
                Return 1
            ElseIf y > 25 And y < 45 Then
                Return 3
            ElseIf y > 47 And y < 67 Then
                Return 4
            ElseIf y > 69 And y < 89 Then
                Return 5
            ElseIf y > 91 And y < 111 Then
                Return 6
            ElseIf y > 113 And y < 133 Then
                Return 7
            ElseIf y > 135 And y < 155 Then
                Return 8
            ElseIf y > 157 And y < 177 Then
                Return 9
            ElseIf Not RegisteredUser() AndAlso (y > 179 And y < 199) Then
                Return 10
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Stores the count and invalidates, which refreshes both the badge and the tray tooltip.
    ''' </summary>
    Public Sub updateDownloads(ByVal count As Integer)
        Try
            downloadCount = count
            Me.Invalidate()
        Catch ex As Exception
            Log("SummaryList::UpdateDownloads error: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last value passed to updateDownloads, or 0 before any call.
    ''' </summary>
    Public Function getDownloadCount() As Integer
        Return downloadCount
    End Function

    Public Sub updateEncodes(ByVal count As Integer)
        Try
            ' A call from another thread is only logged. The count is still stored and the control
            ' invalidated directly on the calling thread.
            If Me.InvokeRequired Then
                Log("Invoke Please!")
            End If
            encodeCount = count
            Me.Invalidate()
        Catch ex As Exception
            Log("SummaryList::updateEncodes error: " + ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the last value passed to updateEncodes, or 0 before any call.
    ''' </summary>
    Public Function getEncodeCount() As Integer
        Return encodeCount
    End Function
End Class
