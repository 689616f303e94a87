' Applies the update steps listed in updater.inf, then starts a program and exits. updateProcess
' reads the file line by line, in order: Kill lines end running processes through KillComponent,
' Run lines pick the program to start afterwards, RemovePlugin lines delete a plugin DLL, and
' other lines go to UpdateComponent. UpdateComponent either unpacks a zip archive or passes a run
' entry to RunComponent. Each step swallows its own exceptions, so one failing line does not stop
' the lines after it.
Imports System.IO
Public Class frmUpdate

    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Starting from Shown lets the form appear before the work begins on the UI thread. The
    ''' DoEvents calls in the helpers keep it responsive.
    ''' </summary>
    Private Sub frmUpdate_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        updateProcess()
    End Sub
    ''' <summary>
    ''' A line is split on semicolons. If the fifth field ends in zip, it names an archive in the
    ''' startup folder that is unpacked over existing files and then deleted. A line with fewer than
    ''' five fields throws at parts(4) and is ignored.
    ''' </summary>
    Private Sub UpdateComponent(ByVal component As String)
        Try

            Dim parts() As String = Split(component, ";")
            If parts(4).EndsWith("zip", StringComparison.OrdinalIgnoreCase) Then
                Dim z As New ICSharpCode.SharpZipLib.Zip.FastZip
                Dim zipFile As String = Application.StartupPath & "\" & parts(4)
                Dim count As Integer = 0
                Dim done As Boolean = False
                ' Extraction is tried up to 20 times, because files may still be locked by
                ' processes that are exiting. The loop stops early if the archive no longer
                ' exists.
                While done = False And count < 20 And File.Exists(zipFile)
                    Try
                        z.ExtractZip(zipFile, Application.StartupPath, ICSharpCode.SharpZipLib.Zip.FastZip.Overwrite.Always, Nothing, "", "", False)
                        done = True
                    Catch ex As Exception
                    Finally
                        count += 1
                        Application.DoEvents()
                    End Try
                End While
                ' Deletion gets its own 20 attempts. Exit Sub then skips the run check, so a zip
                ' line never runs anything.
                count = 0
                While File.Exists(zipFile) And count < 20
                    'Delete the zip file
                    Try
                        File.Delete(zipFile)
                    Catch ex As Exception

                    Finally
                        count += 1
                        Application.DoEvents()
                    End Try
                End While
                Exit Sub
            End If


            If parts(0).ToLower.StartsWith("run") Then
                RunComponent(parts(0))
            End If


        Catch ex As Exception

        End Try
    End Sub

    Private Sub RunComponent(ByVal component As String)
        Try
            ' For example, "runtool.exe" becomes "tool.exe", taken relative to the startup folder.
            Dim componentPath As String = component.Substring("run".Length)
            componentPath = IO.Path.Combine(Application.StartupPath, componentPath)

            Dim p As Process = Process.Start(componentPath)
            ' Blocks until the started program exits, polling every 50 ms.
            While p.WaitForExit(50) = False
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            End While
        Catch ex As Exception

        End Try

    End Sub

    Private Sub KillComponent(ByVal Component As String)
        Try

            ' Drops the five-character "Kill " prefix. For example, "Kill bin\Ivy.exe" matches
            ' processes named "Ivy".
            Dim cPath As String = Component.Substring(5)

            Dim sFileName As String = Path.GetFileName(cPath).Replace(".exe", "")

            Dim ProcsX As Process() = Process.GetProcessesByName(sFileName)
            For Each P As Process In ProcsX
                ' One process that has already exited, or cannot be killed, does not stop the others.
                Try
                    P.Kill()
                    ' Waits for the exit, so files the process held are freed before later lines
                    ' replace them.
                    While Not P.WaitForExit(100)
                        Application.DoEvents()
                    End While
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub updateProcess()

        Dim infPath As String = Application.StartupPath & "\updater.inf"
        Dim program As String = IO.Path.Combine(Application.StartupPath, "IvyConverter.exe")
        ' Without the file, nothing is updated and no program is started.
        If IO.File.Exists(infPath) = False Then
            Application.Exit()
            Exit Sub
        End If


        Try
            Dim lns() As String = IO.File.ReadAllLines(infPath)
            For Each x As String In lns
                ' These prefix tests are case-sensitive and checked in order, so a "Run " line
                ' sets the program to start instead of reaching UpdateComponent.
                If x.StartsWith("Kill ") Then
                    KillComponent(x)
                ElseIf x.StartsWith("Run ") Then
                    program = x.Substring(4)
                ElseIf x.StartsWith("RemovePlugin ") Then
                    ' For example, "RemovePlugin Foo" deletes plugins\SitefooPlugin.dll.
                    Try
                        '21.1.2022
                        'produces a relative plug-in path string
                        Dim relPath As String = x.Substring(13)
                        'add app path
                        relPath = Application.StartupPath & "\plugins\Site" & relPath.ToLower.Trim & "Plugin.dll"
                        'and delete...
                        IO.File.Delete(relPath)

                    Catch ex As Exception

                    End Try

                ElseIf x = "" Or x.StartsWith("#") Then
                Else
                    UpdateComponent(x)
                End If
            Next
        Catch ex As Exception

        Finally
            ' Runs even after an error. The file is deleted so the steps are not repeated. An
            ' empty Run value falls back to this executable, which is started with the arguments
            ' this process received.
            IO.File.Delete(infPath)
            If program = "" Then program = Application.ExecutablePath
            Process.Start(program, Command())
            Application.Exit()
        End Try


    End Sub

End Class
