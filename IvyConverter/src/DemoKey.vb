Imports System.Threading
Imports System.Net

Public Class DemoKey

    Private Sub GetDemoKey()
        Try
            Dim sDemoString = "http://www.activation.example/site/uploads/Ivy/getDemoKey.php?machineID=[MACHID]&ver=[VERSION]"
            Dim webReq As New WebClient
            Dim retStr As String
            sDemoString = sDemoString.Replace("[MACHID]", GetMachineID(False))
            sDemoString = sDemoString.Replace("[VERSION]", Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString())
            retStr = webReq.DownloadString(sDemoString)
            ' A reply beginning with DENIED, in any letter case, ends the method before parsing,
            ' but the Finally block still closes the form.
            If retStr.StartsWith("DENIED", StringComparison.OrdinalIgnoreCase) Then
                MessageBox.Show( _
                    "Unfortunately, activation for your copy of the demo was denied. This is most likely due to a previous install on the system.", _
                    "Demo Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim strData() As String = Split(retStr, ",")
            ' Fewer than two fields is rejected: "A" gives UBound 0, while "A,B,C" stores A and B
            ' and ignores C.
            If UBound(strData) < 1 Then
                MessageBox.Show( _
                    "Unfortunately, the activation server was unable to respond properly. Please try again later.", _
                    "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ProjectSettings.Settings.DishType = strData(0)
                ProjectSettings.Settings.WashType = strData(1)
                ProjectSettings.Settings.applyChanges()
            End If
        Catch ex As Exception
            MessageBox.Show( _
                "Unfortunately, no connection could be made to the activation server. The activation server may be down, or your internet connection may not be functioning." & _
                ControlChars.NewLine & "Please try again later.", _
                "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Finally
            ' Close is marshalled to the UI thread from the worker thread and runs on every path,
            ' including Exit Sub and exceptions.
            Me.Invoke(New ThreadStart(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub DemoKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = getAppIcon()
    End Sub

    Private Sub DemoKey_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim Me_Thread As New Thread(AddressOf GetDemoKey)
        Me_Thread.Start()
    End Sub
End Class
