''' <summary>
''' The output step after an encode: the finished file gets a PSP name when Settings.PSPRename is on, and is added
''' to iTunes when Settings.AddToItunes is on.
''' </summary>
Public Module mdlCheckOutput
    ''' <summary>Returns the file's final path.</summary>
    Public Function CheckOutputFile(ByVal path As String, ByVal vItem As PluginBase.videoItem) As String
        If ProjectSettings.Settings.PSPRename Then path = RenameForPSP(path)
        If ProjectSettings.Settings.AddToItunes Then AddToItunes(path)
        Return path
    End Function

    ''' <summary>
    ''' The PSP lists videos named MAQ followed by five digits, numbered from Settings.PSPRenameNumber, which is then
    ''' advanced and saved. A number whose name is taken is skipped.
    ''' </summary>
    Private Function RenameForPSP(ByVal path As String) As String
        Dim folder As String = IO.Path.GetDirectoryName(path)
        Dim number As Integer = ProjectSettings.Settings.PSPRenameNumber
        Dim newPath As String
        Do
            newPath = IO.Path.Combine(folder, "MAQ" & Format(number Mod 100000, "00000") & IO.Path.GetExtension(path).ToUpper)
            number += 1
        Loop While IO.File.Exists(newPath)
        Try
            IO.File.Move(path, newPath)
        Catch ex As Exception
            Log("PSP rename failed : " & ex.Message)
            Return path
        End Try
        ProjectSettings.Settings.PSPRenameNumber = number
        ProjectSettings.Settings.applyChanges()
        Return newPath
    End Function

    ''' <summary>Starts iTunes (through its automation object) and adds the file to its library.</summary>
    Private Sub AddToItunes(ByVal path As String)
        Try
            Dim iTunes As Object = CreateObject("iTunes.Application")
            iTunes.LibraryPlaylist.AddFile(path)
        Catch ex As Exception
            Log("Adding to iTunes failed : " & ex.Message)
        End Try
    End Sub
End Module
