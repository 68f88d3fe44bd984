''' <summary>
''' Byte source codes are implicit, from 未知 at 0 up to BS at 5.
''' </summary>
Public Enum EnumCommandSrc As Byte
    未知
    安卓
    苹果
    微信
    FLASH
    BS
End Enum
