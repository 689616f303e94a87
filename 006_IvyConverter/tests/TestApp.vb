''' <summary>
''' Runs the program's main window for the tests as the program does, on one UI thread with its own message loop,
''' behind the licence gate: the web stand-in (app/www, as stubs/start.sh serves it) is every request's proxy, the
''' videos go to a folder of the test's, and the stand-in site plugin is installed in plugins\.
''' </summary>
Public Module TestApp
    Public ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public ReadOnly VideosDir As String = Path.Combine(Path.GetTempPath(), "ivy-videos-" & Guid.NewGuid.ToString("N"))
    Private uiThread As Thread
    Private marshal As Control
    Friend web As Process

    ''' <summary>Starts the web stand-in and the UI thread, once.</summary>
    Public Sub Start()
        If uiThread IsNot Nothing Then Exit Sub
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        web = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "stubs", "WebStandIn.exe") & """ " & port & " """ & Path.Combine(AppDir, "www") & """") With {.UseShellExecute = False})
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
        For i As Integer = 1 To 50
            Try
                Using c As New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Exit For
            Catch
                Thread.Sleep(100)
            End Try
        Next
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                  marshal = New Control
                                  marshal.CreateControl()
                                  ready.Set()
                                  Application.Run()
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Runs the action on the UI thread, rethrowing its failure here.</summary>
    Public Sub Run(ByVal action As Action)
        Start()
        Dim failure As Exception = Nothing
        marshal.Invoke(Sub()
                           Try
                               action()
                           Catch ex As Exception
                               failure = ex
                           End Try
                       End Sub)
        If failure IsNot Nothing Then Throw New Exception("UI thread: " & failure.Message, failure)
    End Sub

    Public Function Read(Of T)(ByVal value As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = value())
        Return result
    End Function

    ''' <summary>Polls the condition on the UI thread until it holds, for at most the given seconds.</summary>
    Public Function WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        While Now < until
            If Read(condition) Then Return True
            Thread.Sleep(100)
        End While
        Return False
    End Function

    ''' <summary>The main window, opened the program's way (its default instance) once; later calls return it.</summary>
    Public Function OpenClient(Optional ByVal savedQueue As String = "") As Client
        Start()
        Run(Sub()
                If mdlPublic.CurClientForm IsNot Nothing Then Exit Sub
                Directory.CreateDirectory(VideosDir)
                File.Copy(Path.Combine(AppDir, "www", "updates.example", "plugins", "SiteexamplePlugin.dll"), Path.Combine(AppDir, "plugins", "SiteexamplePlugin.dll"), True)
                Settings.FirstRun = False
                Settings.VideosFolder = VideosDir
                Settings.LastUpdateChecked = Now
                Settings.QueueState = savedQueue
                Global.IvyConverter.My.MyProject.Forms.Client.Show()
            End Sub)
        Return Read(Function() Global.IvyConverter.My.MyProject.Forms.Client)
    End Function

    ''' <summary>Closes the main window as a user does (its queue saved, its message server stopped).</summary>
    Public Sub CloseClient()
        If uiThread Is Nothing Then Exit Sub
        Run(Sub()
                If mdlPublic.CurClientForm IsNot Nothing Then mdlPublic.CurClientForm.Close()
            End Sub)
    End Sub

    ''' <summary>A MessageBox or dialog that a step opens is answered by clicking its button with this text.</summary>
    Public Sub AnswerDialog(ByVal buttonText As String)
        Dim answer As New Thread(Sub()
                                     For i As Integer = 1 To 100
                                         Thread.Sleep(100)
                                         Dim done As Boolean = False
                                         Try
                                             marshal.Invoke(Sub()
                                                                For Each f As Form In Application.OpenForms
                                                                    For Each b As Button In FindButtons(f)
                                                                        If b.Text.Replace("&", "") = buttonText And f.Modal Then
                                                                            b.PerformClick()
                                                                            done = True
                                                                            Exit Sub
                                                                        End If
                                                                    Next
                                                                Next
                                                            End Sub)
                                         Catch
                                         End Try
                                         If done Then Exit Sub
                                     Next
                                 End Sub) With {.IsBackground = True}
        answer.Start()
    End Sub

    Private Function FindButtons(ByVal parent As Control) As List(Of Button)
        Dim found As New List(Of Button)
        For Each c As Control In parent.Controls
            If TypeOf c Is Button Then found.Add(CType(c, Button))
            found.AddRange(FindButtons(c))
        Next
        Return found
    End Function
End Module

''' <summary>The tests of the main window share it; it is closed after the last of them.</summary>
<CollectionDefinition("Client")>
Public Class ClientCollection
    Implements ICollectionFixture(Of ClientFixture)
End Class

Public Class ClientFixture
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        TestApp.CloseClient()
        If TestApp.web IsNot Nothing Then TestApp.web.Kill()
        File.Delete(Path.Combine(TestApp.AppDir, "plugins", "SiteexamplePlugin.dll"))
    End Sub
End Class
