Option Strict On
Option Explicit On


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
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
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property settings_resetrequired() As Boolean
            Get
                Return CType(Me("settings_resetrequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("settings_resetrequired") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property settings_upgraderequired() As Boolean
            Get
                Return CType(Me("settings_upgraderequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("settings_upgraderequired") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property login_user() As String
            Get
                Return CType(Me("login_user"), String)
            End Get
            Set(ByVal value As String)
                Me("login_user") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property login_password() As String
            Get
                Return CType(Me("login_password"), String)
            End Get
            Set(ByVal value As String)
                Me("login_password") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property proxy_enabled() As Boolean
            Get
                Return CType(Me("proxy_enabled"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("proxy_enabled") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property proxy_url() As String
            Get
                Return CType(Me("proxy_url"), String)
            End Get
            Set(ByVal value As String)
                Me("proxy_url") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property proxy_port() As String
            Get
                Return CType(Me("proxy_port"), String)
            End Get
            Set(ByVal value As String)
                Me("proxy_port") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property proxy_user() As String
            Get
                Return CType(Me("proxy_user"), String)
            End Get
            Set(ByVal value As String)
                Me("proxy_user") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property proxy_password() As String
            Get
                Return CType(Me("proxy_password"), String)
            End Get
            Set(ByVal value As String)
                Me("proxy_password") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("900, 650")> _
        Public Property form_windowsize() As Global.System.Drawing.Size
            Get
                Return CType(Me("form_windowsize"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("form_windowsize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Normal")> _
        Public Property form_windowstate() As Global.System.Windows.Forms.FormWindowState
            Get
                Return CType(Me("form_windowstate"), Global.System.Windows.Forms.FormWindowState)
            End Get
            Set(ByVal value As Global.System.Windows.Forms.FormWindowState)
                Me("form_windowstate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property form_windowlocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("form_windowlocation"), Global.System.Drawing.Point)
            End Get
            Set(ByVal value As Global.System.Drawing.Point)
                Me("form_windowlocation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("250")> _
        Public Property splitContainerTherapies_splitterdistance() As Integer
            Get
                Return CType(Me("splitContainerTherapies_splitterdistance"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("splitContainerTherapies_splitterdistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property panelLogin_layout() As Boolean
            Get
                Return CType(Me("panelLogin_layout"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("panelLogin_layout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property panelSettings_layout() As Boolean
            Get
                Return CType(Me("panelSettings_layout"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("panelSettings_layout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property panelHelp_layout() As Boolean
            Get
                Return CType(Me("panelHelp_layout"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("panelHelp_layout") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property message_usagerate() As Boolean
            Get
                Return CType(Me("message_usagerate"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("message_usagerate") = value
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
        Friend ReadOnly Property Settings() As Global.zalmeno.happy.My.MySettings
            Get
                Return Global.zalmeno.happy.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
