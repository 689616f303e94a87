''' <summary>
''' An image button: draws images\&lt;imageName&gt;_normal.png, and images\&lt;imageName&gt;_over.png while the mouse is over
''' it. A click raises the control's Click event.
''' </summary>
Public Class SimpleButton
    Inherits UserControl

    Private p_imageName As String = ""
    Private normalImage As Image
    Private overImage As Image
    Private mouseIsOver As Boolean

    Public Sub New()
        ' User painting with double buffering stops flicker, and ResizeRedraw repaints the whole
        ' control on every resize, because OnPaint stretches the image to the full size.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        Cursor = Cursors.Hand
    End Sub

    Public Property imageName() As String
        Get
            Return p_imageName
        End Get
        Set(ByVal value As String)
            p_imageName = value
            ' Both images are reloaded on every set, so changing the name switches the pair at
            ' once. A missing file leaves that image as Nothing rather than throwing.
            normalImage = LoadImage(value & "_normal.png")
            overImage = LoadImage(value & "_over.png")
            Invalidate()
        End Set
    End Property

    Private Shared Function LoadImage(ByVal fileName As String) As Image
        Try
            Return Image.FromFile(IO.Path.Combine(GetAppPath(), "images", fileName))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        mouseIsOver = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        mouseIsOver = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Without an over image the normal one is drawn on hover too. If both are Nothing, only
        ' the background shows.
        Dim img As Image = If(mouseIsOver AndAlso overImage IsNot Nothing, overImage, normalImage)
        If img IsNot Nothing Then e.Graphics.DrawImage(img, 0, 0, Width, Height)
    End Sub
End Class
