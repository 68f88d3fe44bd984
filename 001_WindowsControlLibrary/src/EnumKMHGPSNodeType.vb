''' <summary>
''' Node types run &amp;H1 to &amp;H6 implicitly, then &amp;H10 and &amp;H11.
''' </summary>
Public Enum EnumKMHGPSNodeType
    数据采集系统 = &H1
    数据记录系统
    数据过滤系统
    通讯服务器
    信息数据库管理
    监控终端

    GPS网闸 = &H10
    GPS数据网关
End Enum
