''' <summary>
''' 汽油 = 1, so 柴油 to 电动 are 2 to 5. 其他 = 9, and 0 has no name.
''' </summary>
Public Enum EnumFuelType As Byte
    汽油 = 1
    柴油
    天然气
    液化气
    电动
    其他 = 9
End Enum
