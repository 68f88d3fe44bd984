''' <summary>
''' Byte-backed query types that start at 1, so zero matches neither member.
''' </summary>
Public Enum EnumTaxiMsgRecordQueryType As Byte
    叫车电话 = 1
    接单车牌号 = 2
End Enum
