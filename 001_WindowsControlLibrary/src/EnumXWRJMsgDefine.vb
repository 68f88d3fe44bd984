''' <summary>
''' 消息 is 0, and 确认 sets the high bit, &amp;H80.
''' </summary>
Public Enum EnumXWRJMsgDefine As Byte
    消息 = 0
    确认 = &H80
End Enum
