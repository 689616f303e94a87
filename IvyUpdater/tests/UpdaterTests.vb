''' <summary>
''' Runs a copied IvyUpdater.exe as a separate mono process against a temporary folder, then checks
''' the files it left. Prepare copies the updater and its libraries into that folder. It writes a
''' shell script that records its arguments in restarted.txt, and writes updater.inf with
''' "[RESTART]" replaced by the script's path. RunUpdater starts the updater with /fromupdater and
''' waits up to a minute for it to exit. It then polls for restarted.txt, since the restarted script
''' may finish later. Each test instance gets its own folder and deletes it in Finally.
''' </summary>
Public Class UpdaterTests
    Private ReadOnly appDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ivy-upd-" & Guid.NewGuid.ToString("N"))

    ''' <summary>A copy of IvyUpdater in its own folder, with a program for the Run line that records its start.</summary>
    Private Function Prepare(ByVal infLines As String()) As String
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "plugins"))
        For Each f As String In {"IvyUpdater.exe", "IvyUpdater.exe.config", "ICSharpCode.SharpZipLib.dll", "System.Buffers.dll", "System.Memory.dll", "System.Numerics.Vectors.dll", "System.Runtime.CompilerServices.Unsafe.dll", "System.Threading.Tasks.Extensions.dll"}
            IO.File.Copy(IO.Path.Combine(appDir, f), IO.Path.Combine(dir, f))
        Next
        Dim restart As String = IO.Path.Combine(dir, "restart.sh")
        ' The script uses LF line ends and writes "started" followed by its arguments, so the test
        ' can see what the updater passed.
        IO.File.WriteAllText(restart, "#!/bin/sh" & vbLf & "echo ""started $*"" > """ & dir & "/restarted.txt""" & vbLf)
        ' The script must be executable for the Run line to start it.
        Process.Start("chmod", "+x """ & restart & """").WaitForExit()
        IO.File.WriteAllLines(IO.Path.Combine(dir, "updater.inf"), infLines.Select(Function(l) l.Replace("[RESTART]", restart)))
        Return restart
    End Function

    Private Sub RunUpdater()
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(dir, "IvyUpdater.exe") & """ /fromupdater") With {.UseShellExecute = False}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            ' A hung updater fails the test after 60 s instead of blocking it.
            Assert.True(p.WaitForExit(60000))
        End Using
        ' 100 polls of 100 ms allow the script up to 10 s.
        For i As Integer = 1 To 100
            If IO.File.Exists(IO.Path.Combine(dir, "restarted.txt")) Then Exit For
            Thread.Sleep(100)
        Next
    End Sub

    <Fact>
    Public Sub AppliesUpdaterInfAndRestartsTheProgram()
        Try
            ' The inf lines cover a Kill of a program that is not running, and a six-field package
            ' line naming update.zip. They also hold "RemovePlugin Old", an empty line and the Run
            ' line. The asserts require the zip unpacked and deleted, and
            ' plugins/SiteoldPlugin.dll removed while SitekeepPlugin.dll stays. The inf must be
            ' deleted and the script started with "/fromupdater".
            Prepare({"Kill IvyConverterNotRunning.exe", "converter;Ivy Converter;1.2.0.0;http://updates.example/update.zip;update.zip;True", "RemovePlugin Old", "", "Run [RESTART]"})
            Dim staging As String = IO.Path.Combine(dir, "staging")
            IO.Directory.CreateDirectory(staging)
            IO.File.WriteAllText(IO.Path.Combine(staging, "newfile.txt"), "unpacked")
            ' CreateFromDirectory puts the staging folder's contents at the archive's root, so
            ' newfile.txt should land directly in the folder.
            IO.Compression.ZipFile.CreateFromDirectory(staging, IO.Path.Combine(dir, "update.zip"))
            IO.File.WriteAllText(IO.Path.Combine(dir, "plugins", "SiteoldPlugin.dll"), "old")
            IO.File.WriteAllText(IO.Path.Combine(dir, "plugins", "SitekeepPlugin.dll"), "keep")
            RunUpdater()
            Assert.Equal("unpacked", IO.File.ReadAllText(IO.Path.Combine(dir, "newfile.txt")))
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "update.zip")))
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "plugins", "SiteoldPlugin.dll")))
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, "plugins", "SitekeepPlugin.dll")))
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "updater.inf")))
            Assert.Equal("started /fromupdater", IO.File.ReadAllText(IO.Path.Combine(dir, "restarted.txt")).Trim())
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub BrokenLinesAreSkippedAndAMissingZipLeavesTheRestApplied()
        Try
            ' A three-field line, a comment and a package whose gone.zip was never created. The
            ' test requires only that the updater still deletes the inf and runs the Run line.
            Prepare({"too;few;fields", "gone;Gone;1.0;http://updates.example/gone.zip;gone.zip;True", "# comment", "Run [RESTART]"})
            RunUpdater()
            Assert.False(IO.File.Exists(IO.Path.Combine(dir, "updater.inf")))
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, "restarted.txt")))
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub
End Class
