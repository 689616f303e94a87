' Stand-in for MRG.Controls.UI.LoadingCircle, a third-party control that can't be had here: written from the Client's
' use of it (Client.loadingIndicator). While Active is True it draws a spinning circle of spokes; False stops it.
Public Class LoadingCircle
    Inherits Control

    Private WithEvents spinTimer As New Timer With {.Interval = 80}
    Private spoke As Integer
    Private p_active As Boolean
    Private Const Spokes As Integer = 12

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub

    Public Property Active() As Boolean
        Get
            Return p_active
        End Get
        Set(ByVal value As Boolean)
            p_active = value
            spinTimer.Enabled = value
            Invalidate()
        End Set
    End Property

    Private Sub spinTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles spinTimer.Tick
        spoke = (spoke + 1) Mod Spokes
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not p_active Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim centre As New PointF(Width / 2.0F, Height / 2.0F)
        Dim outer As Single = Math.Min(Width, Height) / 2.0F - 2
        Dim inner As Single = outer / 2
        For i As Integer = 0 To Spokes - 1
            ' the newest spoke darkest, the older ones fading
            Dim age As Integer = (spoke - i + Spokes) Mod Spokes
            Using p As New Pen(Color.FromArgb(255 - age * 255 \ Spokes, ForeColor), Math.Max(2.0F, outer / 6))
                Dim angle As Double = i * 2 * Math.PI / Spokes
                e.Graphics.DrawLine(p, centre.X + CSng(Math.Cos(angle) * inner), centre.Y + CSng(Math.Sin(angle) * inner), _
                    centre.X + CSng(Math.Cos(angle) * outer), centre.Y + CSng(Math.Sin(angle) * outer))
            End Using
        Next
    End Sub
End Class
