''' <summary>
''' Holds states 0 to 4; the three English names alias 已连接, 已断开 and 正在连接.
''' </summary>
Public Enum EnumConnectState
    正在连接
    已连接
    正在断开
    已断开
    无法连接
    CONNECTED = 已连接
    DISCONENCTED = 已断开
    CONNECTTING = 正在连接
End Enum
