' Keeps the program's settings as a process-wide store of name and text-value pairs. The store is
' loaded lazily from settingsDefault.txt and then settings.txt in the application folder, and
' later files override earlier ones. Each typed property reads or writes one name through
' getSetting and setSetting, turning values into text with CStr and back with VB conversion.
' Changes stay in memory until applyChanges writes the whole store to settings.txt, and
' cancelChanges reloads both files to drop them. UpgradeSettings imports the older .NET user
' settings file once, while settings.txt does not yet exist.
Imports System.Configuration.ConfigurationManager, System.Configuration

Public Class Settings
    ''' <summary>
    ''' Set at the start of loadFile; until then, the first get or set triggers a load.
    ''' </summary>
    Private Shared loadedInitially As Boolean = False
    ''' <summary>
    ''' Setting names, parallel to SettingValues: the name at position x owns the value at
    ''' SettingValues(x). Lookups use IndexOf, so names match case-sensitively.
    ''' </summary>
    Private Shared SettingIndex As New ArrayList
    ''' <summary>
    ''' Values as text, kept the same length and order as SettingIndex; loadFile replaces both lists
    ''' together.
    ''' </summary>
    Private Shared SettingValues As New ArrayList
    ' Taken by every read, set and reload, so that a reader on another thread sees the whole store
    ' before or after a reload, never a part of it.
    Private Shared ReadOnly storeLock As New Object

    Public Shared Property ProjectName() As String
        Get
            Return getSetting("ProjectName")
        End Get
        Set(ByVal value As String)
            setSetting("ProjectName", value)
        End Set
    End Property

    Public Shared Property VideosFolder() As String
        Get
            Return getSetting("VideosFolder")
        End Get
        Set(ByVal value As String)
            setSetting("VideosFolder", value)
        End Set
    End Property
    Public Shared Property EncoderLimit() As Decimal
        Get
            ' CType converts the stored CStr text back; a missing name gives Nothing, which
            ' converts to 0.
            Return CType(getSetting("EncoderLimit"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            setSetting("EncoderLimit", CStr(value))
        End Set
    End Property

    Public Shared Property EncoderProfile() As String
        Get
            Return getSetting("EncoderProfile")
        End Get
        Set(ByVal value As String)
            setSetting("EncoderProfile", value)
        End Set
    End Property
    Public Shared Property EncoderDVDProfile() As String
        Get
            ' A missing name yields Nothing, so the built-in profile is returned; an empty value
            ' stored in a file is returned as is.
            Dim tmpVal As String = getSetting("EncoderDVDProfile")
            If tmpVal Is Nothing Then
                Return "default,mpeg4,640x360,16:9"
            End If
            Return tmpVal
        End Get
        Set(ByVal value As String)
            setSetting("EncoderDVDProfile", value)
        End Set
    End Property
    Public Shared Property DownloadLimit() As Decimal
        Get
            Return getSetting("DownloadLimit")
        End Get
        Set(ByVal value As Decimal)
            setSetting("DownloadLimit", CStr(value))
        End Set
    End Property


    Public Shared Property FirstRun() As Boolean
        Get
            ' A missing name gives Nothing, which the Boolean return turns into False; stored text
            ' such as "True" converts to True.
            Return getSetting("FirstRun")
        End Get
        Set(ByVal value As Boolean)
            setSetting("FirstRun", CStr(value))
        End Set
    End Property
    Private Shared Function GetPropertyName(ByVal curName As String) As String
        ' Strips the four-character accessor prefix of property methods, checked
        ' case-insensitively, so "get_ImportVideos" becomes "ImportVideos". Names without the
        ' prefix pass through unchanged.
        If curName.ToLower.StartsWith("get_") Or curName.ToLower.StartsWith("set_") Then
            curName = curName.Substring("get_".Length)
        End If
        Return curName
    End Function
    Public Shared Property ImportVideos() As Boolean
        Get
            ' GetCurrentMethod names the accessor, get_ImportVideos here, so the stored name
            ' follows the property's own name and would change if the property were renamed.
            Return getSetting(GetPropertyName(System.Reflection.MethodBase.GetCurrentMethod.Name))
        End Get
        Set(ByVal value As Boolean)
            setSetting(GetPropertyName(System.Reflection.MethodBase.GetCurrentMethod.Name), CStr(value))
        End Set
    End Property

    Public Shared Property ThumbLimit() As Decimal
        Get
            Return getSetting("ThumbLimit")
        End Get
        Set(ByVal value As Decimal)
            setSetting("ThumbLimit", CStr(value))
        End Set
    End Property
    Public Shared Property RemoveOriginalVideos() As Boolean
        Get
            Return getSetting("RemoveOriginalVideos")
        End Get
        Set(ByVal value As Boolean)
            setSetting("RemoveOriginalVideos", CStr(value))
        End Set
    End Property

    Public Shared Property showLogInfo() As Boolean
        Get
            Return getSetting("showLogInfo")
        End Get
        Set(ByVal value As Boolean)
            setSetting("showLogInfo", CStr(value))
        End Set
    End Property
    Public Shared Property downloadBufferSize() As Integer
        Get
            ' A missing name converts from Nothing to 0.
            Return getSetting("downloadBufferSize")
        End Get
        Set(ByVal value As Integer)
            setSetting("downloadBufferSize", CStr(value))
        End Set
    End Property
    Public Shared Property downloadUpdateFreq() As Integer
        Get
            Return getSetting("downloadUpdateFreq")
        End Get
        Set(ByVal value As Integer)
            setSetting("downloadUpdateFreq", CStr(value))
        End Set
    End Property
    Public Shared Property maxThumbnailCacheSize() As Integer
        Get
            Return getSetting("maxThumbnailCacheSize")
        End Get
        Set(ByVal value As Integer)
            setSetting("maxThumbnailCacheSize", CStr(value))
        End Set
    End Property
    Public Shared Property maxPageCacheSize() As Integer
        Get
            Return getSetting("maxPageCacheSize")
        End Get
        Set(ByVal value As Integer)
            setSetting("maxPageCacheSize", CStr(value))
        End Set
    End Property
    Public Shared Property maxVideoCacheSize() As Integer
        Get
            Return getSetting("maxVideoCacheSize")
        End Get
        Set(ByVal value As Integer)
            setSetting("maxVideoCacheSize", CStr(value))
        End Set
    End Property
    Public Shared Property defaultPlugin() As String
        Get
            Return getSetting("defaultPlugin")
        End Get
        Set(ByVal value As String)
            setSetting("defaultPlugin", value)
        End Set
    End Property
    Public Shared Property minimizeToSystray() As Boolean
        Get
            Return getSetting("minimizeToSystray")
        End Get
        Set(ByVal value As Boolean)
            setSetting("minimizeToSystray", CStr(value))
        End Set
    End Property

    Public Shared Property showInSystray() As Boolean
        Get
            Return getSetting("showInSystray")
        End Get
        Set(ByVal value As Boolean)
            setSetting("showInSystray", CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' One automation rule as kept in the automateRules setting; saveMe is not written to the store
    ''' and is True for every rule read back.
    ''' </summary>
    Public Structure automateRule
        Dim saveMe As Boolean
        Dim howMany As Integer
        Dim howManyString As String
        Dim plugin As String
        Dim action As String
        Dim search As String
    End Structure
    Public Shared Property automateRules() As Collection
        Get
            Dim colRules As New Collection
            ' newRule is a structure, so each Add boxes a copy, and reusing the one variable does
            ' not alter rules already added.
            Dim newRule As New automateRule
            ' Each rule is five fields separated by "&" and ended by ";". For example,
            ' "download&5&videos&pluginA&cats;" gives action "download", howMany 5, howManyString
            ' "videos", plugin "pluginA" and search "cats". An "&" inside a field, or a ";" inside
            ' search, shifts the split, and a non-numeric second field makes CInt throw.
            Dim col As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(getSetting("automateRules"), "([^&]*?)&([^&]*?)&([^&]*?)&([^&]*?)&([^;]*?);")
            For Each m As System.Text.RegularExpressions.Match In col
                newRule.action = m.Groups(1).Value
                newRule.howMany = CInt(m.Groups(2).Value)
                newRule.howManyString = m.Groups(3).Value
                newRule.plugin = m.Groups(4).Value
                newRule.saveMe = True
                newRule.search = m.Groups(5).Value
                colRules.Add(newRule)
            Next
            Return colRules
        End Get
        Set(ByVal value As Collection)
            Dim toWrite As String = ""
            For Each curRule As automateRule In value
                ' Rules lacking an action or a howManyString, or without a positive howMany, are
                ' dropped, so reading back can return fewer rules than were set.
                If curRule.action <> "" And curRule.howMany > 0 And curRule.howManyString <> "" Then
                    toWrite &= curRule.action & "&" & curRule.howMany & "&" & curRule.howManyString & "&" & curRule.plugin & "&" & curRule.search & ";"
                End If
            Next
            ' An empty or fully rejected collection stores an empty string, which the getter reads
            ' as no rules.
            setSetting("automateRules", toWrite)
        End Set
    End Property
    Public Shared Property QueueState() As String
        Get
            ' The stored name starts with a lowercase q, unlike the property; names are
            ' case-sensitive, so files must keep this spelling.
            Return getSetting("queueState")
        End Get
        Set(ByVal value As String)
            setSetting("queueState", value)
        End Set
    End Property
    Public Shared Property DishType() As String
        Get
            ' The fallback applies only when getSetting throws, such as on a failed file read; a
            ' name absent from the store returns Nothing.
            Try
                Return getSetting("DishType")
            Catch ex As Exception
                Return "Demo"
            End Try
        End Get
        Set(ByVal value As String)
            setSetting("DishType", CStr(value))
        End Set
    End Property
    Public Shared Property WashType() As String
        Get
            Try
                Return getSetting("WashType")
            Catch ex As Exception
                Return "4"
            End Try
        End Get
        Set(ByVal value As String)
            setSetting("WashType", CStr(value))
        End Set
    End Property

    Public Shared Property AutomateTime() As Integer
        Get
            Return getSetting("AutomateTime")
        End Get
        Set(ByVal value As Integer)
            setSetting("AutomateTime", CStr(value))
        End Set
    End Property
    Public Shared Property LastUpdateChecked() As DateTime
        Get
            ' A missing name converts to Date's minimum value; stored text is parsed back by VB
            ' conversion from the CStr form the setter writes.
            Return getSetting("LastUpdateChecked")
        End Get
        Set(ByVal value As Date)
            setSetting("LastUpdateChecked", CStr(value))
        End Set
    End Property
    Public Shared Property adultWarn() As Boolean
        Get
            Return getSetting("adultWarn")
        End Get
        Set(ByVal value As Boolean)
            setSetting("adultWarn", CStr(value))
        End Set
    End Property
    Public Shared Property WatchInDefault() As Boolean
        Get
            Return getSetting("WatchInDefault")
        End Get
        Set(ByVal value As Boolean)
            setSetting("WatchInDefault", CStr(value))
        End Set
    End Property
    Public Shared Property PSPRename() As Boolean
        Get
            Return getSetting("PSPRename")
        End Get
        Set(ByVal value As Boolean)
            setSetting("PSPRename", CStr(value))
        End Set
    End Property
    Public Shared Property PSPRenameNumber() As Integer
        Get
            Return getSetting("PSPRenameNumber")
        End Get
        Set(ByVal value As Integer)
            setSetting("PSPRenameNumber", CStr(value))
        End Set
    End Property
    Public Shared Property AddToItunes() As Boolean
        Get
            ' The stored name is spelled "AddToiTunes", not like the property; since lookups are
            ' case-sensitive, files must use this spelling.
            Return getSetting("AddToiTunes")
        End Get
        Set(ByVal value As Boolean)
            setSetting("AddToiTunes", CStr(value))
        End Set
    End Property
    Public Shared Property CacheExpireMinutes() As Integer
        Get
            Return getSetting("CacheExpireMinutes")
        End Get
        Set(ByVal value As Integer)
            setSetting("CacheExpireMinutes", CStr(value))
        End Set
    End Property
    Public Shared Property SettingsVersion() As String
        Get
            Return getSetting("SettingsVersion")
        End Get
        Set(ByVal value As String)
            setSetting("SettingsVersion", value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored text as Object, or Nothing when the name is absent, leaving typed
    ''' conversion to the calling property. The first call loads the files.
    ''' </summary>
    Public Shared Function getSetting(ByVal settingName As String) As Object
        SyncLock storeLock
            loadFileInitially()
            Dim x As Integer = SettingIndex.IndexOf(settingName)
            If x = -1 Then
                Return Nothing
            Else
                Return SettingValues(x)
            End If
        End SyncLock
    End Function

    ''' <summary>
    ''' Appends a new name at the end, or overwrites the existing value unless OnlyAddIfNonExistant
    ''' is True, in which case the first value stays. Nothing is written to disk here.
    ''' </summary>
    Public Shared Sub setSetting(ByVal settingName As String, ByVal settingValue As String, Optional ByVal OnlyAddIfNonExistant As Boolean = False)
        SyncLock storeLock
            loadFileInitially()
            Dim x As Integer = SettingIndex.IndexOf(settingName)
            If x = -1 Then
                SettingIndex.Add(settingName)
                SettingValues.Add(settingValue)
            Else
                If OnlyAddIfNonExistant = False Then
                    SettingValues(x) = settingValue
                Else
                    'do nothing - because value already set here
                End If

            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Writes every pair in store order, defaults included, one "name=value" line each, replacing
    ''' the file whole. Values are percent-encoded so that "=" and line breaks inside them survive;
    ''' for example, "C:\Videos" is written as "C%3A%5CVideos".
    ''' </summary>
    Public Shared Sub applyChanges()
        Dim filename As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "settings.txt")
        Dim toWrite As String = ""
        For x As Integer = 0 To SettingIndex.Count - 1
            Dim settingName As String = CStr(SettingIndex(x))
            Dim settingValue As String = CStr(SettingValues(x))
            toWrite &= settingName & "=" & Uri.EscapeDataString(settingValue) & vbCrLf
        Next
        IO.File.WriteAllText(filename, toWrite)
    End Sub

    Public Shared Sub cancelChanges()
        ' Reloads the defaults and then settings.txt, discarding every set made since the last
        ' applyChanges.
        loadFile()
    End Sub

    Private Shared Sub loadFileInitially()
        If loadedInitially = False Then
            loadFile()
        End If
    End Sub

    Private Shared Sub loadFile()
        SyncLock storeLock
            ' Set before any file is read, because loadSettingFile calls setSetting, whose
            ' loadFileInitially would otherwise start loadFile again and recurse. SyncLock is
            ' re-entrant for the same thread, so the nested locks taken in getSetting and
            ' setSetting do not block.
            loadedInitially = True
            ' Fresh lists drop all earlier values, so a setting removed from both files disappears
            ' after a reload.
            SettingIndex = New ArrayList
            SettingValues = New ArrayList
            'first load default settings
            loadSettingFile(IO.Path.Combine(My.Application.Info.DirectoryPath, "settingsDefault.txt"))
            ' Loaded second with overwrite on, so a name in both files takes the settings.txt
            ' value; for example, default FirstRun=True and saved FirstRun=False gives False.
            loadSettingFile(IO.Path.Combine(My.Application.Info.DirectoryPath, "settings.txt"))
        End SyncLock
    End Sub
    Private Shared Sub loadSettingFile(ByVal filename As String)
        Dim fileText As String
        If IO.File.Exists(filename) Then
            fileText = IO.File.ReadAllText(filename)
        Else
            ' A missing file counts as empty, so no setting is added and no error is raised.
            fileText = ""
        End If
        ' Group 1 takes a line's text up to its first "=", and group 2 the rest of that line.
        ' Since "." does not cross line breaks, lines without "=" are skipped. Both parts are
        ' trimmed and the value is percent-decoded, reversing applyChanges.
        Dim settingsRegex As New System.Text.RegularExpressions.Regex("(.*?)\=([^\r\n]*)", System.Text.RegularExpressions.RegexOptions.Compiled)
        Dim matchCollection As System.Text.RegularExpressions.MatchCollection = settingsRegex.Matches(fileText)
        For Each curmatch As System.Text.RegularExpressions.Match In matchCollection
            setSetting(curmatch.Groups(1).ToString.Trim, Uri.UnescapeDataString(curmatch.Groups(2).ToString.Trim), False)
        Next
    End Sub
    Public Shared Sub UpgradeSettings()
        ' The import runs only while settings.txt is absent; UpgradeSettingsFromConfig ends in
        ' applyChanges, which creates the file, so later calls skip the import.
        If Not IO.File.Exists(IO.Path.Combine(My.Application.Info.DirectoryPath, "settings.txt")) Then
            UpgradeSettingsFromConfig()
        End If
    End Sub
    Public Shared Sub UpgradeSettingsFromConfig()
        Try
            ' Group 5 is the inner text of <value>. A self-closing <value /> leaves it empty.
            ' Values are copied as they appear in the XML, so entities such as &amp; are not
            ' decoded.
            Dim settingsRegex As New System.Text.RegularExpressions.Regex("<setting\sname=""(.*?)""\sserializeAs=""(.*?)"">\s*<value(\s()/>|>(.*?)</value>)", System.Text.RegularExpressions.RegexOptions.Compiled)
            Try
                ' Upgrade brings values from an earlier version's user settings into the current
                ' file before that file is read as plain text.
                My.Settings.Upgrade()
                ' PerUserRoamingAndLocal gives the user.config path holding per-user values; the
                ' file is then read as raw XML, not through the configuration API.
                Dim config As System.Configuration.Configuration = OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal)
                Dim path As String = config.FilePath
                Dim fileText As String = IO.File.ReadAllText(path)
                Dim matchCollection As System.Text.RegularExpressions.MatchCollection = settingsRegex.Matches(fileText)
                For Each curmatch As System.Text.RegularExpressions.Match In matchCollection
                    ' Imported values overwrite any loaded from the text files. Since "." does not
                    ' cross line breaks, a value spanning several lines is not matched and not
                    ' imported.
                    setSetting(curmatch.Groups(1).ToString, curmatch.Groups(5).ToString, False)
                Next
            Catch
            End Try
        Catch
        Finally
            ' Runs whether or not the import failed, since both Catch blocks swallow errors;
            ' settings.txt is then written with whatever the store holds.
            applyChanges()
        End Try
    End Sub
End Class
