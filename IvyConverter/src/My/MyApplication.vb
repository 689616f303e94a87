' Runs startup checks and handles a second launch of the application. At startup, if the update
' check returns true, startup is cancelled; otherwise settings are upgraded and startup continues
' only if user info initialisation succeeds. When another instance is launched, its command-line
' arguments are joined with single spaces and sent to the running instance through a message
' client, with up to ten tries. With no arguments, the user is only told that the application is
' already running.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            If IvyConverter.Updates.mdlUpdates.CheckUpdated() Then
                e.Cancel = True
                Exit Sub
            End If
            ProjectSettings.Settings.UpgradeSettings()
            e.Cancel = Not mdlDishWasher.InitUserInfo()
        End Sub

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            Dim commandLine As String
            Dim index As Integer
            Dim messageClient As New clsMessageClient
            commandLine = ""
            Dim attempts As Integer
            For index = 0 To e.CommandLine.Count - 1
                If commandLine = "" Then
                    commandLine = e.CommandLine(index)
                Else
                    commandLine = commandLine & " " & e.CommandLine(index)
                End If
            Next
            If e.CommandLine.Count >= 1 Then
                ' SendMessage is called at most ten times. The counter grows only on a failed
                ' send, so it reaches 10 only when every try has failed, and that case shows the
                ' error.
                Do While attempts < 10 AndAlso Not messageClient.SendMessage(commandLine)
                    attempts += 1
                Loop
                If attempts >= 10 Then
                    MessageBox.Show("Unfortunately, there was an error sending the request to add the URL. Please close all instances of Ivy, and then try again.", "Unable to load Ivy", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End If
            Else
                MessageBox.Show(ProjectSettings.Settings.ProjectName & " is already running. You can only start one instance of this application.", "Ivy is already running", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        End Sub
    End Class
End Namespace
