''' <summary>
''' Codes 0 to 9 run implicitly, and 定距跟踪 follows 定时跟踪 as &amp;H34.
''' </summary>
Public Enum EnumKMHGPSCmdCmdPacket
    数据库更新通知 = 0
    解除抢劫报警
    车载台复位
    车载台缓冲区复位
    查询位置
    停止查询
    锁门
    开门
    断油
    通油

    读模拟电压 = &H10

    定时跟踪 = &H33
    定距跟踪
End Enum
