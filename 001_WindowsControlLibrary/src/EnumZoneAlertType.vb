''' <summary>
''' Zone alert kind: 未知 is 0, 入区域 is 1 and 出区域 is 2.
''' </summary>
Public Enum EnumZoneAlertType
    未知 = 0
    入区域 = 1
    出区域 = 2
End Enum
