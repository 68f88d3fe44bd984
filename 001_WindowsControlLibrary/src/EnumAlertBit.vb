''' <summary>
''' Alarm kinds are numbered implicitly from 0 in declaration order, so 紧急报警信息 is 0 and 非法启动报警 is 1.
''' Inserting or moving a member renumbers every member after it.
''' </summary>
Public Enum EnumAlertBit
    紧急报警信息
    非法启动报警
    超速报警
    疲劳驾驶报警
    超载报警
    停车报警
    欠压报警
    断电报警
    过压报警
    网关报警
    越界报警
    震动报警
    入界报警
    路线偏离报警
    非法开门
    Gps短路
    Gps开路
    Acc断
    油电断报警
    停车超时报警
    GSM漫游报警
    怠速报警
    Acc线故障
    非法移动报警
    限制时段报警
    劫持报警
    断线报警
    准备断油电
    喇叭开
    终端布防
    温度报警
    偷油报警
    手柄故障
    卸料报警
    开车不落斗报警
    驾驶超时报警
    进站提示
    出站提示
    电瓶拆除报警
    警笛
    警灯
    回油报警
    GNSS或GPS模块故障
    进出区域报警
    摄像头故障
    天然气报警
    通信故障报警
    终端故障
    传感器故障
    封存报警
    解封报警
    碰撞报警
    侧翻报警
    加油提示
    非法拆除报警
    长时间无数据报警
    桶满报警
    桶倾报警
End Enum
