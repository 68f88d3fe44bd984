' Holds one row of the doorDeviceSetting table as ClassDoorDeviceSettingManager reads and writes
' it, with sn and port set to -1 until real values are loaded.
Imports System
Imports CommonDll.ClassMyLog
Public Class ClassDoorDeviceSetting
    Public Property sn As Integer = -1
    Public Property doorName As String = ""
    Public Property doorType As EnumDoorType = EnumDoorType.库房门
    Public Property devicePosition As EnumDoorDevicePosition = EnumDoorDevicePosition.入口
    Public Property deviceId As String = ""
    Public Property deviceType As EnumDoorDeviceType = EnumDoorDeviceType.大华视频
    Public Property ip As String = ""
    Public Property port As Integer = -1
    Public Property orgCode As String = ""
    Public Property createDate As Date = Now
End Class
