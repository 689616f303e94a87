Option Strict On
Option Explicit On


Namespace My

<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

    Public Shared ReadOnly Property [Default]() As MySettings
        Get

#If _MyType = "WindowsForms" Then
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("GrabVid")> _
    Public Property ProjectName() As String
        Get
            Return CType(Me("ProjectName"), String)
        End Get
        Set(ByVal value As String)
            Me("ProjectName") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public Property EncoderLimit() As Decimal
        Get
            Return CType(Me("EncoderLimit"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("EncoderLimit") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1")> _
    Public Property DownloadLimit() As Decimal
        Get
            Return CType(Me("DownloadLimit"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("DownloadLimit") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("3")> _
    Public Property ThumbLimit() As Decimal
        Get
            Return CType(Me("ThumbLimit"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("ThumbLimit") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property RemoveOriginalVideos() As Boolean
        Get
            Return CType(Me("RemoveOriginalVideos"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("RemoveOriginalVideos") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("4096")> _
    Public Property downloadBufferSize() As Decimal
        Get
            Return CType(Me("downloadBufferSize"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("downloadBufferSize") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property showLogInfo() As Boolean
        Get
            Return CType(Me("showLogInfo"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("showLogInfo") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("5")> _
    Public Property downloadUpdateFreq() As Decimal
        Get
            Return CType(Me("downloadUpdateFreq"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("downloadUpdateFreq") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("5")> _
    Public Property maxThumbnailCacheSize() As Decimal
        Get
            Return CType(Me("maxThumbnailCacheSize"), Decimal)
        End Get
        Set(ByVal value As Decimal)
            Me("maxThumbnailCacheSize") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("[No Default]")> _
    Public Property defaultPlugin() As String
        Get
            Return CType(Me("defaultPlugin"), String)
        End Get
        Set(ByVal value As String)
            Me("defaultPlugin") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("Taskbar")> _
    Public Property minimizeTo() As String
        Get
            Return CType(Me("minimizeTo"), String)
        End Get
        Set(ByVal value As String)
            Me("minimizeTo") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property showInSystray() As Boolean
        Get
            Return CType(Me("showInSystray"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("showInSystray") = value
        End Set
    End Property
End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.PluginBase.My.MySettings
            Get
                Return Global.PluginBase.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
