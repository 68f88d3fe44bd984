Option Strict On
Option Explicit On

' Addresses of the outside web services NetLibrary calls. Each default is the address the code had as a constant;
' set them (user settings, or the exe's .config) to http://127.0.0.1:<port> to use the stand-in in stubs/WebServices.
Namespace My
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance, wrapped by ApplicationSettingsBase.Synchronized so reads and writes
        ''' from several threads are serialized; every property below goes through it.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

        ''' <summary>
        ''' Callers read the addresses through this instance; a separately created MySettings would
        ''' hold its own values and its own unsaved changes.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' User-scoped, so each user can hold their own saved value; the attribute's default is
        ''' used until one is set.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://restapi.amap.com")>  _
        Public Property appGaoDeApiAddr() As String
            Get
                ' The indexer finds the setting by this name, which must match the property name
                ' exactly; a mismatch throws SettingsPropertyNotFoundException at run time, and
                ' the CType fails if the stored value is not a String.
                Return CType(Me("appGaoDeApiAddr"),String)
            End Get
            Set
                ' A change stays in memory until Save is called on the settings; nothing here
                ' calls it.
                Me("appGaoDeApiAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sms3.mobset.com")>  _
        Public Property appObsetSmsAddr() As String
            Get
                ' As with each property here, the getter and setter share one key string; renaming
                ' the property means changing both.
                Return CType(Me("appObsetSmsAddr"),String)
            End Get
            Set
                Me("appObsetSmsAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://112.33.0.176:4489/station/mobile/serverapi.action")>  _
        Public Property appChinaMobileAndTalkAddr() As String
            Get
                Return CType(Me("appChinaMobileAndTalkAddr"),String)
            End Get
            Set
                Me("appChinaMobileAndTalkAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://yktbalance.weighbridge.example")>  _
        Public Property appYktBalanceAddr() As String
            Get
                Return CType(Me("appYktBalanceAddr"),String)
            End Get
            Set
                Me("appYktBalanceAddr") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.NetLibrary.My.MySettings
            Get
                ' The same synchronized shared instance as MySettings.Default, so both paths see
                ' the same values.
                Return Global.NetLibrary.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
