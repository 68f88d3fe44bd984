''' <summary>
''' Positioning validity stored in one byte; many names are aliases of 0, 1 or 2.
''' </summary>
Public Enum EnumIsValideGps As Byte
    无效 = 0
    高精度 = 1
    粗精度 = 2
    否 = 255
    有效 = 高精度
    IsValide = 高精度
    有效定位 = 高精度
    已定位 = 高精度
    VALUE_GPS = 高精度
    未定位 = 无效
    基站定位 = 粗精度
    未知 = 3
    ' names 006_Pelnera writes
    其他 = 4
    固定 = 5
End Enum
