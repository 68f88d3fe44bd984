''' <summary>
''' Byte values are implicit: 女 is 0, 男 is 1 and 未知 is 2.
''' </summary>
Public Enum EnumSex As Byte
    女
    男
    未知
End Enum
