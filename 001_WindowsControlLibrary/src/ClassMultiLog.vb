''' <summary>
''' Serializable data record for one log or message entry: sender and receiver, device numbers,
''' content, type and subtype, read flag, sn and tag. createDate is set to the current time when the
''' object is created.
''' </summary>
<Serializable()>
Public Class ClassMultiLog
    Public Property isRead As Boolean
    Public Property sn As Integer = 0
    Public Property msgSender As String = ""
    Public Property sendDeviceNum As String = "" ''发送者的设备ID
    Public Property msgContent As String = ""
    Public Property rcvDeviceNum As String = ""
    Public Property msgReceiver As String = ""
    Public Property msgType As EnumMultiLogType = EnumMultiLogType.未知
    Public Property msgReceiverName As String = ""
    Public Property createDate As Date = Now
    Public Property subMsgType As Integer = 0
    Public Property tag As String = "" '' 其他无此项用等于空字符串。
End Class
