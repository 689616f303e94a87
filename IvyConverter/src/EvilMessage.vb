''' <summary>
''' Shows a modal message whose OK button unlocks after a countdown. The caption-and-message
''' constructor fits the form to the wrapped text, sets the icon and shows itself, returning only
''' once the dialog closes. Each timer tick lowers the count kept in the timer's Tag and shows it on
''' the button; at zero the timer stops and enables OK. Closing is refused while the timer runs.
''' </summary>
Public Class EvilMessage

#Region "Timer"
    Private Sub tmrCloseAllow_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCloseAllow.Tick
        tmrCloseAllow.Tag -= 1
        Me.btnOK.Text = "OK (" & tmrCloseAllow.Tag & ")"
        If tmrCloseAllow.Tag <= 0 Then
            tmrCloseAllow.Enabled = False
            Me.btnOK.Text = "OK"
            Me.btnOK.Enabled = True
        End If
    End Sub

#End Region

    Private Sub EvilMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = tmrCloseAllow.Enabled
    End Sub

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal FormCaption As String, ByVal FormMessage As String)

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = FormCaption
        Me.lblMessage.Text = FormMessage

        Try

            Dim tHeight As Integer
            Using g As Graphics = CreateGraphics()
                tHeight = g.MeasureString(FormMessage, lblMessage.Font, lblMessage.Width).Height
            End Using
            ' The label never shrinks: with a 40-pixel label, a 70-pixel measure grows it by 35
            ' (70 plus 5 padding), while a 30-pixel measure leaves sizeChange at 0.
            If tHeight > lblMessage.Height Then tHeight += 5 Else tHeight = lblMessage.Height
            Dim sizeChange As Integer = tHeight - lblMessage.Height
            With lblMessage
                .Height += sizeChange
                btnOK.Top += sizeChange
                Me.Height += sizeChange
            End With

        Catch ex As Exception

        End Try

        Me.Icon = getAppIcon()
        Me.ShowDialog()


    End Sub

    Private Sub EvilMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
