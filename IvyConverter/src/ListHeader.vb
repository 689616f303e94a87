Public Class ListHeader

    ' Global variables
    Dim headerBack As Image
    Dim headerDownBack As Image
    Dim headerDownLeft As Image
    Dim headerDownRight As Image
    Dim headerHoverBack As Image
    Dim headerHoverLeft As Image
    Dim headerHoverRight As Image
    Dim indicatorUp As Image
    Dim indicatorDown As Image
    ''' <summary>
    ''' 0 (the starting value) and -1 both mean nothing is selected. Real indices start at 1.
    ''' </summary>
    Dim selectedButton As Integer
    Dim hoverButton As Integer
    ''' <summary>
    ''' -1 means no button has been placed yet. Otherwise it is the X of the leftmost button, and
    ''' the next button goes to its left.
    ''' </summary>
    Dim curLeft As Integer = -1
    Const padText As Integer = 6

    Private curIndicator As IndicatorType
    ''' <summary>
    ''' One-based Collection of ButtonType values, kept in the order added. The first button added
    ''' is the rightmost.
    ''' </summary>
    Private buttonCollection As New Collection
    ''' <summary>
    ''' Keyed by tag for ButtonExists. Tags must be unique, because Collection.Add rejects a
    ''' repeated key.
    ''' </summary>
    Private buttonsLoaded As New Collection
    'Indicator Type Types
    Enum IndicatorType
        IndicatorUp = 0
        IndicatorDown = 1
    End Enum
    'Button Types
    Private Structure ButtonType
        Dim Text As String
        Dim tag As String
        Dim drawRect As Rectangle
        Dim textWidth As Integer
        Dim allowSelect As Boolean
    End Structure
    'Button Clicked Event
    Public Event ButtonClick(ByVal ButtonText As String, ByVal buttonTag As String, ByVal SortType As IndicatorType)

    ''' <summary>
    ''' Initializes Each Global Image
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitImages()
        Dim imgLoc As String = System.IO.Path.Combine(Application.StartupPath, "images")
        ' The first failed load stops the rest and is swallowed. Images loaded before it stay set,
        ' and the later ones stay Nothing.
        Try
            headerBack = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerBack.png"))
            headerDownBack = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerDownBack.png"))
            headerDownLeft = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerDownLeft.png"))
            headerDownRight = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerDownRight.png"))
            headerHoverBack = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerHoverBack.png"))
            headerHoverRight = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerHoverRight.png"))
            headerHoverLeft = Image.FromFile(System.IO.Path.Combine(imgLoc, "headerHoverLeft.png"))

            indicatorUp = Image.FromFile(System.IO.Path.Combine(imgLoc, "IndicatorUp.png"))
            indicatorDown = Image.FromFile(System.IO.Path.Combine(imgLoc, "IndicatorDown.png"))
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Needs the header images loaded, since the width and height come from headerHoverLeft and
    ''' headerHoverBack. Buttons are laid out from right to left.
    ''' </summary>
    Public Sub AddButton(ByVal buttonText As String, ByVal buttonTag As String, Optional ByVal AllowSelect As Boolean = True)
        ' When a button is added to the listheader
        ' Create a group of rectangles to draw the button to the form
        ' The first two rectangles will be allocated for the left/right edge of the button
        ' The third rectangle will be used to draw and highlight the button

        ' First we need to get how many buttons are loaded in, and how big a button needs to be
        Dim gButtonRect As Rectangle
        Dim gButtonType As New ButtonType
        Dim g As Graphics = Me.CreateGraphics
        ' Add information about the button
        gButtonType.Text = buttonText
        gButtonType.tag = buttonTag
        gButtonType.allowSelect = AllowSelect

        ' Get the text width of the string
        Dim textSize As SizeF = g.MeasureString(buttonText, Me.Font)
        g.Dispose()

        ' Stored as Integer so Resize can rebuild the rectangle without a Graphics object.
        gButtonType.textWidth = textSize.Width

        ' Now that we have the string size of the button, create the rectangle area
        If curLeft = -1 Then
            curLeft = Me.ClientSize.Width
        End If

        ' Set the width of the rectangle to be the string size + padding text +2 sides of button 
        gButtonRect.Width = textSize.Width + padText + (headerHoverLeft.Width * 2)
        ' Leaves a 2 px gap. With a client width of 300, text 40 wide and edges 5 wide, Width = 40
        ' + 6 + 10 = 56 and X = 300 - 56 - 2 = 242.
        gButtonRect.X = (curLeft - gButtonRect.Width) - 2
        curLeft = gButtonRect.X
        gButtonRect.Y = ((Me.Height - headerHoverBack.Height) / 2) + 1
        gButtonRect.Height = headerHoverBack.Height
        gButtonType.drawRect = gButtonRect
        ' The group of rectangles for the button should be created
        buttonCollection.Add(gButtonType)
        buttonsLoaded.Add(buttonTag, buttonTag)
    End Sub

    Public Function ButtonExists(ByVal str As String) As Boolean
        Return buttonsLoaded.Contains(str)
    End Function

    ''' <summary>
    ''' Determines which button the mouse has clicked
    ''' </summary>
    ''' <returns>Button number</returns>
    ''' <remarks></remarks>
    Private Function WhichButton(ByVal e As System.Windows.Forms.MouseEventArgs) As Integer
        ' Run through the buttonCollection, check to see if any rectangle areas collide with click position
        ' Return the button number if it collides. Otherwise return -1
        Dim cButton As ButtonType
        Dim i As Integer
        Dim cCount As Integer = buttonCollection.Count

        ' Returns the first hit. Buttons that do not allow selection are never hit, so they get no
        ' hover and no clicks.
        For i = 1 To cCount

            cButton = buttonCollection.Item(i)
            If cButton.drawRect.Contains(e.Location) And cButton.allowSelect Then
                ' Only switches between Default and Hand, so any other cursor set by a caller is
                ' left alone.
                If Me.Cursor = Cursors.Default Then
                    Me.Cursor = Cursors.Hand
                End If
                Return i
            End If

        Next

        If Me.Cursor = Cursors.Hand Then
            Me.Cursor = Cursors.Default
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Clears the current buttons in the headerRow
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearButtons()
        buttonCollection.Clear()
        buttonsLoaded.Clear()
        selectedButton = -1
        hoverButton = -1
        curLeft = -1
        Me.Invalidate()
    End Sub

    Public Sub ClearSelection()
        selectedButton = -1
        curIndicator = IndicatorType.IndicatorUp
        Me.Invalidate()
    End Sub

    Private Sub ListHeader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' initialize our global images
            InitImages()
        Catch ex As Exception

        End Try
    End Sub

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' This code helps reduce the flicker effect that comes with buttons/stuff 
        ' without adding a slow event such as onPaint
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' With double buffering and all painting in WM_PAINT, the whole header is drawn off
        ' screen. ResizeRedraw repaints all of it on every size change.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private Sub ListHeader_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        ' When the mouse leaves the control, don't hover any controls
        hoverButton = -1
        Me.Invalidate()
    End Sub

    Private Sub ListHeader_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Mouse Move event
        Dim newHover = WhichButton(e)

        If newHover <> hoverButton Then
            hoverButton = newHover
            Me.Invalidate()
        End If
    End Sub

    Private Sub ListHeader_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Mouse up event to set the button down
        Dim clickButton As Integer = WhichButton(e)
        If clickButton = selectedButton Then
            ' Clicking the selected button again flips between IndicatorUp (0) and IndicatorDown
            ' (1). A click on empty space counts as the same "button" when nothing is selected.
            curIndicator = 1 - curIndicator
        Else
            selectedButton = clickButton
            curIndicator = IndicatorType.IndicatorUp
        End If
        Me.Invalidate()

        ' A click outside every button clears the selection and raises no event.
        If selectedButton > 0 Then
            Dim clickedButton As ButtonType
            clickedButton = buttonCollection.Item(selectedButton)
            RaiseEvent ButtonClick(clickedButton.Text, clickedButton.tag, curIndicator)
        End If
    End Sub

    Private Sub ListHeader_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Nothing is drawn until the images have loaded.
        If headerDownLeft Is Nothing Then Exit Sub
        Dim cButton As ButtonType
        Dim i As Integer
        Dim x As Integer
        Dim n As Integer
        Dim cLeft As Image
        Dim cRight As Image
        Dim cBack As Image
        Dim strFmt As New StringFormat()
        strFmt.Alignment = StringAlignment.Center

        ' Draw the main image
        ' Background header is drawn twice as long for our own resizing
        ' The background will work correctly as long as the width of the background 
        ' is always bigger than the header
        e.Graphics.DrawImage(headerBack, 0, 0, Me.ClientSize.Width * 2, Me.ClientSize.Height)

        ' Draw background
        Using backPen As New Pen(Me.BackColor)
            e.Graphics.DrawRectangle(backPen, 0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
        End Using

        ' Draw the foreground images
        ' Run through the global buttonCollection, and draw each individual button and its label
        Dim strBrush As Brush
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        For n = 1 To buttonCollection.Count
            ' Get Button information
            cButton = buttonCollection.Item(n)

            ' Get information about how our button should look
            If hoverButton = n Then
                ' Button is hovered
                ' Set images to the hover images
                cLeft = headerHoverLeft
                cRight = headerHoverRight
                cBack = headerHoverBack
                strBrush = New SolidBrush(Color.White)
            ElseIf selectedButton = n Then
                ' Button is pressed
                ' Set images to the down images
                cLeft = headerDownLeft
                cRight = headerDownRight
                cBack = headerDownBack
                strBrush = New SolidBrush(Color.White)
            Else
                ' Set images to be empty
                cLeft = Nothing
                cRight = Nothing
                cBack = Nothing
                If cButton.allowSelect = False Then
                    strBrush = New SolidBrush(Color.Black)
                Else
                    strBrush = New SolidBrush(Me.ForeColor)
                End If

            End If

            ' Draw Button
            ' Draw left side of the button
            x = cButton.drawRect.X
            ' All edge widths come from the down images, while AddButton sizes buttons from the
            ' hover images. Both sets need the same edge width.
            i = headerDownLeft.Width
            If Not cLeft Is Nothing Then e.Graphics.DrawImage(cLeft, x, cButton.drawRect.Y, i, cLeft.Height)

            ' Draw background
            x += i
            i = cButton.drawRect.Width - (2 * i)
            ' cBack is only set together with cLeft, so cLeft is not Nothing here.
            If Not cBack Is Nothing Then e.Graphics.DrawImage(cBack, x, cButton.drawRect.Y, i, cLeft.Height)

            ' Draw text
            Dim strLoc As New Rectangle
            strLoc.X = x + 1
            strLoc.Width = i
            strLoc.Y = cButton.drawRect.Y + 1
            strLoc.Height = cButton.drawRect.Height
            e.Graphics.DrawString(cButton.Text, Me.Font, strBrush, strLoc)
            strBrush.Dispose()

            ' Draw right side of the button
            x += i
            i = headerDownRight.Width
            If Not cRight Is Nothing Then e.Graphics.DrawImage(cRight, x, cButton.drawRect.Y, i, headerDownLeft.Height)

            ' Draw indicator if this is selected
            If selectedButton = n Then
                If curIndicator = 1 Then
                    ' x is now the start of the right edge, so the indicator sits 5 px into the
                    ' label area.
                    e.Graphics.DrawImage(indicatorDown, x - 5, cButton.drawRect.Y + 5, indicatorDown.Width, indicatorDown.Height)
                Else
                    e.Graphics.DrawImage(indicatorUp, x - 5, cButton.drawRect.Y + 3, indicatorUp.Width, indicatorUp.Height)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Resize function
    ''' </summary>
    ''' <remarks>Readjusts all buttons to be at the right most position of the header</remarks>
    Private Sub ListHeader_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim cButton As ButtonType
        Dim gButtonRect As Rectangle
        ' Re-adjust all buttons to go as far right as possible
        curLeft = Me.ClientSize.Width
        ' Re-adjust buttonCollection
        Dim newButtons As New Collection
        ' Rebuilds the collection because each cButton is a copy, and setting its drawRect does
        ' not change the stored item. The order stays the same, so the first button added stays
        ' rightmost.
        For Each cButton In buttonCollection
            ' Adjust button
            gButtonRect.Width = cButton.textWidth + padText + (headerHoverLeft.Width * 2)
            gButtonRect.X = (curLeft - gButtonRect.Width) - 2
            ' Leaves curLeft at the leftmost button, so a later AddButton continues from there.
            curLeft = gButtonRect.X
            gButtonRect.Y = ((Me.Height - headerHoverBack.Height) / 2) + 1
            gButtonRect.Height = headerHoverBack.Height
            cButton.drawRect = gButtonRect

            ' Replace buttonCollection with this new button
            newButtons.Add(cButton)
        Next
        ' replace old buttons
        buttonCollection.Clear()
        For Each cButton In newButtons
            buttonCollection.Add(cButton)
        Next
        newButtons = Nothing
    End Sub

End Class
