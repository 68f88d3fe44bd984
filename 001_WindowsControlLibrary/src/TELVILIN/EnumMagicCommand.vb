' Integer packet-kind markers; the three values are distinct and set explicitly.
Namespace TELVILIN
Public Enum EnumMagicCommand As Integer
    成功响应包 = &H20101104
    失败响应包 = &H19831204
    一般通讯包 = &H19830920
End Enum
End Namespace
