''' <summary>
''' Login kind as a byte: 用户名登陆 is 0 and 终端号登陆 is 1.
''' </summary>
Public Enum EnumClientLoginType As Byte
    用户名登陆
    终端号登陆
End Enum
