Imports System.IO

Namespace Updates
    ''' <summary>
    ''' The update server's component list (getUpdates.php): one component a line,
    ''' name;fullName;version;remoteURL;localFile;defaultSelected, the line itself being the updateLine that IvyUpdater
    ''' reads from updater.inf (it unpacks localFile when it is a .zip, and runs name less "run" when it starts with "run").
    ''' </summary>
    Public Module mdlUpdates
        ''' <summary>What the running update does, or "" while none runs.</summary>
        Public UpdateStatus As String = ""

        Public Structure UpdateComponent
            Dim name As String
            Dim fullName As String
            Dim version As String
            Dim remoteURL As String
            Dim localFile As String
            Dim updateLine As String
            Dim defaultSelected As Boolean
        End Structure

        Public Structure UpdateFile
            Dim updateComponents As Collection
        End Structure

        Private Function GetUpdaterFile() As String
            ' the program's own folder, which IvyUpdater reads, also before SetAppPath has run
            Return Path.Combine(Application.StartupPath, "updater.inf")
        End Function

        Public Function GetUpdateFile() As UpdateFile
            Dim url As String = mdlPublic.UpdateURL
            url = url.Replace("[USER]", Uri.EscapeDataString(ProjectSettings.Settings.DishType & ""))
            url = url.Replace("[MACHID]", GetMachineID())
            url = url.Replace("[KEY]", Uri.EscapeDataString(ProjectSettings.Settings.WashType & ""))
            url = url.Replace("[VERSION]", Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            Dim list As String = New Net.WebClient().DownloadString(url)

            Dim result As New UpdateFile With {.updateComponents = New Collection}
            For Each line As String In list.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts() As String = line.Trim.Split(";"c)
                If parts.Length < 6 Then Continue For
                Dim comp As New UpdateComponent
                comp.name = parts(0)
                comp.fullName = parts(1)
                comp.version = parts(2)
                comp.remoteURL = parts(3)
                comp.localFile = parts(4)
                comp.defaultSelected = String.Equals(parts(5), "True", StringComparison.OrdinalIgnoreCase)
                comp.updateLine = line.Trim
                result.updateComponents.Add(comp)
            Next
            Return result
        End Function

        ''' <summary>True for a site plugin (plugins\Site&lt;name&gt;Plugin.dll) that is not installed.</summary>
        Public Function CheckNewPlugin(ByVal component As UpdateComponent) As Boolean
            If Not Text.RegularExpressions.Regex.IsMatch(component.localFile & "", "^plugins[\\/]Site\w+Plugin\.dll$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return False
            Return Not File.Exists(Path.Combine(GetAppPath, component.localFile))
        End Function

        ''' <summary>The version of an assembly in the application folder; 0.0 when it is missing or unreadable.</summary>
        Public Function GetDLLVersion(ByVal relativePath As String) As Version
            Try
                Return Reflection.AssemblyName.GetAssemblyName(Path.Combine(GetAppPath, relativePath)).Version
            Catch ex As Exception
                Log("GetDLLVersion " & relativePath & " : " & ex.Message)
                Return New Version(0, 0)
            End Try
        End Function

        Public Function GetUpdaterLog() As String
            If File.Exists(GetUpdaterFile) Then Return File.ReadAllText(GetUpdaterFile)
            Return ""
        End Function

        ''' <summary>
        ''' Downloads each installed component whose version is newer than the one here (a .zip component is compared
        ''' by its name, the assembly it updates) and writes updater.inf for IvyUpdater.
        ''' </summary>
        Public Sub DownloadUpdates()
            Try
                UpdateStatus = "Checking for updates"
                Dim lines As String = ""
                For Each comp As UpdateComponent In GetUpdateFile().updateComponents
                    Dim installed As String = If(comp.localFile.EndsWith(".zip", StringComparison.OrdinalIgnoreCase), comp.name, comp.localFile)
                    If Not File.Exists(Path.Combine(GetAppPath, installed)) Then Continue For
                    Dim newVersion As Version = Nothing
                    If Not Version.TryParse(comp.version, newVersion) OrElse newVersion <= GetDLLVersion(installed) Then Continue For
                    UpdateStatus = "Downloading " & comp.fullName
                    Call New Net.WebClient().DownloadFile(comp.remoteURL, Path.Combine(GetAppPath, comp.localFile))
                    lines &= comp.updateLine & vbCrLf
                Next
                If lines <> "" Then
                    Dim log As String = GetUpdaterLog()
                    If log = "" Then log = "Run " & Application.ExecutablePath
                    File.WriteAllText(GetUpdaterFile, "Kill " & Application.ExecutablePath & vbCrLf & lines & log)
                End If
            Finally
                UpdateStatus = ""
            End Try
        End Sub

        ''' <summary>Runs DownloadUpdates once a day (LastUpdateChecked a day old), or at once when forced.</summary>
        Public Sub CheckUpdates(ByVal force As Boolean)
            If Not force AndAlso ProjectSettings.Settings.LastUpdateChecked.AddDays(1) > Now Then Exit Sub
            Try
                DownloadUpdates()
                ProjectSettings.Settings.LastUpdateChecked = Now
                ProjectSettings.Settings.applyChanges()
            Catch ex As Exception
                Log("CheckUpdates : " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' When updater.inf is waiting, starts IvyUpdater with this program's arguments and returns True, so that
        ''' the start is cancelled.
        ''' </summary>
        Public Function CheckUpdated() As Boolean
            If Not File.Exists(GetUpdaterFile) Then Return False
            Process.Start(Path.Combine(Application.StartupPath, "IvyUpdater.exe"), Command())
            Return True
        End Function
    End Module
End Namespace
