''' <summary>
''' One-byte flag where 无 is 0 and 有 is 1.
''' </summary>
Public Enum EnumAddrResult As Byte
    无 = 0
    有 = 1
End Enum
