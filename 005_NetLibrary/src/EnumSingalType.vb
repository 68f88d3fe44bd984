''' <summary>
''' 1 to 6 equal the Modbus function codes their names describe; 7 to 26 are unassigned.
''' </summary>
Public Enum EnumSingalType As Byte
#Region "06,05"
    读取线圈状态01 = &H1S
    读取输入状态02 = &H2S
    读取保持寄存器03 = &H3S
    读取输入寄存器04 = &H4S
    强置单线圈05 = &H5S
    预置单寄存器06 = &H6S
#End Region
    查询在线 = 27 '0x1a
    '2107
    下发透传 = 28 '0x1b
    打开透传 = 29 '0x1c
    关闭透传 = 30 '0x1d
    上传透传 = 31 '0x1e

    打开Flir = 32 '0x20
    关闭Flir = 33 '0x21
    '2301
    ''' <summary>
    ''' 下发ping命令38(*), 终端返回ping结果39(*）。
    ''' </summary>
    实时ping = 34
    巡检 = 35
    工机具通知 = 36

End Enum
