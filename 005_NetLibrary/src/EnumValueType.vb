''' <summary>
''' Tags how a stored value string should be read. No member takes 4 or 5, so numbering jumps from
''' bool at 3 to fromTo at 6.
''' </summary>
Public Enum EnumValueType
    [int] = 0
    [Double] = 1
    [String] = 2
    [bool] = 3
    fromTo = 6
    arrayListJson = 7
    sendMsgJson = 8
    cableFaultJson = 9
    json = 10
    ''' <summary>
    ''' 2104，需要增加 gateDenyJson
    ''' </summary>
    gateDenyJson = 11
    '2106
    detectInfoJson = 12
    hexString = 13
    pingResult = 14
    '2107
    arrayListImage = 15

    '2205 ,为限制位置终端可重新注册、变更优先IP （最多5个）
    ip = 16
    ipArray = 17
    ipFromTo = 18

    '2205 ,为续传令牌
    tocken = 19

    '2210 ,为纵、横坡度
    doubleArray = 20
End Enum
