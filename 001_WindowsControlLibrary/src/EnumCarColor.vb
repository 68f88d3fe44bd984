''' <summary>
''' Numbering starts at 1 and runs to 其它 = 10. A zero byte matches no color.
''' </summary>
Public Enum EnumCarColor As Byte
    蓝色 = 1
    黄色
    黑色
    白色
    红色
    银色
    绿色
    紫色
    灰色
    其它
    ' names 006_Pelnera writes
    白 = 白色
End Enum
