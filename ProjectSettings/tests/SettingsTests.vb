''' <summary>
''' Tests the settings store: defaults read before a user settings.txt beside the test output,
''' changes that applyChanges writes and cancelChanges discards, automate rules saved and read back,
''' UpgradeSettings, and reads made while another thread reloads. Every test starts with Reset, and
''' most also end with it, so no user file carries over from one test to the next.
''' </summary>
Public Class SettingsTests
    Private ReadOnly userFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.txt")

    Private Sub Reset()
        IO.File.Delete(userFile)
        ' The file is deleted before cancelling so that the store is left on its defaults alone.
        Settings.cancelChanges()
    End Sub

    <Fact>
    Public Sub StoreReadsDefaultsThenUserFileAndAppliesOrCancels()
        Reset()
        Try
            Assert.Equal(2D, Settings.DownloadLimit)
            Assert.Equal("Demo", Settings.DishType)
            Assert.Equal(0, Settings.automateRules.Count)
            Settings.DownloadLimit = 5
            ' A value that holds the = separator and a line break must survive the write and the
            ' read.
            Settings.VideosFolder = "C:\My Videos=new" & vbCrLf & "x"
            Settings.applyChanges()
            Settings.DownloadLimit = 7
            Settings.cancelChanges()
            ' The 7 was never applied, so cancelling goes back to the applied 5.
            Assert.Equal(5D, Settings.DownloadLimit)
            Assert.Equal("C:\My Videos=new" & vbCrLf & "x", Settings.VideosFolder)
            Assert.Equal(3D, Settings.ThumbLimit)
        Finally
            Reset()
        End Try
    End Sub

    <Fact>
    Public Sub AutomateRulesAreWrittenAndReadBackWithoutIncompleteOnes()
        Reset()
        Try
            Dim rules As New Collection
            rules.Add(New Settings.automateRule With {.action = "Use Search", .howMany = 3, .howManyString = "3", .plugin = "example", .search = "cats"})
            rules.Add(New Settings.automateRule With {.action = "top", .howMany = 0, .howManyString = "0", .plugin = "example"})
            rules.Add(New Settings.automateRule With {.action = "newest", .howMany = 2, .howManyString = "2", .plugin = "example", .search = ""})
            Settings.automateRules = rules
            Settings.applyChanges()
            Settings.cancelChanges()
            Dim back As Collection = Settings.automateRules
            ' The second rule, the only one with a count of 0 and no search, is dropped, while the
            ' third keeps its empty search.
            Assert.Equal(2, back.Count)
            ' A VB Collection counts from 1.
            Dim first As Settings.automateRule = back(1)
            Assert.Equal("Use Search", first.action)
            Assert.Equal(3, first.howMany)
            Assert.Equal("cats", first.search)
            Assert.True(first.saveMe)
            Assert.Equal("newest", CType(back(2), Settings.automateRule).action)
        Finally
            Reset()
        End Try
    End Sub

    <Fact>
    Public Sub UpgradeWritesSettingsFileOnceAndMissingKeysFallBack()
        Reset()
        Try
            Settings.UpgradeSettings()
            Assert.True(IO.File.Exists(userFile))
            Assert.Contains("DishType=Demo", IO.File.ReadAllText(userFile))
            Settings.DownloadLimit = 9
            Settings.UpgradeSettings()
            Settings.cancelChanges()
            ' The second upgrade did not write the pending 9, which cancelling then drops.
            Assert.Equal(2D, Settings.DownloadLimit)
            Assert.Null(Settings.getSetting("NoSuchKey"))
            Assert.Equal("default,mpeg4,16:9", Settings.EncoderDVDProfile)
        Finally
            Reset()
        End Try
    End Sub

    <Fact>
    Public Sub AReadOnAnotherThreadSeesTheWholeStoreWhileItReloads()
        Reset()
        Dim failure As String = Nothing
        Dim stopAt As Date = Now.AddSeconds(3)
        Dim reader As New Thread(Sub()
                                     Try
                                         Do While failure Is Nothing AndAlso Now < stopAt
                                             ' A missing value reads as Nothing, which VB compares
                                             ' as an empty string, so it also counts as a failure.
                                             If Settings.getSetting("DownloadLimit") <> "2" Then failure = "a reload showed no DownloadLimit"
                                         Loop
                                     Catch ex As Exception
                                         failure = ex.ToString
                                     End Try
                                 End Sub)
        reader.Start()
        ' The main thread keeps reloading until the reader's three seconds run out or it records
        ' its first failure.
        Do While reader.IsAlive
            Settings.cancelChanges()
        Loop
        Assert.Null(failure)
    End Sub
End Class
