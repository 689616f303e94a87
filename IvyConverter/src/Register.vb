''' <summary>
''' Registration dialog: on load it shows the machine identifier, puts the program name into the
''' purchase link text, and changes the info label when the settings' DishType is "Over". The
''' register button passes the entered user name and serial to RegisterUser. On success it commits
''' pending settings changes, runs an update check and closes the form. On failure it discards
''' pending changes and keeps the form open for another try. The purchase link builds its address
''' from txtID, so it relies on the load handler having filled that box.
''' </summary>
Public Class Register

    ''' <summary>
    ''' The "[ID]" placeholder is replaced with the text of txtID when the purchase link is clicked.
    ''' </summary>
    Const RegisterURL As String = "http://www.shopsoft.example/site/pmwiki.php?n=Ivy.IvyBuy?iartid=[ID]"

    Private Sub Register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = getAppIcon()

        txtID.Text = GetMachineID(False)

        lnkRegister.Text = lnkRegister.Text.Replace("[[ProgramName]]", ProjectSettings.Settings.ProjectName)
        If ProjectSettings.Settings.DishType = "Over" Then
            lblInfo.Text = "Your demo period has run out. Please purchase a registration and enter the information sent here.."
        End If
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim oldDishType, oldWashType As String
        oldDishType = ProjectSettings.Settings.DishType
        oldWashType = ProjectSettings.Settings.WashType

        Dim registrationResult As Boolean
        ' RegisterUser runs synchronously on the UI thread, so the wait cursor stays until it
        ' returns.
        Me.Cursor = Cursors.WaitCursor

        registrationResult = RegisterUser(Me.UserName.Text, Me.Serial.Text)

        Me.Cursor = Cursors.Default

        If registrationResult = True Then
            ' Only the registration result decides the path: the success branch calls applyChanges
            ' and the failure branch calls cancelChanges on the same pending settings.
            ProjectSettings.Settings.applyChanges()
            Call Updates.CheckUpdates(False)

            MessageBox.Show("Registration was successful! Thank you for registering " & ProjectSettings.Settings.ProjectName, "Registration Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Else
            ProjectSettings.Settings.cancelChanges()
            MessageBox.Show("Sorry, but the information that you have provided is not valid, and so registration was unsuccessful. Please make sure you have a valid key and that you have entered the information exactly as shown in your registration email." & vbNewLine & vbNewLine & "If this is the exact information as shown in your email, and it is not working, please contact us so that we can help you out. You may contact us at ivy@shopsoft.example", "Registration Unsucessful", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lnkRegister_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRegister.LinkClicked
        Try
            Dim registerString As String
            registerString = RegisterURL.Replace("[ID]", txtID.Text)
            ' Process.Start opens the URL through the shell, and any exception it raises shows the
            ' fallback message below instead.
            System.Diagnostics.Process.Start(registerString)
        Catch ex As Exception
            MessageBox.Show("Could not open link, please go to the ShopSoft homepage [http://www.shopsoft.example] and you may purchase " & ProjectSettings.Settings.ProjectName & " from there.", "Purchase from ShopSoft", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
