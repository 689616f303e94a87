' A library tile control that shows a video thumbnail with a mirrored reflection, a selectable
' border, an inline rename box and a context menu. Clicking the tile or its children draws a thick
' blue border, and losing focus restores the thin grey one. loadThumb must run before the
' reflection is painted, because it sets thumbLoaded, which gates that drawing in myPaint. The Tag
' holds the video's file path, which rename, preview, removal and deletion all use. Removal raises
' reshufflePlease so the host can rebuild its layout.
Imports System.Drawing.Drawing2D.Matrix
Imports System.Drawing.Drawing2D

Public Class LibraryItemBox

    ' Properties
    Dim thumbSelected As Boolean = False
    ''' <summary>
    ''' The pen and width are read by myPaint and replaced together by resetBorder and clickBorder.
    ''' </summary>
    Dim borderColour As Pen = New Pen(Color.FromArgb(42, 42, 42))
    Dim borderWidth As Integer = 1
    Const ERROR_IMG As String = "error.png"
    ''' <summary>
    ''' Keeps myPaint from drawing ref and frame before loadThumb has loaded them.
    ''' </summary>
    Dim thumbLoaded = False
    Dim pic As Image
    Dim ref As Image
    Dim frame As Bitmap
    ''' <summary>
    ''' Raised only after an entry has been removed from the library.
    ''' </summary>
    Public Event reshufflePlease()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' With user painting and double buffering, the border and reflection redraw without
        ' flicker, and ResizeRedraw repaints them on every resize.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Also handles cmenu.VisibleChanged, so opening the context menu highlights the tile too.
    ''' </summary>
    Public Sub clicking(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click, vidDuration.Click, vidStatus.Click, thumb.Click, cmenu.VisibleChanged
        Call clickBorder()
    End Sub

    Public Sub loseFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Call resetBorder()
    End Sub

    Public Sub resetBorder()
        ' Each call creates a new pen, so the old one is disposed first; Refresh repaints at once.
        If borderColour IsNot Nothing Then borderColour.Dispose()
        borderColour = New Pen(Color.FromArgb(42, 42, 42))
        borderWidth = 1
        Me.Refresh()
    End Sub

    Public Sub clickBorder()
        ' The tile takes focus first so that a later LostFocus can reset the border.
        Me.Focus()
        If borderColour IsNot Nothing Then borderColour.Dispose()
        borderColour = New Pen(Color.FromArgb(67, 135, 232))
        borderWidth = 3
        Me.Refresh()
    End Sub

    Public Sub setThumb(ByVal selected As Boolean)
        If selected Then
            clickBorder()
        Else
            resetBorder()
        End If

        ' Only setThumb records the selection; clickBorder and resetBorder change the look alone.
        thumbSelected = selected
    End Sub


    Public Sub loadThumb(ByVal filename As String)

        Try
            ' If either load fails, the error image stands in for the thumbnail, and the frame
            ' overlay is loaded again.
            pic = Image.FromFile(filename)
            frame = Image.FromFile(IO.Path.Combine(IO.Path.Combine(mdlCommon.GetAppPath(), "images"), "frame.png"))
        Catch Ex As Exception
            Call Log("Failure loading Image: " & Ex.Message)
            pic = Image.FromFile(IO.Path.Combine(IO.Path.Combine(mdlCommon.GetAppPath(), "images"), ERROR_IMG))
            frame = Image.FromFile(IO.Path.Combine(IO.Path.Combine(mdlCommon.GetAppPath(), "images"), "frame.png"))
        End Try

        thumb.Image = pic

        ' ref is a vertically flipped copy, drawn beneath the thumbnail as its reflection.
        ref = pic.Clone

        ref.RotateFlip(RotateFlipType.RotateNoneFlipY)

        thumbLoaded = True


    End Sub

    Public Sub myPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If thumbLoaded Then
            ' The reflection starts one pixel below the thumb at the same size. For a thumb at
            ' y=10 with height 90, it starts at y=101, with the frame over it and a black fill
            ' after the frame.
            e.Graphics.DrawImage(ref, thumb.Location.X, thumb.Location.Y + thumb.Height + 1, thumb.Width, thumb.Height)
            e.Graphics.DrawImage(frame, thumb.Location.X - 1, thumb.Location.Y + thumb.Height + 1, frame.Width, frame.Height)
            e.Graphics.FillRectangle(Brushes.Black, thumb.Location.X - 1, thumb.Location.Y + thumb.Height + 1 + frame.Height, thumb.Width + 2, thumb.Height)

        End If

        ' Each pass draws one pixel further out, just outside the thumb. For i=1 the rectangle is
        ' x=Left-1 and width Width+1, spanning Left-1 to Left+Width. For i=3 it spans Left-3 to
        ' Left+Width+2, three pixels out on each side.
        For i = 1 To borderWidth
            e.Graphics.DrawRectangle(borderColour, New Rectangle(thumb.Left - i, thumb.Top - i, thumb.Width + ((i - 1) * 2) + 1, thumb.Height + ((i - 1) * 2) + 1))
        Next i
    End Sub

    Public Sub changeNameStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles vidName.Click, RenameEntryToolStripMenuItem.Click
        ' Swaps the label for the text box and puts the caret after the existing name.
        nameTextBox.Text = vidName.Text
        vidName.Visible = False
        nameTextBox.Visible = True
        nameTextBox.Focus()
        nameTextBox.Select(nameTextBox.Text.Length, 0)

    End Sub

    Public Sub nameChanging(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nameTextBox.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call cancelNameChange()
        ElseIf e.KeyCode = Keys.Enter Then
            ' A Nothing sender tells saveNameChange to move focus back to the label.
            Call saveNameChange(Nothing, Nothing)
        End If
    End Sub

    Public Sub cancelNameChange()
        nameTextBox.Text = ""
        nameTextBox.Visible = False
        vidName.Visible = True

    End Sub

    Public Sub saveNameChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles nameTextBox.Leave
        ' Hiding the box after a save or cancel fires Leave and LostFocus too, so this guard makes
        ' those later calls do nothing.
        If nameTextBox.Visible = False Then
            Exit Sub
        End If

        ' Line breaks are removed and each "|" becomes a space, so "a|b" is stored as "a b".
        vidName.Text = nameTextBox.Text.Replace(vbCrLf, "").Replace("|", " ")

        vidName.Visible = True
        nameTextBox.Visible = False


        If sender Is Nothing Then
            vidName.Focus()
        End If

        ' The new name is saved against the video path held in Tag.
        Call updateLibraryName(CStr(Me.Tag), vidName.Text)

    End Sub

    Public Sub watchVid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WatchVideoToolStripMenuItem.Click

        Dim video As Preview
        video = New Preview()

        Dim file As String = CStr(Me.Tag)

        ' A missing file is dropped from the library instead of being previewed.
        If IO.File.Exists(file) Then
            video.ShowPreview(file)
        Else
            MessageBox.Show("Unfortunately, the file could not be found: " & vbCrLf & file & vbCrLf & vbCrLf & "The file has been removed from the library.", "File Missing", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call updateLibraryRemove(file)
            RaiseEvent reshufflePlease()
        End If

    End Sub

    Public Sub removeVid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveEntryToolStripMenuItem.Click

        Dim myResult As DialogResult
        myResult = MessageBox.Show("Are you sure you wish to remove this Video from the Library?" & vbCrLf & vbCrLf & "This does not delete the video file from your computer.", "Remove Video", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)


        ' Only Yes removes the entry; the file on disk stays.
        If myResult = Windows.Forms.DialogResult.Yes Then
            Call updateLibraryRemove(CStr(Me.Tag))
            RaiseEvent reshufflePlease()

        End If

    End Sub

    Private Sub nameTextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nameTextBox.LostFocus
        saveNameChange(sender, e)

    End Sub

    Private Sub ThumbDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thumb.DoubleClick
        watchVid(sender, e)
    End Sub

    Private Sub DeleteCompletelyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCompletelyMenuItem.Click
        Dim myResult As DialogResult
        myResult = MessageBox.Show("Are you sure you wish to delete this video from the library AND the computer?" & vbCrLf & vbCrLf & "You will not be able to recover this file once it has been deleted.", "Remove File", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

        If myResult = Windows.Forms.DialogResult.Yes Then
            ' The entry is removed and the event raised after the delete, so a failed delete
            ' leaves the file listed.
            Try
                ' A file that is already gone is not an error; its entry is still removed.
                If IO.File.Exists(CStr(Me.Tag)) Then
                    IO.File.Delete(CStr(Me.Tag))
                End If
                Call updateLibraryRemove(CStr(Me.Tag))
                RaiseEvent reshufflePlease()
            Catch ex As Exception
                MessageBox.Show("There was an error while trying to delete the file : " & ex.Message, "Error Deleting File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If
    End Sub
End Class
