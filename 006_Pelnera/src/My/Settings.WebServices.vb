Option Strict On
Option Explicit On

' Addresses of the outside web services this part calls. Each default is the address the code had as a constant;
' set them (user settings, or the exe's .config) to http://127.0.0.1:<port> to use the stand-in in stubs/WebServices.
Namespace My
    Partial Friend NotInheritable Class MySettings

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://m.weather.com.cn")>  _
        Public Property appWeatherAddr() As String
            Get
                Return CType(Me("appWeatherAddr"),String)
            End Get
            Set
                Me("appWeatherAddr") = value
            End Set
        End Property
    End Class
End Namespace
