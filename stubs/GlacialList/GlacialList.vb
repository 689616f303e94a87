' Stand-in for GlacialComponents.Controls.GlacialList, a third-party list control that can't be had here: written from
' its callers (mdlListFunctions, mdlDownloadListFunctions, Client) with only the members they use. Rows of cells under
' named columns (zero-width columns hidden), an optional header, text of several lines, images from ImageList,
' controls shown in cells, a vertical scrollbar, selection by click with Ctrl and Shift, and sorting by a column.

Public Enum SortDirections
    SortAscending
    SortDescending
End Enum

Public Class GLColumn
    Public Name As String
    Public TextAlignment As ContentAlignment = ContentAlignment.MiddleLeft
    Public LastSortState As SortDirections = SortDirections.SortDescending
    Friend Owner As GlacialList
    Private p_width As Integer

    Public Property Width() As Integer
        Get
            Return p_width
        End Get
        Set(ByVal value As Integer)
            p_width = value
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Set
    End Property
End Class

Public Class GLColumnCollection
    Implements IEnumerable
    Private ReadOnly list As New List(Of GLColumn)
    Private ReadOnly owner As GlacialList

    Friend Sub New(ByVal owner As GlacialList)
        Me.owner = owner
    End Sub

    Public Sub Clear()
        list.Clear()
        owner.Invalidate()
    End Sub

    Public Function Add(ByVal name As String, ByVal width As Integer) As GLColumn
        Dim column As New GLColumn With {.Name = name, .Owner = owner}
        column.Width = width
        list.Add(column)
        Return column
    End Function

    ''' <summary>-1 when no column has that name.</summary>
    Public Function GetColumnIndex(ByVal name As String) As Integer
        Return list.FindIndex(Function(c) c.Name = name)
    End Function

    Default Public ReadOnly Property Item(ByVal name As String) As GLColumn
        Get
            Return list(GetColumnIndex(name))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As GLColumn
        Get
            Return list(index)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return list.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return list.GetEnumerator()
    End Function
End Class

Public Class GLSubItem
    Public ImageAlignment As HorizontalAlignment = HorizontalAlignment.Left
    Public Tag As Object
    Friend Owner As GLItem
    Private p_text As String = ""
    Private p_imageIndex As Integer = -1
    Private p_control As Control
    Private p_controlAndText As Boolean

    Public Property Text() As String
        Get
            Return p_text
        End Get
        Set(ByVal value As String)
            p_text = If(value, "")
            Changed()
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return p_imageIndex
        End Get
        Set(ByVal value As Integer)
            p_imageIndex = value
            Changed()
        End Set
    End Property

    ''' <summary>A control shown in the cell; with ControlAndText the text is drawn beside it.</summary>
    Public Property Control() As Control
        Get
            Return p_control
        End Get
        Set(ByVal value As Control)
            Dim list As GlacialList = ListOf()
            If p_control IsNot Nothing AndAlso list IsNot Nothing Then list.Controls.Remove(p_control)
            p_control = value
            If p_control IsNot Nothing AndAlso list IsNot Nothing Then
                p_control.Visible = False
                list.Controls.Add(p_control)
            End If
            Changed()
        End Set
    End Property

    Public Property ControlAndText() As Boolean
        Get
            Return p_controlAndText
        End Get
        Set(ByVal value As Boolean)
            p_controlAndText = value
            Changed()
        End Set
    End Property

    Friend Function ListOf() As GlacialList
        If Owner Is Nothing Then Return Nothing
        Return Owner.Owner
    End Function

    Private Sub Changed()
        Dim list As GlacialList = ListOf()
        If list IsNot Nothing Then list.Invalidate()
    End Sub
End Class

Public Class GLSubItemCollection
    Implements IEnumerable
    Private ReadOnly list As New List(Of GLSubItem)
    Private ReadOnly owner As GLItem

    Friend Sub New(ByVal owner As GLItem)
        Me.owner = owner
    End Sub

    Public Function Add(ByVal subItem As GLSubItem) As Integer
        subItem.Owner = owner
        list.Add(subItem)
        Return list.Count - 1
    End Function

    ''' <summary>A cell past the ones added reads as a new empty cell, as a row with fewer cells than columns shows.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As GLSubItem
        Get
            While list.Count <= index
                Add(New GLSubItem)
            End While
            Return list(index)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return list.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return list.GetEnumerator()
    End Function
End Class

Public Class GLItem
    Public Tag As Object
    Public ReadOnly SubItems As GLSubItemCollection
    Friend Owner As GlacialList
    Friend Selected As Boolean

    Public Sub New()
        SubItems = New GLSubItemCollection(Me)
    End Sub
End Class

Public Class GLItemCollection
    Implements IEnumerable
    Private ReadOnly list As New List(Of GLItem)
    Private ReadOnly owner As GlacialList

    Friend Sub New(ByVal owner As GlacialList)
        Me.owner = owner
    End Sub

    Public Function Add(ByVal item As GLItem) As Integer
        item.Owner = owner
        list.Add(item)
        For Each cell As GLSubItem In item.SubItems
            If cell.Control IsNot Nothing Then cell.Control = cell.Control
        Next
        owner.ItemsChanged()
        Return list.Count - 1
    End Function

    Public Sub Remove(ByVal item As GLItem)
        For Each cell As GLSubItem In item.SubItems
            If cell.Control IsNot Nothing Then owner.Controls.Remove(cell.Control)
        Next
        list.Remove(item)
        item.Owner = Nothing
        owner.ItemsChanged()
    End Sub

    Public Sub Clear()
        For Each item As GLItem In list.ToArray()
            Remove(item)
        Next
    End Sub

    Public Sub ClearSelection()
        For Each item As GLItem In list
            item.Selected = False
        Next
        owner.SelectionChanged()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return list.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As GLItem
        Get
            Return list(index)
        End Get
    End Property

    Public ReadOnly Property SelectedItems() As List(Of GLItem)
        Get
            Return list.FindAll(Function(i) i.Selected)
        End Get
    End Property

    Friend Function IndexOf(ByVal item As GLItem) As Integer
        Return list.IndexOf(item)
    End Function

    Friend Sub Sort(ByVal comparison As Comparison(Of GLItem))
        ' a stable sort: equal keys keep their order
        Dim sorted As List(Of GLItem) = list.Select(Function(item, position) New With {item, position}) _
            .OrderBy(Function(p) p.item, Comparer(Of GLItem).Create(comparison)).ThenBy(Function(p) p.position) _
            .Select(Function(p) p.item).ToList()
        list.Clear()
        list.AddRange(sorted)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return list.ToArray().GetEnumerator()
    End Function
End Class

Public Class GlacialList
    Inherits Control

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public ReadOnly Columns As GLColumnCollection
    Public ReadOnly Items As GLItemCollection
    Public ImageList As ImageList
    Public HeaderVisible As Boolean = True
    Private p_itemHeight As Integer = 20
    Private ReadOnly scroll As New VScrollBar
    Private anchorRow As Integer = -1
    Private Const HeaderHeight As Integer = 20

    Public Sub New()
        Columns = New GLColumnCollection(Me)
        Items = New GLItemCollection(Me)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        BackColor = Color.White
        scroll.Dock = DockStyle.Right
        scroll.Visible = False
        AddHandler scroll.ValueChanged, Sub() Invalidate()
        Controls.Add(scroll)
    End Sub

    Public Property ItemHeight() As Integer
        Get
            Return p_itemHeight
        End Get
        Set(ByVal value As Integer)
            p_itemHeight = value
            ItemsChanged()
        End Set
    End Property

    Public ReadOnly Property SelectedItems() As List(Of GLItem)
        Get
            Return Items.SelectedItems
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Items.Count
        End Get
    End Property

    ''' <summary>Rows are at least tall enough for the images of the ImageList.</summary>
    Private ReadOnly Property RowHeight() As Integer
        Get
            If ImageList IsNot Nothing Then Return Math.Max(p_itemHeight, ImageList.ImageSize.Height + 4)
            Return p_itemHeight
        End Get
    End Property

    Private ReadOnly Property Top0() As Integer
        Get
            Return If(HeaderVisible, HeaderHeight, 0)
        End Get
    End Property

    ''' <summary>Sorts the rows by the column's text, the other way from its LastSortState, and stores the new state.</summary>
    Public Sub SortColumn(ByVal index As Integer)
        Dim column As GLColumn = Columns(index)
        Dim direction As SortDirections = If(column.LastSortState = SortDirections.SortAscending, SortDirections.SortDescending, SortDirections.SortAscending)
        Dim sign As Integer = If(direction = SortDirections.SortAscending, 1, -1)
        Items.Sort(Function(a, b) sign * String.Compare(a.SubItems(index).Text, b.SubItems(index).Text, StringComparison.CurrentCulture))
        column.LastSortState = direction
        Invalidate()
    End Sub

    Friend Sub ItemsChanged()
        Dim visibleRows As Integer = Math.Max(1, (Height - Top0) \ RowHeight)
        scroll.Visible = Items.Count > visibleRows
        scroll.Maximum = Math.Max(0, Items.Count - 1)
        scroll.LargeChange = visibleRows
        If scroll.Value > scroll.Maximum Then scroll.Value = scroll.Maximum
        Invalidate()
    End Sub

    Friend Sub SelectionChanged()
        Invalidate()
        RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ItemsChanged()
    End Sub

    Private Function FirstRow() As Integer
        Return If(scroll.Visible, scroll.Value, 0)
    End Function

    Private Function RowAt(ByVal y As Integer) As Integer
        If y < Top0 Then Return -1
        Dim row As Integer = FirstRow() + (y - Top0) \ RowHeight
        Return If(row < Items.Count, row, -1)
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        Dim row As Integer = RowAt(e.Y)
        If row < 0 Then Exit Sub
        Dim item As GLItem = Items(row)
        If (ModifierKeys And Keys.Shift) = Keys.Shift AndAlso anchorRow >= 0 AndAlso anchorRow < Items.Count Then
            For i As Integer = 0 To Items.Count - 1
                Items(i).Selected = i >= Math.Min(anchorRow, row) And i <= Math.Max(anchorRow, row)
            Next
        ElseIf (ModifierKeys And Keys.Control) = Keys.Control Then
            item.Selected = Not item.Selected
            anchorRow = row
        Else
            For Each other As GLItem In Items
                other.Selected = other Is item
            Next
            anchorRow = row
        End If
        SelectionChanged()
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Not scroll.Visible Then Exit Sub
        scroll.Value = Math.Max(0, Math.Min(scroll.Maximum - scroll.LargeChange + 1, scroll.Value - Math.Sign(e.Delta) * 3))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim right As Integer = If(scroll.Visible, Width - scroll.Width, Width)
        If HeaderVisible Then
            g.FillRectangle(SystemBrushes.Control, 0, 0, right, HeaderHeight)
            Dim x As Integer = 0
            For Each column As GLColumn In Columns
                If column.Width > 0 Then
                    TextRenderer.DrawText(g, column.Name, Font, New Rectangle(x + 3, 0, column.Width - 3, HeaderHeight), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                    g.DrawLine(SystemPens.ControlDark, x + column.Width - 1, 2, x + column.Width - 1, HeaderHeight - 2)
                    x += column.Width
                End If
            Next
        End If
        Dim shown As New HashSet(Of Control)
        Dim rowHeight As Integer = Me.RowHeight
        Dim y As Integer = Top0
        For row As Integer = FirstRow() To Items.Count - 1
            If y >= Height Then Exit For
            Dim item As GLItem = Items(row)
            If item.Selected Then g.FillRectangle(SystemBrushes.Highlight, 0, y, right, rowHeight)
            Dim textColor As Color = If(item.Selected, SystemColors.HighlightText, ForeColor)
            Dim x As Integer = 0
            For c As Integer = 0 To Columns.Count - 1
                Dim column As GLColumn = Columns(c)
                If column.Width <= 0 Then Continue For
                Dim cell As New Rectangle(x, y, column.Width, rowHeight)
                DrawCell(g, item.SubItems(c), column, cell, textColor, shown)
                x += column.Width
            Next
            g.DrawLine(Pens.Gainsboro, 0, y + rowHeight - 1, right, y + rowHeight - 1)
            y += rowHeight
        Next
        For Each item As GLItem In Items
            For Each cell As GLSubItem In item.SubItems
                If cell.Control IsNot Nothing AndAlso Not shown.Contains(cell.Control) Then cell.Control.Visible = False
            Next
        Next
    End Sub

    Private Sub DrawCell(ByVal g As Graphics, ByVal subItem As GLSubItem, ByVal column As GLColumn, ByVal cell As Rectangle, ByVal textColor As Color, ByVal shown As HashSet(Of Control))
        Dim textArea As Rectangle = Rectangle.Inflate(cell, -3, -2)
        If subItem.ImageIndex >= 0 AndAlso ImageList IsNot Nothing AndAlso subItem.ImageIndex < ImageList.Images.Count Then
            Dim size As Size = ImageList.ImageSize
            Dim left As Integer = cell.Left + 2
            If subItem.ImageAlignment = HorizontalAlignment.Center Then left = cell.Left + (cell.Width - size.Width) \ 2
            If subItem.ImageAlignment = HorizontalAlignment.Right Then left = cell.Right - size.Width - 2
            g.DrawImage(ImageList.Images(subItem.ImageIndex), left, cell.Top + (cell.Height - size.Height) \ 2, size.Width, size.Height)
            If subItem.ImageAlignment = HorizontalAlignment.Left Then textArea = New Rectangle(left + size.Width + 3, textArea.Top, Math.Max(0, textArea.Right - left - size.Width - 3), textArea.Height)
        End If
        If subItem.Control IsNot Nothing Then
            Dim ctrl As Control = subItem.Control
            Dim width As Integer = If(subItem.ControlAndText, cell.Width \ 2, cell.Width) - 4
            Dim height As Integer = Math.Min(cell.Height - 4, If(ctrl.MaximumSize.Height > 0, ctrl.MaximumSize.Height, cell.Height - 4))
            ctrl.Bounds = New Rectangle(cell.Left + 2, cell.Top + (cell.Height - height) \ 2, Math.Max(1, width), Math.Max(1, height))
            ctrl.Visible = True
            shown.Add(ctrl)
            If Not subItem.ControlAndText Then Exit Sub
            textArea = New Rectangle(cell.Left + width + 8, textArea.Top, Math.Max(0, cell.Width - width - 10), textArea.Height)
        End If
        TextRenderer.DrawText(g, subItem.Text.Replace(vbCrLf, vbLf), Font, textArea, textColor, AlignmentFlags(column.TextAlignment) Or TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis)
    End Sub

    Private Shared Function AlignmentFlags(ByVal alignment As ContentAlignment) As TextFormatFlags
        Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter
        Select Case alignment
            Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                flags = flags Or TextFormatFlags.HorizontalCenter
            Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                flags = flags Or TextFormatFlags.Right
        End Select
        Return flags
    End Function
End Class
