''' <summary>
''' Holds communication and database connection settings in twelve public read-write properties,
''' with no logic or validation. Callers set and read every value; unset integers stay 0 and strings
''' stay Nothing.
''' </summary>
Public Class CommCfgHeNan

    Public Property ConnCode As Integer
    Public Property ClientPass As String
    Public Property ClientID As String
    Public Property RemoteServerIP As String
    Public Property localServerPort As Integer
    Public Property RemoteServerPort As Integer
    Public Property DBAddr As String
    Public Property DBUsername As String
    Public Property DBPort As Integer
    Public Property CommPort As Integer
    Public Property CommAddr As String
    Public Property DBPass As String

End Class
