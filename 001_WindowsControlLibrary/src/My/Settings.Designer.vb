Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.3.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public Property appCommAddr() As String
            Get
                Return CType(Me("appCommAddr"),String)
            End Get
            Set
                Me("appCommAddr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5555")>  _
        Public Property appCommPort() As Integer
            Get
                Return CType(Me("appCommPort"),Integer)
            End Get
            Set
                Me("appCommPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4999")>  _
        Public Property appLocalListenPort() As Integer
            Get
                Return CType(Me("appLocalListenPort"),Integer)
            End Get
            Set
                Me("appLocalListenPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public Property appDbAddr() As String
            Get
                Return CType(Me("appDbAddr"),String)
            End Get
            Set
                Me("appDbAddr") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public Property appTransMitServerIP() As String
            Get
                Return CType(Me("appTransMitServerIP"),String)
            End Get
            Set
                Me("appTransMitServerIP") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5600")>  _
        Public Property appTransMitServerPort() As Integer
            Get
                Return CType(Me("appTransMitServerPort"),Integer)
            End Get
            Set
                Me("appTransMitServerPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4133")>  _
        Public Property appDbPort() As Integer
            Get
                Return CType(Me("appDbPort"),Integer)
            End Get
            Set
                Me("appDbPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")>  _
        Public Property appDbUsername() As String
            Get
                Return CType(Me("appDbUsername"),String)
            End Get
            Set
                Me("appDbUsername") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")>  _
        Public Property appDbPass() As String
            Get
                Return CType(Me("appDbPass"),String)
            End Get
            Set
                Me("appDbPass") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5601")>  _
        Public Property appTransMitServerPort2() As Integer
            Get
                Return CType(Me("appTransMitServerPort2"),Integer)
            End Get
            Set
                Me("appTransMitServerPort2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property appClientID() As String
            Get
                Return CType(Me("appClientID"),String)
            End Get
            Set
                Me("appClientID") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("client")>  _
        Public Property appClientPass() As String
            Get
                Return CType(Me("appClientPass"),String)
            End Get
            Set
                Me("appClientPass") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("203.0.113.10")>  _
        Public Property appRemoteServerIP() As String
            Get
                Return CType(Me("appRemoteServerIP"),String)
            End Get
            Set
                Me("appRemoteServerIP") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9123")>  _
        Public Property appRemoteServerPort() As Integer
            Get
                Return CType(Me("appRemoteServerPort"),Integer)
            End Get
            Set
                Me("appRemoteServerPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("410146")>  _
        Public Property appLocalUserId() As Integer
            Get
                Return CType(Me("appLocalUserId"),Integer)
            End Get
            Set
                Me("appLocalUserId") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("YOUR_LOCAL_USER_PASSWORD")>  _
        Public Property appLocalUserPwd() As String
            Get
                Return CType(Me("appLocalUserPwd"),String)
            End Get
            Set
                Me("appLocalUserPwd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("410146")>  _
        Public Property appConnectCode() As Integer
            Get
                Return CType(Me("appConnectCode"),Integer)
            End Get
            Set
                Me("appConnectCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3000")>  _
        Public Property appLocalServerPort() As Integer
            Get
                Return CType(Me("appLocalServerPort"),Integer)
            End Get
            Set
                Me("appLocalServerPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property appPtName() As String
            Get
                Return CType(Me("appPtName"),String)
            End Get
            Set
                Me("appPtName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("117.1111")>  _
        Public Property appLng() As Single
            Get
                Return CType(Me("appLng"),Single)
            End Get
            Set
                Me("appLng") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("36.1111")>  _
        Public Property appLat() As Single
            Get
                Return CType(Me("appLat"),Single)
            End Get
            Set
                Me("appLat") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")>  _
        Public Property appDatabaseServerPass() As String
            Get
                Return CType(Me("appDatabaseServerPass"),String)
            End Get
            Set
                Me("appDatabaseServerPass") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("sa")>  _
        Public Property appDatabaseServerUsername() As String
            Get
                Return CType(Me("appDatabaseServerUsername"),String)
            End Get
            Set
                Me("appDatabaseServerUsername") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1433")>  _
        Public Property appDatabaseServerPort() As Integer
            Get
                Return CType(Me("appDatabaseServerPort"),Integer)
            End Get
            Set
                Me("appDatabaseServerPort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public Property appDatabaseServerAddr() As String
            Get
                Return CType(Me("appDatabaseServerAddr"),String)
            End Get
            Set
                Me("appDatabaseServerAddr") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public ReadOnly Property appDatabaseType() As Integer
            Get
                Return CType(Me("appDatabaseType"),Integer)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.WindowsControlLibrary.My.MySettings
            Get
                Return Global.WindowsControlLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
