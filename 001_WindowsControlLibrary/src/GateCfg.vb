''' <summary>
''' Plain settings holder with no logic: a communication address and port, a transmit server IP and
''' port, a local listen port, and database address, credentials and port.
''' </summary>
Public Class GateCfg
    Public Property appCommAddr As String
    Public Property AppCommPort As Integer
    Public Property AppDbValue As String
    Public Property AppTransMitServerIP As String
    Public Property AppTransMitServerPort As Integer
    Public Property appLocalListenPort As String
    Public Property AppDatabaseAddr As String
    Public Property AppDatabaseUsername As String
    Public Property AppDatabasePwd As String
    Public Property AppDatabasePort As Integer
End Class
