Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
''' <summary>
''' Listens on loopback for messages from other running copies and raises NewMessage for each; this
''' copy's own command line is raised first, with source "CommandLine".
''' </summary>
Public Class clsMessageServer
    ''' <summary>
    ''' For TCP messages this is raised on the listener thread, so handlers that touch forms must
    ''' marshal to the UI thread.
    ''' </summary>
    Public Event NewMessage(ByVal Message As String, ByVal Source As String)
    Delegate Sub NewMessageType(ByVal Message As String, ByVal Source As String)
    Private WithEvents p_Listener As TcpListener
    Private p_Thread As Thread
    Private quitThread As Boolean = False

    Private Sub ProcessExisting()
        If Command() <> "" Then
            RaiseEvent NewMessage(Command(), "CommandLine")
        End If
    End Sub

    Private Sub StartSocket()
        ' Ports 55555 through 55570 are tried in turn and the first that binds is kept; once all
        ' have failed the loop ends anyway.
        Dim Port As Integer = 55555

        Dim Listening As Boolean = False
        While Listening = False
            Try
                Dim LocalEP As New IPEndPoint(IPAddress.Loopback, Port)
                p_Listener = New TcpListener(LocalEP)
                p_Listener.Start()
                Listening = True
            Catch ex As Exception
                'Port in use, try the next port
                Port += 1
                If Port > 55570 Then
                    'fail silently
                    Listening = True
                End If
            End Try
        End While
        ' No port could be bound: there is no listener to poll and no port to store.
        If Port > 55570 Then Exit Sub
        p_Thread = New Thread(AddressOf GetConnections)
        p_Thread.Start()
        ' The port is stored under CurrentUser, which a standard user may write, so that
        ' clsMessageClient can find it.
        WritePortUsed(Port)
    End Sub

    Private Sub GetConnections()
        Try
            Try
                ' Polling Pending every 100 ms, instead of blocking in AcceptTcpClient, lets the
                ' thread notice quitThread.
                While p_Listener.Pending = False And quitThread = False
                    'wait for a connection
                    Thread.Sleep(100)
                End While
                If quitThread = False Then
                    'get client connection
                    Dim client As TcpClient = p_Listener.AcceptTcpClient()
                    Dim stream As NetworkStream = client.GetStream()
                    ' A VB array bound is the upper index, so this holds ReceiveBufferSize + 1
                    ' bytes. A single Read is done, so the message is whatever arrives in that one
                    ' read.
                    Dim bytes As Byte() = New [Byte](client.ReceiveBufferSize) {}
                    stream.Read(bytes, 0, CInt(client.ReceiveBufferSize))
                    'strip null characters
                    Dim Msg As String = System.Text.Encoding.ASCII.GetString(bytes)
                    ' The unused tail of the buffer is still zero bytes; removing them keeps it
                    ' out of the message.
                    Msg = Msg.Replace(Chr(0), "")
                    RaiseEvent NewMessage(Msg, "TCPConnection")
                    client.Close()
                    'wait for another connection
                    GetConnections()
                End If
            Catch ex As ThreadAbortException
                'do nothing
                'for some reason error 9 is getting thrown when the app closes./
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                ' Each handled connection or error calls GetConnections again rather than looping,
                ' so each one adds a call frame.
                GetConnections()
            End Try
        Finally
        End Try
    End Sub

    Public Sub StartServer()
        ProcessExisting()
        StartSocket()
    End Sub

    ''' <summary>
    ''' This only sets the flag. The thread exits at its next 100 ms poll, and the listener itself
    ''' is not stopped here.
    ''' </summary>
    Public Sub CloseServer()
        If Not p_Thread Is Nothing Then
            quitThread = True
        End If
    End Sub

    Private Sub WritePortUsed(ByVal Port As Long)
        Dim OurSubKey As String = "Software\Ivy"
        Dim Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(OurSubKey, True)
        If Reg Is Nothing Then
            Reg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(OurSubKey)
        End If
        Reg.SetValue("MessagePort", Port.ToString)
        Reg.Close()
    End Sub
End Class
