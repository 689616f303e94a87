Imports Microsoft.Win32
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Management
''' <summary>
''' Decides whether the program may run by checking a stored user name and key against a hash of
''' this machine's hardware identity, with separate handling for trial users. InitUserInfo is the
''' entry point: it clears stale state through CheckNewLicense, then calls CheckUserValid, and shows
''' the registration dialogs if that check fails. IsKeyValid checks keys locally against the real
''' machine ID and a fallback ID; IsValidLicense adds a server round trip, used when registering. A
''' trial user carries an expiry timestamp in the user name and a use counter in the registry.
''' Running out of either calls KillRegScheme, which overwrites the stored credentials and shuts the
''' application down.
''' </summary>
Module mdlDishWasher
    Private Const DemoUser As String = "Demo0"
    Private Delegate Function DishWashedChecker(ByVal OnlineVerify As Boolean) As Boolean
    ''' <summary>
    ''' Returns True when the stored credentials pass, either at once or after the user goes through
    ''' the dialogs; False means they still fail once the dialogs close.
    ''' </summary>
    Public Function InitUserInfo() As Boolean

        CheckNewLicense()
        If CheckUserValid() = False Then
            ShowRegisterForm()
            If CheckUserValid() = False Then Return False
            Return True
        End If
        Return True
    End Function
    Public Sub CheckNewLicense()
        Dim CopyrightFile As String = IO.Path.Combine(Application.StartupPath, "ffmpeg\copyright.txt")

        Dim CurrentVersion As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        Dim DeleteIt As Boolean = False
        If ProjectSettings.Settings.SettingsVersion <> CurrentVersion Then
            DeleteIt = True
        End If
        If IO.File.Exists(CopyrightFile) And RegisteredUser() Then
            DeleteIt = True
        End If

        If DeleteIt Then
            ProjectSettings.Settings.SettingsVersion = CurrentVersion
            ProjectSettings.Settings.applyChanges()
            ' A failed delete is ignored so startup continues.
            Try
                If IO.File.Exists(CopyrightFile) Then IO.File.Delete(CopyrightFile)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub ShowRegisterForm()
        ' A user name equal to "Demo" (any case) gets the demo-key dialog first; the full
        ' registration dialog follows only if the credentials still fail.
        If StrComp("Demo", ProjectSettings.Settings.DishType, CompareMethod.Text) = 0 Then

            DemoKey.ShowDialog()
            If CheckUserValid() = False Then
                Register.ShowDialog()
            End If
        Else
            Register.ShowDialog()
        End If


    End Sub

    Public Function RegisterUser(ByVal UserName As String, ByVal Key As String) As Boolean

        ' The name and key are stored in settings before validation, because IsValidLicense and
        ' its helpers read them from there; any exception yields False.
        ProjectSettings.Settings.applyChanges()
        ProjectSettings.Settings.DishType = UserName
        ProjectSettings.Settings.WashType = Key

        Try
            If IsValidLicense(True) Then
                ' The last-checked time is reset to a fixed early value before
                ' Updates.CheckUpdates runs.
                Dim LastUpdate As DateTime = #1/1/2000#
                ProjectSettings.Settings.LastUpdateChecked = LastUpdate
                Updates.CheckUpdates(False)
                Return True

            Else
                Return False
            End If


        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function GetDemoDays() As Integer
        Dim uname As String = ProjectSettings.Settings.DishType
        ' A trial user name is DemoUser followed by a Unix timestamp in seconds, which is parsed
        ' as the expiry moment; a suffix that is not a number throws.
        Dim [cdate] As Long = uname.Substring(DemoUser.Length)
        Dim theDate As New DateTime(1970, 1, 1, 0, 0, 0, 0)
        theDate = theDate.AddSeconds([cdate])
        ' Gives whole days from today's midnight until expiry, truncated toward zero: an expiry 36
        ' hours ahead gives 1, and one passed half a day ago gives 0, not -1.
        Dim diff As TimeSpan = theDate.Subtract(Today)
        Return diff.Days
    End Function
    ''' <summary>
    ''' Sends the user, key, machine ID and assembly version to the licensing server; the key is
    ''' confirmed only when the reply equals this machine's ID, ignoring case.
    ''' </summary>
    Private Function CheckKeyOnline() As Boolean
        Dim machID As String = GetMachineID()
        Dim user As String = ProjectSettings.Settings.DishType
        Dim key As String = ProjectSettings.Settings.WashType

        Dim site_address As String = "http://www.vendor.example/site/uploads/Ivy/isValidKey.php?user=[USER]&machineID=[MACHID]&key=[KEY]&ver=[VERSION]"
        site_address = site_address.Replace("[USER]", ProjectSettings.Settings.DishType)

        site_address = site_address.Replace("[KEY]", ProjectSettings.Settings.WashType)
        site_address = site_address.Replace("[MACHID]", GetMachineID())
        site_address = site_address.Replace("[VERSION]", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString())


        Dim wc As New Net.WebClient
        Dim retVal As String = CStr(wc.DownloadString(site_address))

        If retVal.ToUpper = GetMachineID().ToUpper Then Return True
        ' When the first line of a reply contains "customerror", the second and third lines are
        ' passed to EvilMessage as title and text; if there is only one further line, a fixed
        ' title is used. The result is still False.
        If retVal.Contains(vbLf) Then
            ' The limit of 3 keeps any further line breaks inside the last element.
            Dim vals() As String = Split(retVal, vbLf, 3)
            If vals(0).ToLower.Contains("customerror") Then
                If UBound(vals) >= 2 Then
                    Dim msb As New EvilMessage(vals(1), vals(2))
                ElseIf UBound(vals) = 1 Then
                    Dim msb As New EvilMessage("Error Information", vals(1))

                End If
            End If
        End If

        Return False
    End Function
    Public Function CheckUserValid() As Boolean
        ' For a registered user, a locally valid key is enough. A trial user also needs uses left
        ' above zero and a day count that is not negative; the online expiry check then starts in
        ' the background, and the method does not wait for it.
        If IsKeyValid() Then
            If RegisteredUser() Then
            Else

                If GetDemoUsesLeft() <= 0 Or GetDemoDays() < 0 Then
                    Return False
                Else
                    CheckDemoExpiration()
                End If
            End If
            Return True
        End If
        Return False
    End Function
    Public Function IsValidLicense(ByVal OnlineVerify As Boolean) As Boolean
        ' Runs the same local and trial checks as CheckUserValid, then asks the server. If the
        ' request throws, OnlineVerify decides the result: True requires a server answer, while
        ' False accepts the local result.
        If IsKeyValid() Then
            If RegisteredUser() Then
            Else

                If GetDemoUsesLeft() <= 0 Or GetDemoDays() < 0 Then
                    Return False
                Else
                    CheckDemoExpiration()
                End If
            End If
            Try
                Return CheckKeyOnline()
            Catch ex As Exception
                Return OnlineVerify = False
            End Try


        End If
        Return False
    End Function
    Public Function RegisteredUser() As Boolean
        ' Names starting with DemoUser (any case) are trial users, and names starting with "Over"
        ' (case-sensitive) are credentials wiped by KillRegScheme; any other name counts as
        ' registered.
        Dim chkstr As String = ProjectSettings.Settings.DishType
        If chkstr.StartsWith(DemoUser, StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        If chkstr.StartsWith("Over") Then
            Return False
        End If
        Return True
    End Function
    Public Sub IncreaseDemoUses()
        If RegisteredUser() = False Then
            ' The counter stored in the value "WindowSize" starts at 9, and the trial ends when it
            ' reaches 39, which gives 30 counted uses; a missing value or one below 9 is raised to
            ' 9. For example, a stored 38 becomes 39, reaches the limit and calls KillRegScheme.
            Dim WindowSize As Integer = 39
            Dim RegistryPos As String = "Software\Ivy"

            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey(RegistryPos, True)
            If reg Is Nothing Then reg = Registry.LocalMachine.CreateSubKey(RegistryPos)
            Dim UsesLeft As Integer = Val(reg.GetValue("WindowSize", 9))
            If UsesLeft <= 9 Then UsesLeft = 9
            UsesLeft += 1

            reg.SetValue("WindowSize", UsesLeft.ToString)
            If UsesLeft >= WindowSize Then KillRegScheme()

            Client.ShowDemoDays()
        End If
    End Sub
    Public Function GetDemoUsesLeft() As Integer
        Dim WindowSize As Integer = 39
        Dim RegistryPos As String = "Software\Ivy"

        Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey(RegistryPos, True)
        If reg Is Nothing Then reg = Registry.LocalMachine.CreateSubKey(RegistryPos)
        Dim UsesLeft As Integer = Val(reg.GetValue("WindowSize", 9))
        If UsesLeft <= 9 Then UsesLeft = 9

        ' A fresh install reads 9 and reports 30 uses left; a counter of 39 reports 0, which
        ' CheckUserValid treats as used up.
        Return WindowSize - UsesLeft
    End Function
    Private Function IsKeyValid() As Boolean
        Dim KeyFound As Boolean
        ' Rebuilds the expected 13-character key from each machine ID and the uppercased user
        ' name, then compares it exactly with the stored key. A key issued for either the real ID
        ' or the fallback ID matches.
        Dim ArrUUIDs() As String = {GetMachineID(), GetMachineID(True)}
        Dim CMid As String
        Dim CUser As String = ProjectSettings.Settings.DishType
        Dim CKey As String = ProjectSettings.Settings.WashType
        KeyFound = False

        For Each CMid In ArrUUIDs
            Dim TrueUser As String = CMid.ToUpper & CUser.ToUpper

            ' The first 13 hash characters are the source. Their decimal digits, read as one
            ' number and reduced mod 13, give both the shift and the start position, which is one
            ' place further on; for example, KeyNum 12 starts at position 0.
            Dim MD5 As String = MakeMD5(TrueUser, True).Substring(0, 13)
            Dim MatchKey As String = ""
            Dim KeyNum As Decimal = 0
            Try
                KeyNum = Val(System.Text.RegularExpressions.Regex.Replace(MD5, "[^0-9]", ""))
            Catch ex As Exception
                KeyNum = 0
            End Try
            KeyNum = KeyNum Mod 13
            Dim KeyPos As Integer = CInt((KeyNum + 1) Mod 13)

            Dim i As Integer = 0
            Dim adder() As Integer = {0, 14, 15, 92, 65, 35, 89, 79, 32, 38, 46, 26, 43, 38, 32, 79, 50, 28, 84, 19, 71, 69, 39, 93, 75, 10, 58, 20, 97, 49, 44, 59}


            ' Each output character takes the next source character in a cycle and rotates it in
            ' base 36 by a table entry plus KeyNum; only the first 13 table entries are read.
            While i < 13
                MatchKey &= flip(MD5.Chars(KeyPos), CInt((adder(i) + KeyNum) Mod 36))
                KeyPos += 1
                KeyPos = KeyPos Mod 13
                i += 1
            End While


            If MatchKey = CKey Then
                KeyFound = True

            End If
        Next
        Return KeyFound
    End Function

    ''' <summary>
    ''' Reads c as a base-36 digit (0-9, then A-Z, ignoring case) and returns it shifted by i,
    ''' wrapping at 36; for example, 'Z' (35) shifted by 2 gives 37 mod 36 = 1, returned as '1'.
    ''' </summary>
    Public Function flip(ByVal c As Char, ByVal i As Integer) As Char
        Dim a As Integer = 0
        If Char.IsDigit(c) = True Then
            a = Val(c)
        Else
            a = (Asc(Char.ToUpper(c)) - Asc("A"c)) + 10
        End If
        a += i
        a = a Mod 36
        If a < 10 Then
            Return Chr(a + Asc("0"c))
        Else
            Return Chr((a - 10) + Asc("A"c))
        End If
    End Function
    Private Sub EndProgProc()
        mdlPublic.CloseAllForms()
    End Sub
    'http://www.unixtimestamp.com
    Private Sub CheckDemoExpirationThread()
        ' Runs on a background thread. It fetches a page from a public timestamp service and takes
        ' the first run of eight or more digits as the current Unix time. A later expiry returns
        ' quietly; otherwise the credentials are wiped. Any exception, such as having no network,
        ' ends the check with no action.
        Dim TrialExpired As Boolean
        Try
            Dim date_now As String
            Dim m As Match
            Dim wc As New System.Net.WebClient

            Dim date_expires As String = ProjectSettings.Settings.DishType.Substring(DemoUser.Length())

            Dim DatNow As String = wc.DownloadString("http://www.unixtimestamp.com/")

            m = System.Text.RegularExpressions.Regex.Match(DatNow, "\d\d\d\d\d\d\d[\d]+")
            If Not m Is Nothing Then
                date_now = m.Value.ToString()

                If date_expires > Convert.ToInt32(date_now) Then

                    Return

                End If

                TrialExpired = True
            Else
                TrialExpired = True
            End If

            If TrialExpired Then

                KillRegScheme()
            End If
        Catch ex As Exception


        End Try
    End Sub
    Private Sub KillIn10Seconds()
        ' Gives the expiry message ten seconds, then closes the forms and exits whether or not the
        ' user has dismissed it.
        System.Threading.Thread.Sleep(1000 * 10)
        Try
            mdlPublic.CloseAllForms()
        Catch

        Finally
            Try
                Application.Exit()
            Catch ex As Exception

            End Try
        End Try


    End Sub
    Private Sub KillRegScheme()
        ' Name and key become "Over", which RegisteredUser and IsKeyValid then reject. This is
        ' saved before anything else so the next start shows registration, and the exit timer
        ' starts before the blocking message box.
        ProjectSettings.Settings.DishType = "Over"
        ProjectSettings.Settings.WashType = "Over"
        ProjectSettings.Settings.applyChanges()

        Dim t As New Threading.Thread(AddressOf KillIn10Seconds)
        t.Start()


        MessageBox.Show("Your demo has expired. " & ProjectSettings.Settings.ProjectName & " will now close. When you restart, the program will allow you to enter your registration details." & vbNewLine & _
          "We hope you enjoyed using " & ProjectSettings.Settings.ProjectName & ". Please support us by registering the program.", "Demo Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Try
            ' Waits until the main form, found through Client.Name, has a window handle, then
            ' closes the forms on that form's thread through Invoke, because this method can run
            ' on the background expiry thread. If the form is missing or Invoke fails, the forms
            ' are closed directly.
            Dim tStart As New Threading.ThreadStart(AddressOf EndProgProc)
            Dim frm As Form = Application.OpenForms(Client.Name)
            Do While frm.IsHandleCreated = False
                Threading.Thread.Sleep(1000)
            Loop
            frm.Invoke(tStart)

        Catch ex As Exception
            Try
                mdlPublic.CloseAllForms()

            Catch
            End Try


        End Try

    End Sub
    Private Sub CheckDemoExpiration()
        ' The thread is not joined, so callers carry on at once.
        Dim t As New Threading.Thread(AddressOf CheckDemoExpirationThread)
        t.Start()
    End Sub
    Public Function GetMachineID(Optional ByVal tryAgain As Boolean = False) As String
        Dim machID As String
        Dim retval As String
        ' The result is 13 characters taken from position 7 of the hashed hardware ID, padded to
        ' 23 with '0' and uppercased. With tryAgain the ID becomes 23 'Z's, which gives thirteen
        ' 'Z's whatever the hardware. On an exception the method shows an error, asks the
        ' application to exit, and returns an empty string.
        machID = GetMachineIDInternal()
        Try

            Dim TempID As String = machID
            TempID = TempID.PadRight(23, "0")
            If tryAgain Then
                TempID = "".PadRight(23, "Z")
            End If

            TempID = TempID.Substring(7, 13)
            TempID = TempID.ToUpper
            Return TempID
        Catch ex As Exception
            retval = ""

            MessageBox.Show("Unfortunately, Ivy is unable to run on your machine as it is unable to access some required services. If you have disabled the 'Windows Management Instrumentation' service, please enable it again." & vbNewLine & vbNewLine & _
            "If you still have this problem, please email us at ivy@vendor.example.", "Error starting Ivy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
        End Try
        Return retval
    End Function
    Private Function GetMachineIDInternal() As String
        ' The ID is computed once per process and kept in this Static variable. A failure returns
        ' "" and leaves the cache empty, so the next call queries WMI again.
        Static mID As String = ""
        If mID <> "" Then
            Return mID
        End If
        Try
            Dim mbs As ManagementObjectSearcher
            Dim mbsList As ManagementObjectCollection
            Dim mo As ManagementObject
            Dim BIOS As String = ""

            mbs = New ManagementObjectSearcher("Select * from Win32_BIOS")
            mbsList = mbs.Get
            For Each mo In mbsList
                BIOS = mo("SerialNumber")
            Next

            Dim MB As String = ""
            mbs = New ManagementObjectSearcher("Select * from Win32_ComputerSystemProduct")
            mbsList = mbs.Get
            For Each mo In mbsList
                MB &= mo("UUID")
            Next

            ' With a blank BIOS serial, a persistent random identifier replaces the product UUIDs;
            ' otherwise the last BIOS serial is appended to them before hashing.
            If Trim(BIOS) = "" And InStr(MB, "FFFFFFF", CompareMethod.Text) >= 0 Then
                MB = GenerateRandomGUID
            Else
                MB &= BIOS
            End If
            mID = MakeMD5(MB, False)
            Return mID
        Catch
            Return ""
        End Try
    End Function
    Private Function GenerateRandomGUID()
        ' Keeps an identifier made of three joined GUIDs in a value under the .NET Framework
        ' registry key. "0" means it has not been created yet, and it is created and saved on
        ' first use so later runs get the same value. On failure the method shows the exception,
        ' asks the application to exit, and returns whatever it read so far.
        Dim sdkGuid As String = ""
        Try

            Dim regVal As String = "Software\Microsoft\.NETFramework"
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey(regVal, True)
            If reg Is Nothing Then reg = Registry.LocalMachine.CreateSubKey(regVal)
            sdkGuid = reg.GetValue("sdkInstallVersion", "0")

            If sdkGuid = "0" Then
                Dim guid1 As String = Guid.NewGuid().ToString()
                sdkGuid = guid1 & Guid.NewGuid().ToString() & Guid.NewGuid().ToString()

                reg.SetValue("sdkInstallVersion", sdkGuid)
            End If
        Catch ex As Exception
            MessageBox.Show("Unfortunately, your computer cannot be uniquely identified and so Ivy is unable to start. Please contact us at ivy@vendor.example with the following information for help, " & vbNewLine & ex.ToString, "Error Starting ivy", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Application.Exit()
        End Try
        Return sdkGuid
    End Function
End Module
