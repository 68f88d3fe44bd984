''' <summary>
''' Two Byte enums. EnumCancelReason numbers 0 to 3, then 其它 = 99.
''' </summary>
Public Enum EnumDriverWorkState As Byte
    无
    登签
    退签
    身份上报
    其它
End Enum

Public Enum EnumCancelReason As Byte
    改乘其它出行工具 = 0
    等待时间太长 = 1
    临时有事 = 2
    点错了 = 3
    其它 = 99
End Enum
