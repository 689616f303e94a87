' A progress bar that lets the base control paint first, then draws the current percentage as
' black text centred over the bar.
Imports System.Drawing
Public Class clsCustomProgress
    Inherits ProgressBar

#Region "Available Code"
    'Constants for API
    Const WM_PAINT As Int32 = 15

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'First let the ProgressBar draw itself
        MyBase.WndProc(m)

        'Then draw the text ourself
        If (m.Msg = WM_PAINT) Then
            Dim g As Graphics = Me.CreateGraphics()
            ' For example, Value 30 with Maximum 120 gives 0.25, which becomes 25 after CInt and
            ' is shown as "25%".
            Dim text As String = CInt((CDbl(Me.Value) / CDbl(Me.Maximum)) * 100).ToString + "%"
            Dim len As SizeF = g.MeasureString(text, Me.Font, Me.Width)
            Dim x As Single = CSng(Me.Width / 2 - len.Width / 2)
            Dim y As Single = CSng(Me.Height / 2 - len.Height / 2)
            g.DrawString(text, Me.Font, Brushes.Black, x, y)
            g.Dispose()
        End If
    End Sub
#End Region
End Class
