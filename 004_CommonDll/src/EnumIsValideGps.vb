''' <summary>
''' Stored in one byte, and 255 (否) lies outside the range 0 to 2.
''' </summary>
Public Enum EnumIsValideGps As Byte
    无效 = 0
    高精度 = 1
    粗精度 = 2
    否 = 255
    IsValide = 高精度
End Enum
