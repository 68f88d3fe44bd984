''' <summary>
''' Three Byte codes. 未投保 is 0, so an unset field is 未投保.
''' </summary>
Public Enum EnumBaoXianStatus As Byte
    未投保 = 0
    已投保
    已投保但未达到标准
End Enum
