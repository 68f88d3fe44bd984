''' <summary>
''' 无 is 0, so an unset value reads as none.
''' </summary>
Public Enum EnumOilChangeType
    无 = 0
    稳定 = 1
    减少 = 2
    增加 = 3
    ' names 006_Pelnera writes
    filterZero = 4
End Enum
