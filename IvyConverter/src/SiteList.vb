''' <summary>
''' The painted list of site plugins under the summary list: a row per plugin with its icon and name. A click on a
''' row raises SiteClick with the plugin's name.
''' </summary>
Public Class SiteList
    Inherits UserControl

    Public Event SiteClick(ByVal pluginName As String)

    Friend Structure SiteRow
        Dim pluginName As String
        Dim niceName As String
        Dim icon As Image
    End Structure

    ''' <summary>
    ''' Row i is drawn and hit-tested at top 3 + i * RowHeight, so the list order is the order of
    ''' the addControl calls.
    ''' </summary>
    Friend ReadOnly rows As New List(Of SiteRow)
    ''' <summary>
    ''' -1 means no row is under the mouse. clear and OnMouseLeave reset it so no stale highlight
    ''' stays.
    ''' </summary>
    Private lastOver As Integer = -1
    Private Const RowHeight As Integer = 22

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Sub clear()
        rows.Clear()
        lastOver = -1
    End Sub

    Public Sub addControl(ByVal pluginName As String, ByVal iconPath As String)
        ' niceName starts as the plugin name, so a row still has a label if the lookup below
        ' throws.
        Dim row As New SiteRow With {.pluginName = pluginName, .niceName = pluginName}
        Try
            row.niceName = PluginBase.PluginBase.getPluginNiceName(pluginName)
        Catch ex As Exception
        End Try
        Try
            row.icon = Image.FromFile(iconPath)
        Catch ex As Exception
        End Try
        rows.Add(row)
    End Sub

    ''' <summary>
    ''' clear and addControl do not invalidate, so callers call this after changing the rows.
    ''' </summary>
    Public Sub repaint()
        Invalidate()
    End Sub

    Private Function overItem(ByVal y As Integer) As Integer
        ' Rows start 3 px down. For example, y = 3 to 24 gives row 0 and y = 25 gives row 1.
        Dim index As Integer = (y - 3) \ RowHeight
        ' VB's \ truncates toward zero, so y = 2 would give (-1) \ 22 = 0. The y < 3 check stops
        ' that from hitting row 0.
        If y < 3 OrElse index >= rows.Count Then Return -1
        Return index
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
        e.Graphics.FillRectangle(Brushes.White, 1, 1, Width - 2, Height - 2)
        For i As Integer = 0 To rows.Count - 1
            Dim top As Integer = 3 + i * RowHeight
            If i = lastOver Then e.Graphics.FillRectangle(Brushes.Gainsboro, 2, top, Width - 4, RowHeight - 2)
            If rows(i).icon IsNot Nothing Then e.Graphics.DrawImage(rows(i).icon, 4, top + 2, 16, 16)
            TextRenderer.DrawText(e.Graphics, rows(i).niceName, Font, New Rectangle(24, top, Width - 28, RowHeight - 2), Color.Black, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim overIndex As Integer = overItem(e.Y)
        ' The cursor is changed and the control repainted only when the hovered row changes, not
        ' on every move.
        If overIndex <> lastOver Then
            lastOver = overIndex
            Cursor = If(overIndex >= 0, Cursors.Hand, Cursors.Default)
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        lastOver = -1
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' The row is taken from the release position, so a press on one row and a release on
        ' another clicks the second.
        Dim clicked As Integer = overItem(e.Y)
        If clicked >= 0 Then RaiseEvent SiteClick(rows(clicked).pluginName)
    End Sub
End Class
