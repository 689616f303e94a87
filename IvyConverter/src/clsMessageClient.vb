' Sends a text message over TCP to a listener on the loopback address, using the port stored in
' the MessagePort value under the current user's Software\Ivy registry key, which clsMessageServer
' writes after it binds.
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Public Class clsMessageClient
    Public Function SendMessage(ByVal Msg As String)
        Dim client As New TcpClient
        Try
            Dim Port = GetPort()
            Dim serverEndPoint As New IPEndPoint(IPAddress.Loopback, CInt(Port))
            client.Connect(serverEndPoint)
            Dim networkStream As NetworkStream = client.GetStream
            If networkStream.CanWrite And networkStream.CanRead Then
                ' ASCII encoding turns each non-ASCII character into a question mark before
                ' sending.
                Dim sendbytes As Byte() = System.Text.Encoding.ASCII.GetBytes(Msg)
                networkStream.Write(sendbytes, 0, sendbytes.Length)
                SendMessage = True
            Else
                SendMessage = False
            End If
        Catch ex As Exception
            ' Any failure, including a stored port of 0 that cannot be connected to, returns
            ' False.
            SendMessage = False
        Finally
            client.Close()
        End Try
    End Function

    Public Function GetPort() As Long
        Dim OurSubKey As String = "Software\Ivy"
        Dim Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(OurSubKey, True)
        If Reg Is Nothing Then
            Reg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(OurSubKey)
        End If

        ' Val parses the stored string; a missing value gives the default 0.
        GetPort = Val(Reg.GetValue("MessagePort", 0))
        Reg.Close()
    End Function
End Class
