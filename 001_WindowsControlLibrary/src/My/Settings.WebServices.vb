Option Strict On
Option Explicit On

' Addresses of the outside web services this part calls. Each default is the address the code had as a constant;
' set them (user settings, or the exe's .config) to http://127.0.0.1:<port> to use the stand-in in stubs/WebServices.
Namespace My
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' User-scoped setting: a value set at run time stays in memory until My.Settings.Save
        ''' writes it to the user's config. Until then, or when no saved value exists, the
        ''' attribute's default is returned.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://api.map.baidu.com")>  _
        Public Property appBaiduApiAddr() As String
            Get
                ' The indexer key must match the property name exactly. A key with no matching
                ' setting throws SettingsPropertyNotFoundException instead of falling back to the
                ' default.
                Return CType(Me("appBaiduApiAddr"),String)
            End Get
            Set
                ' Assigning through the indexer raises SettingChanging before storing the value,
                ' so a handler can cancel the change, and then raises PropertyChanged.
                Me("appBaiduApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' Each address is kept under its own key, so overriding one leaves every other setting at
        ''' its own value or default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://restapi.amap.com")>  _
        Public Property appGaoDeApiAddr() As String
            Get
                ' CType is needed because Option Strict On forbids an implicit narrowing from the
                ' Object that the indexer returns.
                Return CType(Me("appGaoDeApiAddr"),String)
            End Get
            Set
                Me("appGaoDeApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over these accessors when Just My Code is
        ''' on.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apis.map.qq.com")>  _
        Public Property appQQApiAddr() As String
            Get
                Return CType(Me("appQQApiAddr"),String)
            End Get
            Set
                Me("appQQApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' For a String setting the DefaultSettingValue text is used as it stands, so the scheme
        ''' has to be part of it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://api.go2map.com")>  _
        Public Property appSogouApiAddr() As String
            Get
                Return CType(Me("appSogouApiAddr"),String)
            End Get
            Set
                Me("appSogouApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' This setting and appGoogleMapsAddr are read independently, so changing one does not move
        ''' the other.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://maps.googleapis.com")>  _
        Public Property appGoogleApisAddr() As String
            Get
                Return CType(Me("appGoogleApisAddr"),String)
            End Get
            Set
                Me("appGoogleApisAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://maps.google.com")>  _
        Public Property appGoogleMapsAddr() As String
            Get
                Return CType(Me("appGoogleMapsAddr"),String)
            End Get
            Set
                Me("appGoogleMapsAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' To override a user-scoped value in the exe's .config, it has to sit under the
        ''' userSettings section for this settings class. An applicationSettings entry is not read
        ''' for it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://api.cellid.cn")>  _
        Public Property appCellIdApiAddr() As String
            Get
                Return CType(Me("appCellIdApiAddr"),String)
            End Get
            Set
                Me("appCellIdApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' This default carries an explicit port, so a replacement has to carry its own port
        ''' wherever one is needed.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://api.cellocation.com:81")>  _
        Public Property appCellocationApiAddr() As String
            Get
                Return CType(Me("appCellocationApiAddr"),String)
            End Get
            Set
                Me("appCellocationApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' Reset on the settings object puts every user value, this one included, back to its
        ''' attribute default.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://dysmsapi.aliyuncs.com")>  _
        Public Property appAliSmsApiAddr() As String
            Get
                Return CType(Me("appAliSmsApiAddr"),String)
            End Get
            Set
                Me("appAliSmsApiAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' Renaming this property means renaming the key string in both accessors, or saved user
        ''' values stop being found.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sms.example")>  _
        Public Property appSoltetixSmsAddr() As String
            Get
                Return CType(Me("appSoltetixSmsAddr"),String)
            End Get
            Set
                Me("appSoltetixSmsAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' Kept apart from appSoltetixSmsAddr, with its own key and a default that includes a port.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://203.0.113.10:6068")>  _
        Public Property appSoltetixSmsAddr2() As String
            Get
                Return CType(Me("appSoltetixSmsAddr2"),String)
            End Get
            Set
                Me("appSoltetixSmsAddr2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://sms3.mobset.com")>  _
        Public Property appObsetSmsAddr() As String
            Get
                Return CType(Me("appObsetSmsAddr"),String)
            End Get
            Set
                Me("appObsetSmsAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' A value assigned here lasts only for the current run unless Save is called afterwards.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://poll.kuaidi100.com")>  _
        Public Property appKuaiDiPollAddr() As String
            Get
                Return CType(Me("appKuaiDiPollAddr"),String)
            End Get
            Set
                Me("appKuaiDiPollAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.kuaidi100.com")>  _
        Public Property appKuaiDiAddr() As String
            Get
                Return CType(Me("appKuaiDiAddr"),String)
            End Get
            Set
                Me("appKuaiDiAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://glcx.moc.gov.cn")>  _
        Public Property appHighWayInfoAddr() As String
            Get
                Return CType(Me("appHighWayInfoAddr"),String)
            End Get
            Set
                Me("appHighWayInfoAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' The three appFiveSheet settings are independent, and all three defaults share one port.
        ''' The one a caller reads decides which host it reaches.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://203.0.113.10:8082")>  _
        Public Property appFiveSheetAddr() As String
            Get
                Return CType(Me("appFiveSheetAddr"),String)
            End Get
            Set
                Me("appFiveSheetAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://10.1.248.89:8082")>  _
        Public Property appFiveSheetIntervalAddr() As String
            Get
                Return CType(Me("appFiveSheetIntervalAddr"),String)
            End Get
            Set
                Me("appFiveSheetIntervalAddr") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://10.1.248.86:8082")>  _
        Public Property appFiveSheetTestAddr() As String
            Get
                Return CType(Me("appFiveSheetTestAddr"),String)
            End Get
            Set
                Me("appFiveSheetTestAddr") = value
            End Set
        End Property

        ''' <summary>
        ''' This default is a composite format pattern, and its {0} must be filled, for example by
        ''' String.Format, before it is a usable address. A replacement without {0} makes
        ''' String.Format ignore the argument.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://{0}")>  _
        Public Property appZJXLApiAddr() As String
            Get
                Return CType(Me("appZJXLApiAddr"),String)
            End Get
            Set
                Me("appZJXLApiAddr") = value
            End Set
        End Property
    End Class
End Namespace
