Namespace GBPlatform
''' <summary>
''' Implicit values 0 to 3, in the same order as the comment on the declaration.
''' </summary>
Public Enum EnumActionType As Byte    '0：平台下发指令  1：定时动作  2：抢劫报警触发  3:碰撞侧翻报警触发
    平台下发指令
    定时动作
    抢劫报警触发
    碰撞侧翻报警触发
End Enum
End Namespace
