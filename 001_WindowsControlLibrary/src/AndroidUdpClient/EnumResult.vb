' One-byte result code where 失败 is 0 and 成功 is 1.
Namespace AndroidUdpClient
Public Enum EnumResult As Byte
    失败 = 0
    成功 = 1
End Enum
End Namespace
