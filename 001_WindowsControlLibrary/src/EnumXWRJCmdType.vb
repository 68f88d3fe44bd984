''' <summary>
''' Command categories numbered 1 to 5, with later members counting up implicitly.
''' </summary>
Public Enum EnumXWRJCmdType As Byte
    参数设置与参数查询 = 1
    定位监控
    调度
    安防
    摄像头控制与采集
End Enum
