''' <summary>
''' Result codes: 成功 is 1, 无结果 is 0, and the other outcomes are negative, down to -999.
''' </summary>
Public Enum EnumDatabaseOprFaultResult As Integer
    成功 = 1
    无结果 = 0
    打开数据库失败 = -1
    插入失败 = -2
    删除失败 = -3
    更新失败 = -4
    已存在 = -5
    无车辆信息 = -6
    意外失败 = -999


End Enum
<Serializable()> _
    Public Enum EnumDatabaseOprState As Byte
    更新
    添加
    删除
    未知
    新增 = 添加
    修改 = 更新
End Enum
