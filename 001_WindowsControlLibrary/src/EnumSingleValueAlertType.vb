''' <summary>
''' Values are letter character codes: voc is 69, hs 70.
''' </summary>
Public Enum EnumSingleValueAlertType As Byte
    voc = Asc("E")
    hs = Asc("F")

End Enum
