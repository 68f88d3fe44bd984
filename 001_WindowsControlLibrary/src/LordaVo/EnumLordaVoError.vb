' Error bytes &H1 to &H10 are single bits, and &HFF is 未知错误.
Namespace LordaVo
Public Enum EnumLordaVoError As Byte
    校验错 = &H1
    长度错 = &H2
    头尾错误 = &H4
    非法命令_无法识别的协议号 = &H8
    车台ID号码错误 = &H10
    未知错误 = &HFF
End Enum
End Namespace
