''' <summary>
''' Byte with 熄火 as 0, 点火 as 1, 未知 as 2 and 否 as &amp;HFF.
''' </summary>
Public Enum EnumIsPowerOn As Byte
    熄火 = 0
    点火 = 1
    未知 = 2
    否 = &HFF
End Enum
