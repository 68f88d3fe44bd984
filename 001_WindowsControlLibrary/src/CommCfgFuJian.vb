''' <summary>
''' Holds communication and database settings as plain auto-properties with no validation or
''' defaults; the relay server's two TCP ports, the database port and the serial port number are
''' Integers, everything else is String.
''' </summary>
Public Class CommCfgFuJian
    Public Property ClientPass As String

    '服务器ID
    Public Property ClientID As String

    '中转服务器IP地址
    Public Property TransmitServerIP As String

    '中转服务器端口2
    Public Property TransMitserverTcp2 As Integer

    '中转服务器端口1
    Public Property transmitServerTcp1 As Integer

    '数据库地址
    Public Property DBAddr As String

    '数据库用户名
    Public Property DBUsername As String

    '数据库端口
    Public Property DBPort As Integer

    '串口号
    Public Property CommPort As Integer

    '通讯地址
    Public Property CommAddr As String

    Public Property DBPass As String

End Class
