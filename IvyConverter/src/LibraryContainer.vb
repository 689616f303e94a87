''' <summary>
'''LibraryContainer.vb, used to contain the main library of 
'''items within the Ivy core. It needs extensive testing to make sure 
'''it works for large libraries (700 movies etc).
''' </summary>
''' <remarks></remarks>
Public Class LibraryContainer
    'Variables to help reposition/track control layouts
    Dim lastTop As Integer = 0
    Dim lastLeft As Integer = 0
    'Total Width of an Item
    Dim itemWidth As Integer = 288  'Init dummy value
    ''' <summary>
    ''' -1 never equals a computed count, so the first check always reports a change.
    ''' </summary>
    Dim itemsPerRow As Integer = -1

    ''' <summary>
    '''Occurs when the GridControl form is loaded. Centers the "No
    '''Videos Yet" text in the middle of screen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Center 'No Movies in Library'
        noVideos.Left = Me.Width / 2 - noVideos.Width / 2
        noVideos.Top = Me.Height / 2 - noVideos.Height / 2
    End Sub
    ''' <summary>
    '''Clears all the items in the GridControl
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' A copy is walked, as each disposed item leaves the panel's collection. The "No Videos"
        ' label is kept, and put back after the panel is cleared.
        For Each item As Control In Me.itemPanel.Controls.Cast(Of Control).ToArray()
            If item IsNot noVideos Then item.Dispose()
        Next
        itemPanel.Controls.Clear()
        itemPanel.Controls.Add(noVideos)
        ' Resetting the cursor makes the next AddControl start at the top left.
        lastTop = 0
        lastLeft = 0
        noVideos.Visible = True
    End Sub

    ''' <summary>
    ''' Places a new item in the grid and shows it.
    ''' </summary>
    ''' <param name="newC">The item to be added</param>
    ''' <remarks></remarks>
    Public Sub AddControl(ByVal newC As Control)
        ' The position is set before the control joins the panel, so it follows the last placed
        ' item.
        SetNextLoc(newC)
        newC.Visible = True
        itemPanel.Controls.Add(newC)
        noVideos.Visible = False
    End Sub

    ''' <summary>
    ''' Takes the user control and resizes it if it is too wide to fit in the grid, or arranges
    ''' the movies neatly within the available space (based on available space). 
    ''' </summary>
    ''' <param name="newC"> The item to be resized/arranged</param>
    ''' <remarks></remarks>
    Private Sub SetNextLoc(ByRef newC As Control)
        ' An item that would cross the right edge starts a new row one item-height down. Rows
        ' assume every item has the new item's height. With a panel 665 wide and items 288 wide,
        ' items go at 0 and 288. A third would end at 864, so it wraps to 0.
        If (lastLeft + newC.Width) > Me.itemPanel.Width Then
            newC.Left = 0
            lastTop = lastTop + newC.Height
        Else
            newC.Left = lastLeft
        End If
        newC.Top = lastTop
        ' lastLeft is stored before the scroll offset is applied, so it stays in unscrolled layout
        ' coordinates.
        lastLeft = newC.Left + newC.Width
        'Offset for scrollbar
        newC.Left += itemPanel.AutoScrollPosition.X
        newC.Top += itemPanel.AutoScrollPosition.Y
        'Store this w/idth
        itemWidth = newC.Width
        'What the hell, store this too
        itemsPerRow = Math.Floor((Me.itemPanel.Width / itemWidth))

    End Sub

    ''' <summary>
    ''' This function is used to track when controls need to be reshuffled to fit better. 
    ''' It measures the space available and the items on screen, and determines if they should 
    ''' be reshuffled: So whenever we call this function, the boolean would equal that there
    ''' are enough UserControl items on screen to more than fill up the layout width. 
    ''' </summary>
    ''' <returns>Whether or not to reshuffle the UserControls onscreen</returns>
    ''' <remarks></remarks>
    Function IsReshufflingAGoodIdea() As Boolean
        ' The item count per row changes only when the floor of the quotient changes. A width of
        ' 665 over 288 gives 2. Widening to 900 gives 3 and triggers a reshuffle.
        If (Math.Floor(Me.itemPanel.Width / itemWidth)) <> itemsPerRow Then
            'number of items we can put on this row of the layout has changed
            itemsPerRow = Math.Floor((Me.itemPanel.Width / itemWidth))
            'Reshuffle order
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' In the event that the order of UserControls in the ctrlLibraryContainer.itemPanel need to
    ''' be reshuffled, then this function reshuffles it. 
    ''' </summary>
    ''' <remarks></remarks>
    Sub ReshuffleControls()
        ' Every item is laid out again from the top left, in collection order.
        lastLeft = 0
        lastTop = 0
        Dim newC As Control
        For control As Integer = 0 To itemPanel.Controls.Count - 1
            newC = Me.itemPanel.Controls(control)
            'Don't move the "No Videos Yet" text
            If newC.Name <> noVideos.Name Then
                ' The label is skipped so it keeps its centred position.
                SetNextLoc(newC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes sure that the scrollbar includes latest addition.
    ''' </summary>
    ''' <remarks></remarks>
    Sub FixScrollbar()
        ' Any exception here, such as indexing an empty collection, is ignored.
        Try
            'Assume that to bring the last control to be added into veiw also
            ' brings those controls that have been added before it into view.
            'This is generally true, unless window gets really really tiny...
            Dim lastV As Control = Me.itemPanel.Controls(Me.itemPanel.Controls.Count - 1)
            Me.itemPanel.ScrollControlIntoView(lastV)
            ' The last item is scrolled into view first, then the view returns to the first item.
            Me.itemPanel.ScrollControlIntoView(Me.itemPanel.Controls(0))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resizes the GridControl form if needed. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        'This function is used to track when controls need to be reshuffled to fit better. 
        If IsReshufflingAGoodIdea() Then
            Me.ReshuffleControls()

        End If
        'Center "No Movies in Carousel"
        If Me.noVideos.Visible Then
            ' The result is rounded when assigned to an Integer. For example, 665 / 2 - 209 / 2 =
            ' 228.
            Me.noVideos.Left = Me.Width / 2 - noVideos.Width / 2
            Me.noVideos.Top = Me.Height / 2 - noVideos.Height / 2
        End If

    End Sub

    Private Sub itemPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles itemPanel.Click
        Me.Focus()
    End Sub
End Class
