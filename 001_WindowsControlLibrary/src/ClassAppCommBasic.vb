''' <summary>
''' The header of one app UDP packet (command, user and device type, serial number, sender's
''' terminal ID or IMEI, and where it came from), handed with each event of ClassAppCommServer and
''' ClassTaxiNetCallServer so a handler can answer the sender.
''' </summary>
Public Class ClassAppCommBasic
    Public Property cmd As EnumAppUdpCmd
    Public Property cuserType As EnumClientUserType
    Public Property deviceType As EnumAccessDeviceType
    Public Property ip As String
    Public Property port As Integer
    Public Property recBytes As Byte()
    Public Property serialNo As UInt16
    Public Property tidImei As String
End Class
