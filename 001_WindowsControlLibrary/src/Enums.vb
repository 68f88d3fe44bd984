''' <summary>
''' Declares named numeric codes, one Enum per kind of value: device and protocol commands, register
''' and coil addresses, alarm codes, states, and option lists. No enum holds state or runs code, so
''' each member only fixes a number, and changing a value changes what every stored or compared
''' number means. Several enums give one value more than one name through alias members; for such a
''' value, ToString or Enum.GetName may return any of its names. Many enums reserve a high value,
''' often 99, above their real range for an "all", "other" or "unknown" choice. Enums backed by Byte
''' cannot go past 255.
''' </summary>
Public Enum EnumReportSrcAddr As Byte
    流量计st = 0
    流量计et = 1
    流量计st1 = 2
    流量计et1 = 3
    精确统计 = 4
    开关点火统计 = 5
    综合统计 = 6
    综合统计结束 = 7
    ' names 006_Pelnera writes
    开始地址 = 8
    结束地址 = 9
End Enum

''' <summary>
''' Five of the English aliases reuse existing values, so a stored 3 may format as 异常增加 or
''' addOilFast. Only moneyLostOil adds a new value, 9, which gives a contiguous range of 0 to 9.
''' </summary>
Public Enum EnumOilState As Byte
    正常增加 = 0
    正常减少 = 1
    正常浮动 = 2
    异常增加 = 3
    异常减少 = 4
    正常 = 5
    未知 = 6
    稳定 = 7
    未知2 = 8
    ' names 006_Pelnera writes
    addOil = 正常增加
    addOilFast = 异常增加
    drainOil = 异常减少
    badOilStatus = 未知
    badOilDerive = 未知2
    moneyLostOil = 9
End Enum

''' <summary>
''' Backed by Integer rather than Byte. Values run 0 to 3 without a gap, so an unassigned field
''' holds 停止状态.
''' </summary>
Public Enum EnumSpeedChangeType As Integer
    停止状态 = 0
    正常状态 = 1
    怠速状态 = 2
    超速状态 = 3
End Enum

''' <summary>
''' These are the standard Modbus function codes and go on the wire unchanged; &amp;H10 is 16. No
''' member is 0.
''' </summary>
Public Enum EnumStandardModbusCmd As Byte
    读线圈 = 1
    读离散输入 = 2
    读保持寄存器 = 3
    读寄存器 = 4
    写保持寄存器 = &H10
End Enum

''' <summary>
''' Local command numbers running 0 to 12 without gaps, with 无 = 0 as the unassigned value. They are
''' not Modbus function codes: 3 here is 查询内机保持寄存器, while 3 in EnumStandardModbusCmd is 读保持寄存器. A
''' cast between the two keeps the number but not the meaning.
''' </summary>
Public Enum EnumKongTiaoCommands As Byte
    无 = 0
    查询内机线圈 = 1
    查询内机输入寄存器 = 2
    查询内机保持寄存器 = 3
    查询外机线圈 = 4
    查询外机输入寄存器 = 5
    设置内机制冷系统开关 = 6
    设置内机设定模式 = 7
    设置内机风速 = 8
    设置内机温度 = 9
    设置内机定时开机时间 = 10
    设置内机定时关机时间 = 11
    设置内机辅助功能状态 = 12
End Enum

''' <summary>
''' Mode numbers here start at 0, while the same mode names in EnumMediaInDoorCoils start at 1. For
''' example, 制冷模式 is 3 here and coil 4 there, so the two cannot be cast into each other.
''' </summary>
Public Enum EnumMediaSettingWorkMode As Byte
    送风模式 = 0
    除湿模式 = 1
    制热模式 = 2
    制冷模式 = 3
    自动模式 = 4
    模式锁定 = 5
    开关机 = 6
End Enum

''' <summary>
''' 自动风 is 7, not 3; values 3 to 6 have no member.
''' </summary>
Public Enum EnumMediaSettingFanSpeed As Byte
    高风档 = 0
    中风档 = 1
    低风档 = 2
    自动风 = 7
End Enum

''' <summary>
''' Values 0 to 6 are contiguous, and 关闭 = 0 is what an unassigned field holds.
''' </summary>
Public Enum EnumMediaIndoorColdSystemMode As Byte
    关闭 = 0
    夏季制冷17度低风 = 1
    夏季制冷24度中风 = 2
    夏季制冷26度高风 = 3
    冬季制热30度高风 = 4
    冬季制热26度中风 = 5
    冬季制热24度低风 = 6
End Enum

''' <summary>
''' The default value 0 is 查询, so an unassigned field reads as this member rather than as either of
''' the other two.
''' </summary>
Public Enum EnumSetModePara As Byte
    查询 = 0
    设置或打开 = 1
    取消或清零或关闭 = 2
End Enum

Public Enum EnumIsBatched As Byte
    未处理 = 0
    已处理 = 1
End Enum

''' <summary>
''' Because 未知 = 0, a field never set reads as 未知.
''' </summary>
Public Enum EnumJingGaiType As Byte
    未知 = 0
    球墨 = 1
    水泥 = 2
    铸铁 = 3
End Enum

''' <summary>
''' No member is 0, so the default value of a field names no operation.
''' </summary>
Public Enum EnumLYGOprType As Byte
    添加 = 1
    修改 = 2
    删除 = 3
End Enum

''' <summary>
''' 未知 = 222 lies outside 0 to 6, so it never clashes with a real state.
''' </summary>
Public Enum EnumKuaiDi100State As Integer
    在途 = 0
    揽件 = 1
    疑难 = 2
    签收 = 3
    退签 = 4
    派件 = 5
    退回 = 6
    未知 = 222
End Enum

''' <summary>
''' none = 0 is the unassigned value. Each _REQ member is directly followed by its _RESP at one
''' higher: LOGIN_REQ is 1 and LOGIN_RESP is 2.
''' </summary>
Public Enum EnumLedCommand As Integer
    none = 0
    LOGIN_REQ = 1
    LOGIN_RESP = 2
    GETONLINELIST_REQ = 3
    GETONLINELIST_RESP = 4
    UPLOADDATA = 5
    DOWNLOADDATA = 6
    CHANGEOFSTATE_INFO = 7
    LINK = 8
    ''' <summary>
    ''' The three Ex members take values after LINK = 8. GETONLINELIST_REQEx is 9, which is 6 above
    ''' GETONLINELIST_REQ = 3, and CHANGEOFSTATE_INFOEx is 11, which is 4 above CHANGEOFSTATE_INFO =
    ''' 7.
    ''' </summary>
    GETONLINELIST_REQEx = 9
    GETONLINELIST_RESPEx = 10
    CHANGEOFSTATE_INFOEx = 11
End Enum

''' <summary>
''' Values 0 to 5 are contiguous, so an unassigned field selects the member at 0.
''' </summary>
Public Enum EnumSmsProvider As Byte
    皓星通 = 0
    广州易信 = 1
    皓星通1 = 2
    榛子短信 = 3
    阿里云 = 4
    上海大汉三通 = 5
End Enum

''' <summary>
''' 无配置 = 0 is the unassigned value. The four real outcomes take 1 to 4.
''' </summary>
Public Enum EnumIsPointInRadius As Byte
    无配置 = 0
    在起点范围内 = 1
    在终点范围内 = 2
    不在起点也不在终点 = 3
    从起点到终点 = 4
End Enum

''' <summary>
''' 默认 is 2, not 0, so an unassigned field reads as 时间优先 rather than 默认.
''' </summary>
Public Enum EnumRoadInfoSortRule As Byte
    时间优先 = 0
    距离优先 = 1
    默认 = 2
End Enum

''' <summary>
''' Values 0 to 3 without gaps, with 查询监听号码 as the default.
''' </summary>
Public Enum EnumListenType As Byte
    查询监听号码 = 0
    设置监听号码 = 1
    设置直接监听 = 2
    直接通话 = 3
End Enum

Public Enum EnumTransDataMode As Byte
    完整数据 = 0
    透传数据 = 1
End Enum

''' <summary>
''' Both names start with an underscore because a Visual Basic identifier cannot begin with a digit.
''' </summary>
Public Enum EnumLedSplitType As Byte
    _7e = 0
    _24 = 1
End Enum

Public Enum EnumServerName As Integer
    公众用户 = 0
    金风服务器 = 1
End Enum

''' <summary>
''' Backed by Integer, values 0 to 2. An unassigned field reads as 运输日志.
''' </summary>
Public Enum EnumTransLogLogType As Integer
    运输日志 = 0
    停车点 = 1
    异常报警点 = 2
End Enum

''' <summary>
''' Values come in separate blocks: 0 to 5, 30 to 31, 50 to 53, and then 98 and 99 above every
''' device value. A new member placed inside one of these blocks would collide with an existing
''' value.
''' </summary>
Public Enum EnumUserLoginMode As Byte
    未知 = 0
    安卓 = 1
    苹果 = 2
    微信 = 3
    FLASH = 4
    BS = 5
    安卓中转库 = 30
    苹果中转库 = 31
    网约车安卓司机端 = 50
    网约车苹果司机端 = 51
    网约车安卓乘客端 = 52
    网约车苹果乘客端 = 53
    后台 = 98
    所有 = 99
End Enum

''' <summary>
''' Addresses skip 10 to 15, 26 to 31 and 40 to 50, among others, so no value can be worked out from
''' its neighbour; keep each one exactly as listed.
''' </summary>
Public Enum EnumMediaOutDoorCoils As Byte
    制冷模式 = 1
    制热模式 = 2
    锁定标志 = 7
    强制锁定 = 8
    低风挡 = 9
    中风挡 = 16
    高风挡 = 17
    四通阀ST1 = 23
    辅助四通阀ST2 = 24
    电磁阀SV1 = 25
    喷液冷却电磁阀SV2 = 32
    电磁阀SV3 = 33
    电磁阀SV4 = 34
    电磁阀SV5 = 35
    电磁阀SV6 = 36
    压缩机1 = 37
    压缩机2 = 38
    压缩机3 = 39
    ''' <summary>
    ''' From here the members are fault and protection coils whose code letters do not follow
    ''' address order. For example, E4预留 = 54 comes before E3T3或者T4或者数码压缩机排气温度传感器故障 = 55, and H1 =
    ''' 67 comes before H0 = 68.
    ''' </summary>
    E0室外机通讯故障 = 51
    E1相序错或缺相 = 52
    E2室内外机通讯故障 = 53
    E4预留 = 54
    E3T3或者T4或者数码压缩机排气温度传感器故障 = 55
    E5预留 = 56
    E6T6传感器故障 = 57
    E7预留 = 64
    E8预留 = 65
    E9电压故障 = 66
    H1网络通讯故障 = 67
    H0DSP通讯故障 = 68
    H2室外机减少故障_主机有效 = 69
    H3室外机增加故障 = 70
    EF其他故障 = 72
    P0压缩机顶部温度保护 = 73
    P1排气高压保护 = 80
    P2排气低压保护 = 81
    P3压缩机电流保护 = 82
    P4排气管温度保护 = 83
    P5冷凝器高温保护 = 84
    P6变频模块保护 = 85
    P7压缩机电流保护2 = 86
    P8压缩机电流保护3 = 87
    P9电源过欠压保护 = 88
    PA化霜保护 = 89
    ''' <summary>
    ''' PD, PE and PF take 98 to 100 after PA = 89, so nothing lies at 90 to 97.
    ''' </summary>
    PD回油 = 98
    PE均油 = 99
    PF其他保护 = 100
End Enum

''' <summary>
''' Only 0 and 1 are named, so a bit read as a Byte casts straight to a member. Any other Byte gives
''' a value with no name.
''' </summary>
Public Enum EnumMediaProtectOrNormal As Byte
    正常 = 0
    保护 = 1
End Enum

''' <summary>
''' Same 0/1 values as EnumIsVehicleOnline, but the two are separate types, so moving a value
''' between them needs an explicit cast.
''' </summary>
Public Enum EnumMediaOnlineStatus As Byte
    离线 = 0
    在线 = 1
End Enum

''' <summary>
''' An unassigned field reads as 否, which is 0.
''' </summary>
Public Enum EnumMediaYesOrNo As Byte
    否 = 0
    是 = 1
End Enum

''' <summary>
''' Each member here plus 25 gives the coil of the same name in EnumMediaInDoorCoils. For example,
''' 摇摆 = 2 and 2 + 25 = 27, which is the 摇摆 coil.
''' </summary>
Public Enum EnumMediaExtFunc As Byte
    经济运行 = 0
    电辅助加热 = 1
    摇摆 = 2
    换气 = 3
End Enum

''' <summary>
''' Addresses run 2 to 17 without gaps. No member is 0 or 1, so the default value of a field has no
''' name.
''' </summary>
Public Enum EnumMediaOutDoorRegister As Byte
    机型信息第一字节 = 2
    机型信息第二字节 = 3
    室外温度T4 = 4
    室外冷凝器出口温度 = 5
    室外冷凝器入口温度 = 6
    压缩机1排气温度 = 7
    压缩机2排气温度 = 8
    压缩机3排气温度 = 9
    室内机台数 = 10
    压缩机1电流 = 11
    压缩机2电流 = 12
    压缩机3电流 = 13
    变频压缩机频率 = 14
    电子膨胀阀1开度 = 15
    电子膨胀阀2开度 = 16
    室外机运行能力要求 = 17
End Enum

''' <summary>
''' Only 0 and 1 are named, and the unassigned value is 正常.
''' </summary>
Public Enum EnumMediaFaultOrOk As Byte
    正常 = 0
    故障 = 1
End Enum

Public Enum EnumMediaOpenClose As Byte
    关 = 0
    开 = 1
End Enum

''' <summary>
''' Registers 19 to 22 each cover sixteen indoor units, as do the 故障 group (25 to 28) and the 运行
''' group (29 to 32). For unit 37 the online register is 19 + 37 \ 16 = 21.
''' </summary>
Public Enum EnumMediaIndoorInputRegister As Integer
    系统状态 = 1
    机型信息1 = 2
    机型信息2 = 3
    设定的温度 = 4
    室内温度 = 5
    蒸发器管温 = 6
    蒸发器中部管温 = 7
    冷凝器管温 = 8
    定时开机时间 = 11
    定时关机时间 = 12
    电能消耗功率 = 13
    故障状态 = 16
    保护状态 = 17
    外机在线状态 = 18
    内机0到15在线状态 = 19
    内机16到31在线状态 = 20
    内机32到47在线状态 = 21
    内机48到63在线状态 = 22
    外机故障状态 = 23
    外机运行状态 = 24
    内机0到15故障状态 = 25
    内机16到31故障状态 = 26
    内机32到47故障状态 = 27
    内机48到63故障状态 = 28
    内机0到15运行状态 = 29
    内机16到31运行状态 = 30
    内机32到47运行状态 = 31
    内机48到63运行状态 = 32
End Enum

''' <summary>
''' The 设置内机 commands in EnumKongTiaoCommands line up with these registers by name at an offset of
''' 5. For example, 设置内机温度 = 9 and 9 - 5 = 4, which is 设定温度, and 设置内机制冷系统开关 = 6 maps to 制冷系统开关 = 1.
''' </summary>
Public Enum EnumMediaIndoorHoldingRegister As Integer
    制冷系统开关 = 1
    设定模式 = 2
    设定风速 = 3
    设定温度 = 4
    定时开机时间 = 5
    定时关机时间 = 6
    辅助功能状态 = 7
End Enum

''' <summary>
''' Gaps at 7, 13 to 15, 23 to 24, 36 and 66 to 72 mean these addresses cannot be found by counting
''' members.
''' </summary>
Public Enum EnumMediaInDoorCoils As Byte
    送风模式 = 1
    除湿模式 = 2
    制热模式 = 3
    制冷模式 = 4
    自动模式 = 5
    模式锁定状态 = 6
    开关机 = 8
    高风档 = 9
    中风档 = 10
    低风档 = 11
    微风档 = 12
    自动风 = 16
    压缩机 = 17
    外风机高风 = 18
    外风机低风 = 19
    四通阀 = 20
    曲轴箱 = 21
    回油 = 22
    经济运行 = 25
    电辅助加热 = 26
    摇摆 = 27
    换气 = 28
    清新 = 29
    加湿 = 30
    加氧 = 31
    干燥功能 = 32
    水平摆风 = 33
    加水 = 34
    排水泵 = 35
    锁定制冷 = 37
    锁定制热 = 38
    集控器锁定 = 39
    遥控器锁定 = 40
    ''' <summary>
    ''' Fault and protection coils run from 41 to 65 without a gap, E0 to EF and then P0 to P8. An
    ''' address minus 41 gives the position in that run: 60 - 41 = 19, which is the twentieth entry,
    ''' P3_压缩机温度保护.
    ''' </summary>
    E0相序错或缺相 = 41
    E1通讯故障 = 42
    E2_T1传感器故障 = 43
    E3_T2A传感器故障 = 44
    E4_T2B传感器故障 = 45
    E5_T3或T4或数码压缩机排气温度传感器故障 = 46
    E6_过零检测错 = 47
    E7_EEPROM出错 = 48
    E8_风速检测失控 = 49
    E9_主板与显示板通讯故障 = 50
    EA_压缩机过流 = 51
    EB_变频模块保护 = 52
    EC_清新故障 = 53
    ED_室外故障保护 = 54
    EE_水位检测故障 = 55
    EF_其它故障 = 56
    P0_蒸发器温度保护 = 57
    P1_防冷风或化霜保护 = 58
    P2_冷凝器高温保护 = 59
    P3_压缩机温度保护 = 60
    P4_排气管温度保护 = 61
    P5_排气高压保护 = 62
    P6_排气低压保护 = 63
    P7_电源过欠压保护 = 64
    P8_压缩机过流 = 65
    网络接口模块与主控板通讯故障 = 73
    集中监控器与网络接口模块故障 = 74
    集中监控器与功能模块通讯故障 = 75
    集中监控器与计算机通讯故障 = 76
    命令限制执行 = 77
    命令超时未执行 = 78
    目的地址不存在 = 79
    错误不支持的命令 = 80
End Enum

''' <summary>
''' 所有状态 = 99 lies outside the real states. The same pattern of a 99 or higher "all" member appears
''' in many enums here.
''' </summary>
Public Enum EnumWorkState As Integer
    未工作 = 0
    工作 = 1
    所有状态 = 99
End Enum

''' <summary>
''' Each command is &amp;HD01 plus &amp;H10 per step, and the low hex digit is always 1. For example
''' 读取重量 = &amp;HD01 (3329) and 载重值标定查询 = &amp;HDA1 (3329 + 10 × 16 = 3489).
''' </summary>
Public Enum EnumHBTQWeightSensorCmd As Integer
    读取重量 = &HD01
    空载校准 = &HD11
    满载校准 = &HD21
    设定传感器ID = &HD31
    设定报警阈值和阻尼 = &HD41
    校准值查询 = &HD51
    校准设置 = &HD61
    载重报警值设置 = &HD71
    查询载重值 = &HD81
    载重值标定 = &HD91
    载重值标定查询 = &HDA1
    传感器编码查询 = &HDB1
    传感器编码设置 = &HDC1
End Enum

''' <summary>
''' The two 所有 values, 200 and 201, lie outside the sensor types 0 to 7.
''' </summary>
Public Enum EnumSensorType As Byte
    一路油量传感器 = 0
    一路称重传感器 = 1
    二路油量传感器 = 2
    三路油量传感器 = 3
    四路油量传感器 = 4
    二路称重传感器 = 5
    三路称重传感器 = 6
    四路称重传感器 = 7
    所有称重传感器 = 200
    所有油量传感器 = 201
End Enum

''' <summary>
''' Only 离线 (0) and 在线 (1) are named, so an unassigned field reads as 离线.
''' </summary>
Public Enum EnumIsVehicleOnline As Byte
    离线 = 0
    在线 = 1
End Enum

''' <summary>
''' Values 0 to 6 are contiguous, and 无 = 0 is the unassigned value.
''' </summary>
Public Enum EnumLocOpr As Byte
    无 = 0
    主动发送基站信息 = 1
    查询基站信息 = 2
    返回基站信息查询结果 = 3
    查询wifi = 4
    返回wifi信息查询结果 = 5
    主动发送WIFI信息 = 6
End Enum

Public Enum EnumWeightChangeFlag As Byte
    正常 = 0
    重量突然下降 = 1
    重量突然上升 = 2
End Enum

''' <summary>
''' Backed by Integer. Real states take 0 to 4, and 所有状态 = 99 lies above them.
''' </summary>
Public Enum EnumProcTasksHumanActState As Integer
    未知 = 0
    进作业门 = 1
    进围栏 = 2
    出围栏 = 3
    出作业门 = 4
    所有状态 = 99
End Enum

''' <summary>
''' 全部 and 所有状态 are both 99, so ToString of 99 may return either name. 未上传回单 = 98 sits just below
''' them, outside the 0 to 4 review states.
''' </summary>
Public Enum EnumReviewStatus As Byte
    未审核 = 0
    审核中 = 1
    审核通过 = 2
    退回 = 3
    保存 = 4
    未上传回单 = 98
    所有状态 = 99
    全部 = 所有状态
End Enum

''' <summary>
''' States 0 to 7 run without a gap, and 其它 = 99 lies well above them.
''' </summary>
Public Enum EnumTransState As Byte
    未开始 = 0
    运单开始 = 1
    运单正常结束 = 2
    人工取消 = 3
    人工结束 = 4
    调转 = 5
    运单进行中 = 6
    运单被删除 = 7
    其它 = 99
End Enum

''' <summary>
''' 未知 is 6, not 0, so an unassigned field reads as 正常载货 rather than 未知.
''' </summary>
Public Enum EnumWeightLoadStatus As Byte
    正常载货 = 0
    空载 = 1
    重载 = 2
    超载 = 3
    装货 = 4
    卸货 = 5
    未知 = 6
End Enum

''' <summary>
''' Backed by Integer. The alias Client shares 0 with 客户端, so 0 may format as either name.
''' </summary>
Public Enum EnumIsClient As Integer
    客户端 = 0
    服务器端 = 1
    ' names 006_Pelnera writes
    Client = 客户端
End Enum

Public Enum EnumIsEnabled As Byte
    未启用 = 0
    启用 = 1
End Enum

''' <summary>
''' Real states take 0 to 3, and 所有状态 = 99. Nothing is named between 4 and 98.
''' </summary>
Public Enum EnumPayStatus As Byte
    未结款 = 0
    审核中 = 1
    已审核 = 2
    已结款 = 3
    所有状态 = 99
End Enum

''' <summary>
''' 所有 = 255 is Byte.MaxValue, so new roles must take values below it.
''' </summary>
Public Enum EnumUserRoleType As Byte
    用户角色 = 0
    系统角色 = 1
    发货员角色 = 2
    收货员角色 = 3
    项目经理角色 = 4
    业主角色 = 5
    库房主管角色 = 6
    承运商角色 = 7
    管理人员角色 = 8
    物资专责角色 = 9
    派车角色 = 10
    审核角色 = 11
    费用录入角色 = 12
    驾驶员角色 = 13
    维护人员角色 = 14
    监管方角色 = 15
    安全审核角色 = 16
    所有 = 255
End Enum

Public Enum EnumIsTimeOut As Byte
    正常 = 0
    超时 = 1
End Enum

''' <summary>
''' An unassigned field reads as 方型 (0). Values 0 to 3 run without gaps.
''' </summary>
Public Enum EnumTankShape As Byte
    方型 = 0
    圆柱型 = 1
    圆柱型横向 = 2
    不规则型 = 3
End Enum

''' <summary>
''' Values have gaps at 17 to 20, 24 to 29 and 32 to 36. 所有类型 = 9999 needs the Integer backing. The
''' seven aliases after it reuse existing values, so 10 may format as 通道门日志 or 门禁操作日志.
''' </summary>
Public Enum EnumMultiLogType As Integer
    未知 = 0
    普通短信 = 1
    平台下发普通命令日志 = 2
    设备回复普通命令日志 = 3
    图片上传日志 = 4
    普通消息日志 = 5
    操作日志 = 6
    报警日志 = 7
    传感器变化日志 = 8
    iPay支付日志 = 9
    通道门日志 = 10
    工器具日志 = 11
    物料日志 = 12
    作业流水 = 13
    公告 = 14
    通知消息 = 15
    APPCrash = 16
    公交站点查询线路 = 21
    公交车查询线路 = 22
    公交到站预警 = 23
    聊天信息 = 30
    公众信息 = 31
    运力池通知消息 = 37
    车辆审核通知 = 38
    司机审核通知 = 39
    用户审核通知 = 40
    运力池图表 = 41
    所有类型 = 9999
    ' names ClassMultiLogManager writes
    门禁操作日志 = 通道门日志
    工序流转日志 = 作业流水
    刀具操作日志 = 工器具日志
    流转卡操作日志 = 物料日志
    应用事件日志 = APPCrash
    传感器 = 传感器变化日志
    乘客缴费记录 = iPay支付日志
End Enum

''' <summary>
''' Values run 0 to 20 and are not powers of two, so they cannot be combined with Or as flags: 修改子帐户
''' (1) Or 删除子帐户 (2) gives 3, which is 添加设备.
''' </summary>
Public Enum EnumUserRightsList As UInteger
    创建子帐户 = 0
    修改子帐户 = 1
    删除子帐户 = 2
    添加设备 = 3
    分配设备 = 4
    删除设备 = 5
    短间隔定位 = 6
    断油断电 = 7
    监听 = 8
    修改ID = 9
    修改IP = 10
    修改设备到期时间 = 11
    修改帐号到期时间 = 12
    修改设备 = 13
    设置采样值 = 14
    设置里程提醒 = 15
    处理GPS离线 = 16
    处理报警信息 = 17
    手动拍照 = 18
    自动拍照 = 19
    通用统计 = 20
    ' names 006_Pelnera writes
    AddUser = 创建子帐户
    ModifyUser = 修改子帐户
    DeleteUser = 删除子帐户
    AddVehicle = 添加设备
    ArrVehicle = 分配设备
    DelVehicle = 删除设备
    SetInterval = 短间隔定位
    AllowCut = 断油断电
    AllowListen = 监听
    ModifyId = 修改ID
    ModifyIP = 修改IP
    ModifyEndVehicleServerDate = 修改设备到期时间
    ModifyEndServerDate = 修改帐号到期时间
    ModifyVehicle = 修改设备
    SetOilOM = 设置采样值
    SetDistanceTip = 设置里程提醒
    BatchGpsLiXian = 处理GPS离线
    BatchAlert = 处理报警信息
    ManualTakePhoto = 手动拍照
    AutoTakePhoto = 自动拍照
    NormalReport = 通用统计
    ''' <summary>
    ''' ExtendReport through TerminalDistanceReport take 21 to 24, continuing after 通用统计 = 20. They
    ''' have no Chinese-named counterpart.
    ''' </summary>
    ExtendReport = 21
    MultiReport = 22
    OilReport = 23
    TerminalDistanceReport = 24
End Enum

Public Enum EnumWeiXinInfoType As Integer
    微信消息 = 0
    售前技术咨询 = 1
    售后技术咨询 = 2
    购买意向 = 3
    投诉建议 = 4
End Enum

''' <summary>
''' Types take 0 to 3, and 所有 = 99 sits outside them.
''' </summary>
Public Enum EnumWeiXinMessageType As Integer
    文本 = 0
    语音 = 1
    图片 = 2
    视频 = 3
    所有 = 99
End Enum

''' <summary>
''' Backed by Byte, with 99 as 所有 beside the two real states 0 and 1.
''' </summary>
Public Enum EnumWeiXinMessageIsAck As Byte
    未回复 = 0
    已回复 = 1
    所有 = 99
End Enum

''' <summary>
''' 常规 and 事故 are aliases of 0 and 1, so 0 and 1 each have two names. 所有 = 99 stays apart from both.
''' </summary>
Public Enum EnumWeiXiuType As Byte
    正常维修 = 0
    事故维修 = 1
    保养 = 2
    所有 = 99
    常规 = 正常维修
    事故 = 事故维修
End Enum

Public Enum EnumViolationActType As Byte
    违章 = 0
    事故 = 1
End Enum

''' <summary>
''' No member has the value 2; casting 2 gives a value for which Enum.IsDefined returns False.
''' </summary>
Public Enum EnumTaxiPayMode As Byte
    现金交易 = 0
    M1卡交易 = 1
    CPU卡交易 = 3
    支付宝支付 = 4
    微信支付 = 5
    银联支付 = 6
    翼支付 = 7
    APP支付 = 8
    其它 = 9
    QQ支付 = 10
    所有 = 99
End Enum

Public Enum EnumTaxiPayResult As Byte
    未知 = 0
    成功 = 1
    失败 = 2
End Enum

''' <summary>
''' Only 0 and 1 are real relay states. 未知 = 99 lies outside them, so an unassigned field reads as
''' 断开, not 未知.
''' </summary>
Public Enum EnumJdqStatus As Byte
    断开 = 0
    吸合 = 1
    未知 = 99
End Enum

''' <summary>
''' Value 0 has two names, tcp and 正常, and value 1 has three: udp, UDP登录模式 and Gps定位. 联网调试 = 2 is
''' the only value with a single name.
''' </summary>
Public Enum EnumTerminalLoginMode As Byte
    tcp = 0
    udp = 1
    正常 = tcp
    UDP登录模式 = udp
    Gps定位 = udp
    联网调试 = 2
End Enum

''' <summary>
''' Values 0 to 7 run without a gap, with 点击菜单 as the default.
''' </summary>
Public Enum EnumWeiXinMenuButtonType As Byte
    点击菜单 = 0
    URL跳转菜单 = 1
    小程序跳转菜单 = 2
    扫一扫 = 3
    照片选择 = 4
    照片选择或相机 = 5
    地理位置 = 6
    扫一扫消息 = 7
End Enum

''' <summary>
''' Values 0 to 11 are contiguous, and 无 = 0 is the unassigned value.
''' </summary>
Public Enum EnumQueryCommand As Byte
    无 = 0
    GPRS定位间隔 = 1
    GSM间隔 = 2
    心跳间隔 = 3
    指示灯状态 = 4
    当前IP = 5
    端口号 = 6
    APN参数 = 7
    超速报警值 = 8
    GSM控制中心 = 9
    是否压缩 = 10
    版本号 = 11
End Enum

''' <summary>
''' Only two distinct values exist, and 地铁 is an alias of 交通设施_地铁站. No member is 0, so an unassigned
''' field has no name.
''' </summary>
Public Enum EnumPoiType As Integer
    公共设施_公共厕所 = 200300
    交通设施_地铁站 = 150500
    地铁 = 交通设施_地铁站
End Enum

''' <summary>
''' Nodes take 0 to 12. 未知 = 99, 所有状态 = 100, 未结束状态 = 101 and 任务结束 = 111 all lie above them and stay
''' below the Byte limit of 255.
''' </summary>
Public Enum EnumHumanActFlowNode As Byte
    打开库房门开始领料 = 0
    关闭库房门结束领料 = 1
    打开通道门开始作业 = 2
    打开通道门结束作业 = 3
    打开库房门归还物料 = 4
    关闭库房门结束归还物料 = 5
    打开通道门开始取遗 = 6
    关闭通道门开始取遗 = 7
    关闭通道门开始作业 = 8
    关闭通道门结束作业 = 9
    打开通道门结束取遗 = 10
    关闭通道门结束取遗 = 11
    工作现场 = 12
    未知 = 99
    所有状态 = 100
    未结束状态 = 101
    任务结束 = 111
End Enum

''' <summary>
''' 未结束 = 98 and 所有 = 99 lie above the four real states 0 to 3.
''' </summary>
Public Enum EnumRunningRoadCacheStatus As Integer
    未知 = 0
    运行 = 1
    暂停 = 2
    结束 = 3
    未结束 = 98
    所有 = 99
End Enum

''' <summary>
''' States take 0 to 10 without gaps, and 所有状态 = 99 lies above them.
''' </summary>
<Serializable>
Public Enum EnumRunningRoadStatus As Byte
    未知 = 0
    未出发 = 1
    在途 = 2
    已到达 = 3
    离开出发区域 = 4
    离开到达区域 = 5
    回到出发区域 = 6
    在作业区域 = 7
    离开作业区域 = 8
    在考勤区域 = 9
    离开考勤区域 = 10
    所有状态 = 99
End Enum

''' <summary>
''' Backed by Integer. Real states take 0 to 5, and 所有 = 99.
''' </summary>
Public Enum EnumRunningRoadReviewStatus As Integer
    初始状态 = 0
    申请审核 = 1
    已审核 = 2
    申请重新审核 = 3
    不参与 = 4
    驳回 = 5
    所有 = 99
End Enum

''' <summary>
''' Members are not declared in numeric order (24 comes before 17), and none is 0, so a default
''' value has no name.
''' </summary>
Public Enum EnumTaxiMsgStatusCode As Byte
    抢答 = 24
    取消 = 17
    正在发送 = 160
    已发送 = 161
    收到信息 = 162
End Enum

''' <summary>
''' 无 is 6, not 0, so an unassigned field reads as 添加 rather than 无.
''' </summary>
Public Enum EnumVehicleOpr As Integer
    添加 = 0
    添加老版本 = 1
    添加已存在 = 2
    修改 = 3
    删除 = 4
    彻底删除 = 5
    无 = 6
End Enum

''' <summary>
''' Values 0 to 11 run without gaps, and allState = 999 lies far above them.
''' </summary>
Public Enum EnumHealthID As Integer
    synctime = 0
    submitecg = 1
    submitsport = 2
    submitsleep = 3
    police = 4
    submitbloodpressure = 5
    submitbloodglucose = 6
    poweroff = 7
    submitox = 8
    submittemperature = 9
    sensor = 10
    submitlocation = 11

    allState = 999
End Enum

''' <summary>
''' The leading underscore lets end and error, which are Visual Basic keywords, serve as plain
''' names. It is also required for _0 to _6, since an identifier cannot start with a digit. Those
''' nine aliases reuse 0 to 6, and Empty = 7 is the only new value.
''' </summary>
Public Enum EnumSubCmdType As Integer
    _begin = 0
    _list = 1
    _end = 2
    _error = 3
    _add = 4
    _update = 5
    _delete = 6
    ' names 006_Pelnera writes
    _0 = _begin
    _1 = _list
    _2 = _end
    _3 = _error
    _4 = _add
    _5 = _update
    _6 = _delete
    Delete = _delete
    UpdateProperty = _update
    Empty = 7
End Enum

''' <summary>
''' UInt16 is needed because codes go past &amp;HFF, up to &amp;HF00 for 离线报警. Codes are not in
''' numeric order (sd卡 entries &amp;HBD and &amp;HBE come after &amp;HC8) and have gaps, so look
''' members up by value, never by position or range. No member is 0, so an unassigned field names no
''' alarm.
''' </summary>
Public Enum EnumGBAlarm As UInt16
    AllandAngleAlarm = 0
    超速报警 = &H1
    疲劳驾驶报警 = &H2
    紧急报警 = &H3
    进入区域报警 = &H4
    离开区域报警 = &H5
    路段堵塞报警 = &H6
    危险路段报警 = &H7
    越界报警 = &H8
    盗警 = &H9
    劫警 = &HA
    偏离路线报警 = &HB
    车辆移动报警 = &HC
    超时报警 = &HD
    其他报警 = &HE
    超载报警 = &H76
    禁行报警 = &HE5
    预警 = &HA1
    ''' <summary>
    ''' Codes from &amp;HA1 upward run one apart but skip &amp;HB0: 车辆油量异常 = &amp;HAF is followed by
    ''' 车辆非法点火 = &amp;HB1. &amp;HBA to &amp;HBC are also unnamed.
    ''' </summary>
    GNSS模块发生故障 = &HA2
    GNSS模块天线未接 = &HA3
    GNSS模块天线短路 = &HA4
    终端主电源欠压 = &HA5
    终端主电源掉电 = &HA6
    摄像头故障 = &HA7
    终端LCD或显示器故障 = &HA8
    TTS模块故障 = &HA9
    碰撞侧翻报警 = &HAA
    超时停车 = &HAB
    进出路线 = &HAC
    路段行驶时间不足或过长 = &HAD
    车辆VSS报警 = &HAE
    车辆油量异常 = &HAF
    车辆非法点火 = &HB1
    车辆非法位移 = &HB2
    温度报警 = &HB3
    回油报警 = &HB4
    天然气报警 = &HB5
    传感器故障 = &HB6
    封存报警 = &HB7
    解封报警 = &HB8
    长时间无数据报警 = &HB9
    上升突变报警 = &HBF
    下降突变报警 = &HC1
    玻璃破碎报警 = &HC2
    水位报警 = &HC3
    电流报警 = &HC4
    震动报警 = &HC5
    进出区域 = &HC6
    电路断开报警 = &HC7
    油路断开报警 = &HC8
    sd卡异常报警 = &HBD
    sd卡满报警 = &HBE
    图像识别抽烟 = &HC9
    图像识别打电话 = &HCA
    图像识别疲劳驾驶轻度 = &HCB
    图像识别疲劳驾驶重度 = &HCC
    图像识别疲劳驾驶打哈欠 = &HCD
    图像识别车道偏移 = &HCE
    图像识别碰撞预警 = &HCF
    图像识别车距预警 = &HD1
    图像识别遮挡 = &HD2
    图像识别离开驾驶视线 = &HD3
    图像识别未系安全带 = &HD4
    图像识别侧翻报警 = &HD5
    图像识别设备上报非法驾驶 = &HD6
    图像识别设备故障报警 = &HD7
    疑似指纹作弊报警 = &HD8
    疑似跑马机作弊报警 = &HD9
    图像未识别报警 = &HDF
    门开报警 = &HE1
    怠速报警 = &HE3
    重量异常报警 = &HE4
    防护超范围报警 = &H20
    卸料报警 = &H21
    装料报警 = &H22
    碰撞报警 = &H33
    侧翻报警 = &H34
    派车未执行报警 = &H3D
    停水报警 = &H42
    氨气超标报警 = &H45
    硫化氢超标报警 = &H46
    湿度报警 = &H47
    烟感报警 = &H48
    洗手液报警 = &H49
    厕纸报警 = &H4A
    地面湿度报警 = &H4B
    漏水报警 = &H4C
    甲烷报警 = &H77
    液位报警 = &H78
    漏油报警 = &H79
    持续无效定位报警 = &H7A
    其它报警 = &HFF
    视频信号丢失报警 = &H101
    视频信号遮挡报警 = &H102
    存储单元故障报警 = &H103
    其它视频设备故障报警 = &H104
    客车超员报警 = &H105
    异常驾驶行为报警 = &H106
    特殊报警录像达到存储阈值报警 = &H107
    离线报警 = &HF00
    公交进出站报警 = &HF01
End Enum

''' <summary>
''' Values 0, 3, 20 to 22, and 27 to 28 leave gaps. An unassigned field reads as 确认紧急报警 (0), a real
''' acknowledgement type.
''' </summary>
Public Enum EnumGBAlertManualAckType As Integer
    确认紧急报警 = 0
    确认危险预警 = 3
    确认进出区域报警 = 20
    确认进出路线报警 = 21
    确认路段行驶时间不足或过长报警 = 22
    确认车辆非法点火报警 = 27
    确认车辆非法位移报警 = 28
End Enum

''' <summary>
''' 无 is -1, so an unassigned field reads as 未知 (0), not 无.
''' </summary>
Public Enum EnumI2Type As Integer
    无 = -1
    未知 = 0
    定时 = 1
    事件触发 = 2
End Enum

''' <summary>
''' Values 0 to 3 without gaps. An unassigned field reads as 紧急报警.
''' </summary>
Public Enum EnumI2MessageType As Integer
    紧急报警 = 0
    ACC变化 = 1
    自定义控制线变化 = 2
    掉电报警 = 3
End Enum

''' <summary>
''' 班车客运 and 营运班车 share 1100, so a stored 1100 cannot tell them apart and ToString may return either
''' name. 所有 = 0 is also the value of an unassigned field.
''' </summary>
Public Enum EnumGBVehicleType As Integer
    班车客运 = 1100
    客车 = 10
    大型客车 = &HB
    中型客车 = 12
    小型客车 = 13
    轿车 = 14
    大型卧铺客车 = 15
    中型卧铺客车 = 16
    普通货车 = 20
    大型普通货车 = 21
    中型普通货车 = 22
    小型普通货车 = 23
    专用运输车 = 30
    集装箱车 = 31
    大件运输车 = 32
    保温冷藏车 = 33
    商品车运输专用车辆 = 34
    罐车 = 35
    牵引车 = 36
    挂车 = 37
    平板车 = 38
    其他专用车 = 39
    危险品运输车 = 40
    农用车 = 50
    拖拉机 = 60
    轮式拖拉机 = 61
    手扶拖拉机 = 62
    履带拖拉机 = 63
    特种拖拉机 = 64
    出租车 = 81
    教练车 = 82
    其他车辆 = 90
    承运商车辆 = 91
    现场服务车辆 = 92
    公务车辆 = 93
    私家车辆 = 94
    网约车 = 95
    旅游包车 = 1200
    营运班车 = 1100
    运营车辆 = 999
    运营车辆2 = 1000
    运营车辆3 = 1001
    卡车 = 普通货车
    中型货车 = 中型普通货车
    公厕 = 253
    摄像机 = 257
    空调 = 296
    冰箱 = 297
    洗衣机 = 298
    电视 = 299
    电源开关 = 300
    卡口路口 = 301
    窗帘 = 302
    门锁 = 303
    温湿度传感器 = 304
    风车 = 311
    电机 = 312
    机舱变桨 = 313
    零担 = 314
    通用车 = 121
    摩托车 = 76
    所有 = 0
End Enum

''' <summary>
''' Values 0 to 2, with 文本 as the default for an unassigned field.
''' </summary>
Public Enum EnumProgramDisplayType As Byte
    文本 = 0
    图片 = 1
    视频 = 2
End Enum

Public Enum EnumProgramPriority As Byte
    普通 = 0
    紧急 = 1
End Enum

Public Enum EnumProgramMsgType As Byte
    广告 = 0
    公众信息 = 1
    默认信息 = 2
End Enum

''' <summary>
''' Values 0 to 2. An unassigned field selects 智能厕所终端带界面.
''' </summary>
Public Enum EnumTerminalRegType As Byte
    智能厕所终端带界面 = 0
    智能厕所终端嵌入式 = 1
    工具柜 = 2
End Enum

Public Enum EnumToolsSiteType As Byte
    工具位 = 0
    锁 = 1
    刀具 = 2
End Enum

''' <summary>
''' Values 0 to 2 without gaps, with 关闭 as the default.
''' </summary>
Public Enum EnumToolsSiteStatus As Byte
    关闭 = 0
    开启 = 1
    闪烁 = 2
End Enum

Public Enum EnumToolsSiteToolsStatus As Byte
    不在位 = 0
    在位 = 1
    过期 = 2
End Enum

Public Enum EnumToolsBoxType As Byte
    智能工具柜 = 0
    工具台 = 1
    吊具柜 = 2
    吊具箱 = 3
End Enum

''' <summary>
''' Here 所有 is 4, inside the run of directions, while 99 is 未归还. 领用 is an alias of 领取 (1), so 1 may
''' format as either name.
''' </summary>
Public Enum EnumToolsActDirection As Byte
    未知 = 0
    领取 = 1
    归还 = 2
    已结束 = 3
    所有 = 4
    未归还 = 99
    领用 = 领取
End Enum

Public Enum EnumToolsUseLogType As Integer
    工具使用日志 = 0
    材料使用日志 = 1
End Enum

''' <summary>
''' Values 0 to 24 run without a gap, and 无 = 0 is the unassigned value.
''' </summary>
Public Enum EnumMapTypes As Integer
    无 = 0
    GoogleMap = 1
    GoogleSat = 2
    Google混合图 = 3
    Google中国图 = 4
    Google中国混合图 = 5
    Google地形图 = 6
    Yahoo地图 = 7
    Yahoo卫星图 = 8
    Yahoo混合图 = 9
    Yahoo中国 = 10
    Bing地图 = 11
    Bing卫星图 = 12
    Bing混合图 = 13
    MapABC = 14
    ArcGis = 15
    高德地图 = 16
    高德混合图 = 17
    高德卫星图 = 18
    QQ地图 = 19
    QQ混合图 = 20
    QQ卫星图 = 21
    天地图地图 = 22
    天地图混合图 = 23
    天地图卫星图 = 24
End Enum

''' <summary>
''' Call types take 0 to 6, and 所有 = 99 sits outside them.
''' </summary>
Public Enum EnumTaxiCallType As Byte
    及时叫车 = 0
    预约叫车 = 1
    人工叫车 = 2
    小程序叫车 = 3
    自动叫车 = 4
    APP叫车 = 5
    语音识别自动叫车 = 6
    所有 = 99
End Enum

''' <summary>
''' 所有 is 2, between 扣费 = 1 and 在线评价 = 3, so the "all" value here is not placed above the real
''' values.
''' </summary>
Public Enum EnumTaxiFeiType As Byte
    充值 = 0
    扣费 = 1
    所有 = 2
    在线评价 = 3
End Enum

Public Enum EnumMsgOprMode As Byte
    关闭 = 0
    打开 = 1
End Enum

''' <summary>
''' States 0 to 7 run without gaps, and 所有状态 = 99.
''' </summary>
Public Enum EnumTransTaskWorkStatus As Byte
    未派车 = 0
    已审批 = 1
    已派车 = 2
    已接单 = 3
    在途 = 4
    已到达目的地 = 5
    任务结束 = 6
    任务取消 = 7
    所有状态 = 99
End Enum

''' <summary>
''' Each update mode shares its number with a state in EnumTransTaskWorkStatus. For example, 司机接单更新
''' = 3 matches 已接单 = 3, and 全部更新 = 99 matches 所有状态 = 99.
''' </summary>
Public Enum EnumTransTaskUpdateMode As Byte
    用车申请更新 = 0
    用车审批更新 = 1
    派车更新 = 2
    司机接单更新 = 3
    开始运行更新 = 4
    到达目的地更新 = 5
    任务结束更新 = 6
    任务取消更新 = 7
    ''' <summary>
    ''' 任意状态都可以更新
    ''' </summary>
    全部更新 = 99
End Enum

#Region "TYPE"
''' <summary>
''' Values 0 to 5 without gaps. An unassigned field reads as 文字.
''' </summary>
Public Enum EnumMultiMediaType As Byte
    文字 = 0
    语音 = 1
    图片 = 2
    视频 = 3
    文件 = 4
    实时视频 = 5
End Enum

''' <summary>
''' 无 = 0 is the unassigned value, and the four formats take 1 to 4.
''' </summary>
Public Enum EnumMultiMediaEnCodeType2 As Byte
    无 = 0
    JPEG = 1
    GIF = 2
    TIFF = 3
    PNG = 4
End Enum

''' <summary>
''' Each value is a list position and is not derived from the digits in the name: R640_480 is 2. 无 =
''' 0 is the unassigned value.
''' </summary>
Public Enum EnumPhotoResolution As Byte
    无 = 0
    R320_240 = 1
    R640_480 = 2
    R800_600 = 3
    R1024_768 = 4
    R176_144_QCIF = 5
    R352_288_CIF = 6
    R704_288_HALFD1 = 7
    R704_576_D1 = 8
End Enum
#End Region

''' <summary>
''' Backed by Integer. An unassigned field reads as 唤醒 (0).
''' </summary>
Public Enum EnumSleepMode As Integer
    唤醒 = 0
    休眠 = 1
End Enum
