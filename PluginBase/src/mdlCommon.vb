Imports System.Reflection
Imports System.Diagnostics

Public Module mdlCommon
    Private curAppPath As String
    Public Sub SetAppPath(ByVal AppPath As String)
        'No :: Would have to alter the other plugins. Leave the PluginBase as 1.1.x.x
        If Assembly.GetExecutingAssembly.GetName().Version.Minor <> 1 Then
            Process.GetCurrentProcess.Kill()
        End If
        curAppPath = AppPath
    End Sub
    Public Function GetAppPath() As String
        ' Until SetAppPath runs, the plugin folder follows the current directory, which can
        ' change.
        If curAppPath = "" Then
            Return IO.Directory.GetCurrentDirectory
        Else
            Return curAppPath
        End If
    End Function
End Module
