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
    Private standInProxy As WebProxy

    ''' <summary>
    ''' A slow copy of the stand-in site (for pausing and cancelling a running download): a LocalWeb serving the site's
    ''' pages and clips with a delay, as every request's proxy until it is disposed.
    ''' </summary>
    Public Function SlowSite() As LocalWeb
        Dim slow As New LocalWeb With {.Delay = 600}
        Dim site As String = Path.Combine(AppDir, "www", "videos.example")
        For Each file As String In Directory.GetFiles(site, "*", SearchOption.AllDirectories)
            slow.Pages("http://videos.example/" & file.Substring(site.Length + 1).Replace("\\", "/")) = IO.File.ReadAllBytes(file)
        Next
        Return slow
    End Function

    ''' <summary>After a test with the slow site: the video list shown again, the download limit back at 2, the stand-in as proxy.</summary>
    Public Sub EndSlowSite(ByVal slow As LocalWeb)
        Run(Sub() showCurrentList())
        Settings.DownloadLimit = 2
        slow.Dispose()
        UseStandIn()
    End Sub

    Public Sub UseStandIn()
        WebRequest.DefaultWebProxy = standInProxy
    End Sub

    Public Function Row(ByVal list As GlacialComponents.Controls.GlacialList, ByVal name As String) As GlacialComponents.Controls.GLItem
        Return list.Items.Cast(Of GlacialComponents.Controls.GLItem).FirstOrDefault(Function(r) CType(r.Tag, PluginBase.PluginBase.videoItem).name = name)
    End Function

    Public Function Status(ByVal name As String) As String
        Dim r As GlacialComponents.Controls.GLItem = Row(mdlPublic.CurClientForm.downloadList, name)
        Return If(r Is Nothing, Nothing, r.SubItems(6).Text)
    End Function

    Public Function Item(ByVal name As String) As PluginBase.PluginBase.videoItem
        Return CType(Row(mdlPublic.CurClientForm.currentList, name).Tag, PluginBase.PluginBase.videoItem)
    End Function

    ''' <summary>Selects the named rows of the video list and clicks the button.</summary>
    Public Sub ClickFor(ByVal button As Button, ByVal ParamArray names() As String)
        Dim list As GlacialComponents.Controls.GlacialList = mdlPublic.CurClientForm.currentList
        Dim rows As List(Of GlacialComponents.Controls.GLItem) = list.Items.Cast(Of GlacialComponents.Controls.GLItem).ToList()
        SelectRows(list, names.Select(Function(n) rows.IndexOf(Row(list, n))).ToArray())
        button.PerformClick()
    End Sub

    ''' <summary>Starts the web stand-in and the UI thread, once.</summary>
    Public Sub Start()
        If uiThread IsNot Nothing Then Exit Sub
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        web = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDir, "stubs", "WebStandIn.exe") & """ " & port & " """ & Path.Combine(AppDir, "www") & """") With {.UseShellExecute = False})
        standInProxy = New WebProxy("http://127.0.0.1:" & port)
        WebRequest.DefaultWebProxy = standInProxy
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
    Public Function OpenClient() As Client
        Start()
        Run(Sub()
                If mdlPublic.CurClientForm IsNot Nothing Then Exit Sub
                Directory.CreateDirectory(VideosDir)
                File.Copy(Path.Combine(AppDir, "www", "updates.example", "plugins", "SiteexamplePlugin.dll"), Path.Combine(AppDir, "plugins", "SiteexamplePlugin.dll"), True)
                Settings.FirstRun = False
                Settings.VideosFolder = VideosDir
                Settings.LastUpdateChecked = Now
                Settings.QueueState = SavedQueue()
                ' applied, so that a dialog's Cancel (Settings.cancelChanges) keeps them
                Settings.applyChanges()
                Global.IvyConverter.My.MyProject.Forms.Client.Show()
            End Sub)
        Return Read(Function() Global.IvyConverter.My.MyProject.Forms.Client)
    End Function

    ''' <summary>The download that the last run left unfinished (as SaveQueues writes it), restored at the start.</summary>
    Public ReadOnly SavedItem As New PluginBase.PluginBase.videoItem With {.id = "rain", .name = "Rain on the window", .parentSite = "example", .parentSiteNice = "Example Videos"}

    Private Function SavedQueue() As String
        Dim saved As New GenQueueSaveType(New GenQueueItemType With {.Type = QueueItemType.Download, .dlItemURl = "http://videos.example/clips/rain.flv", .vItem = SavedItem})
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ArrayList), New Type() {GetType(GenQueueSaveType)})
        Dim state As New StringWriter
        serializer.Serialize(state, New ArrayList From {saved})
        Return state.ToString
    End Function

    ''' <summary>Closes the main window as a user does (its queue saved, its message server stopped).</summary>
    Public Sub CloseClient()
        If uiThread Is Nothing Then Exit Sub
        Run(Sub()
                If mdlPublic.CurClientForm IsNot Nothing Then mdlPublic.CurClientForm.Close()
            End Sub)
    End Sub

    ''' <summary>A mouse click at a point of a control, as the control receives it (on the UI thread).</summary>
    Public Sub ClickAt(ByVal target As Control, ByVal x As Integer, ByVal y As Integer)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        For Each handler As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {e})
        Next
    End Sub

    ''' <summary>A click on the button of a ListHeader (the top tabs, the sort buttons) that carries the tag.</summary>
    Public Sub ClickHeaderButton(ByVal header As ListHeader, ByVal tag As String)
        Dim buttons As Collection = CType(GetType(ListHeader).GetField("buttonCollection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(header), Collection)
        For Each button As Object In buttons
            Dim fields As Type = button.GetType()
            If CStr(fields.GetField("tag").GetValue(button)) = tag Then
                Dim rect As Rectangle = CType(fields.GetField("drawRect").GetValue(button), Rectangle)
                ClickAt(header, rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2)
                Exit Sub
            End If
        Next
        Throw New ArgumentException("no header button " & tag)
    End Sub

    Public Sub PressEnter(ByVal box As TextBox)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>Selects the rows of a list with clicks (Ctrl held for the ones after the first).</summary>
    Public Sub SelectRows(ByVal list As GlacialComponents.Controls.GlacialList, ByVal ParamArray rows() As Integer)
        list.Items.ClearSelection()
        For Each row As Integer In rows
            Dim item As GlacialComponents.Controls.GLItem = list.Items(row)
            item.GetType().GetField("Selected", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(item, True)
        Next
        GetType(GlacialComponents.Controls.GlacialList).GetMethod("SelectionChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, Nothing)
    End Sub

    Public Function RowNames(ByVal list As GlacialComponents.Controls.GlacialList) As List(Of String)
        Dim names As New List(Of String)
        For Each item As GlacialComponents.Controls.GLItem In list.Items
            names.Add(CType(item.Tag, PluginBase.PluginBase.videoItem).name)
        Next
        Return names
    End Function

    ''' <summary>Opens the stand-in site in the main window (a click on its row of the site list) and lists a tab.</summary>
    Public Sub ShowTab(ByVal form As Client, ByVal tab As String, ByVal rows As Integer)
        Run(Sub()
                ClickAt(form.slSiteList, 20, 10)
                ClickHeaderButton(form.topList, tab)
            End Sub)
        Assert.True(WaitUntil(Function() form.currentList.Count = rows And Not form.loadingIndicator.Active))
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

    ''' <summary>
    ''' Clicks the summary list's row at y, runs look on the modal dialog of type T that the click opens (on the UI
    ''' thread), closes the dialog if look left it open, and returns what look returned.
    ''' </summary>
    Public Function FromSummaryDialog(Of T As Form)(ByVal y As Integer, ByVal look As Func(Of T, Object)) As Object
        Dim result As Object = Nothing
        Dim failure As Exception = Nothing
        Dim seen As Integer = 0
        Dim reader As New Thread(Sub()
                                     For i As Integer = 1 To 100
                                         Thread.Sleep(100)
                                         Dim done As Boolean = False
                                         marshal.Invoke(Sub()
                                                            Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                                            If dialog Is Nothing Then Exit Sub
                                                            ' a user's half second after it opened (its Load may have started work)
                                                            seen += 1
                                                            If seen < 5 Then Exit Sub
                                                            Try
                                                                result = look(dialog)
                                                            Catch ex As Exception
                                                                failure = ex
                                                            End Try
                                                            If dialog.Visible Then dialog.Close()
                                                            done = True
                                                        End Sub)
                                         If done Then Exit Sub
                                     Next
                                 End Sub) With {.IsBackground = True}
        reader.Start()
        Run(Sub() ClickAt(mdlPublic.CurClientForm.slSummaryList, 20, y))
        reader.Join()
        If failure IsNot Nothing Then Throw New Exception("dialog: " & failure.Message, failure)
        Return result
    End Function

    ''' <summary>A copy of the application folder (programs, plugins, images, tools) that a started program can change.</summary>
    Public Function CopyOfApp() As String
        Dim copy As String = Path.Combine(Path.GetTempPath(), "ivy-copy-" & Guid.NewGuid.ToString("N"))
        For Each file As String In Directory.GetFiles(AppDir, "*", SearchOption.AllDirectories)
            Dim relative As String = file.Substring(AppDir.Length + 1)
            If Not (relative.IndexOf("/"c) < 0 Or {"plugins", "images", "ffmpeg", "mplayer"}.Contains(relative.Split("/"c)(0))) Then Continue For
            Dim target As String = Path.Combine(copy, relative)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target)
        Next
        IO.File.Delete(Path.Combine(copy, "settings.txt"))
        Return copy
    End Function

    ''' <summary>Starts the program in a copy of the application folder, with the environment's HOME replaced when given.</summary>
    Public Sub StartCopy(ByVal copy As String, Optional ByVal home As String = Nothing)
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(copy, "IvyConverter.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = copy}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        If home IsNot Nothing Then start.EnvironmentVariables("HOME") = home
        Process.Start(start)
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
