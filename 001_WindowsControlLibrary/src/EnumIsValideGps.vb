''' <summary>
''' Byte with 无效 as 0, 高精度 as 1, 粗精度 as 2 and 否 as &amp;HFF.
''' </summary>
Public Enum EnumIsValideGps As Byte
    无效 = 0
    高精度 = 1
    粗精度 = 2
    否 = &HFF
End Enum
