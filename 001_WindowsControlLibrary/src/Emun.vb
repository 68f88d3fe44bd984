''' <summary>
''' Defines the shared numeric codes for the program: command and acknowledgement codes, device,
''' cursor, alert and status kinds. Each is an enum whose underlying type, Byte or Integer, limits
''' the values it can hold. A member without an initializer takes the previous value plus one,
''' starting at 0. Inserting a member in the middle therefore renumbers every later one and changes
''' the number that gets stored or compared. Many enums add aliases that reuse an existing value,
''' and when two names share one number, converting that number back to text may give either name.
''' In EnumAddrCmd, for example, 无 is 0 and 请求地址 is 1, so the alias AddrCmd_GetOneAddr is also 1.
''' </summary>
Public Enum EnumAddrCmd As Byte
    无
    请求地址
    返回地址请求结果
    强制查询
    ' names 006_Pelnera writes
    AddrCmd_GetOneAddr = 请求地址
End Enum

''' <summary>
''' Counting from 无 = 0 gives 实时监控 1 up to 手动定位 9. CmdSrc_TimerMap reuses 1 and adds no new value,
''' so a source read back as 1 may print as either name.
''' </summary>
Public Enum EnumAddrReqCmdSrc As Byte
    无
    实时监控
    轨迹回放
    统计报表
    导航
    短信查车
    路线查车
    其他1
    其他2
    手动定位

    ' names 006_Pelnera writes
    CmdSrc_TimerMap = 实时监控
End Enum

''' <summary>
''' Implicit numbering runs from 网关 0 to 顶级地址服务器 8. Vehicles is therefore 1, the same value as 客户端,
''' so it is an alias and not a tenth connection type.
''' </summary>
Public Enum EnumConnectType As Byte '集群连接类型
    网关
    客户端
    通讯服务器
    报警服务器
    数据服务器
    google客户端
    mapx客户端
    地址服务器
    顶级地址服务器
    ' names 006_Pelnera writes
    Vehicles = 客户端
End Enum


''' <summary>
''' 无 is 0, so a field of this type that is never assigned reads as 无.
''' </summary>
Public Enum EnumClientUserType As Byte '客户端类型
    无
    汇联出租车
    普通交互版本
End Enum


Public Enum EnumCmdCorrectTimeMode0 As Byte
    查询时间
    校正时间
    已定位
End Enum
''' <summary>
''' 休眠 = 3 is a fourth distinct value after 清除某类型工作日工作时间点 = 2, not an alias of any earlier member.
''' </summary>
Public Enum EnumCmdCorrectTimeMode2 As Byte
    查询设置 = 0
    设置8种类型工作日的工作时间点 = 1
    清除某类型工作日工作时间点 = 2
    ' names 006_Pelnera writes
    休眠 = 3
End Enum

''' <summary>
''' Eight explicit values from 0 to 7. A field of this type that is never assigned holds 0, which is
''' 虚拟设置_用于读回当前设置.
''' </summary>
Public Enum EnumCmdCorrectTimeMode6 As Byte
    虚拟设置_用于读回当前设置 = 0
    设置追踪器为标准睡眠模式 = 1
    设置追踪器为周期睡眠模式 = 2
    设置追踪器为打盹模式 = 3
    设置追踪器为正常模式 = 4
    设置追踪器为警戒模式 = 5
    设置追踪器为基站全速模式 = 6
    设置追踪器为卫星全速模式 = 7
End Enum


''' <summary>
''' The values are explicit and sparse: 0, 2, 6 and 9. The first three match the digit suffixes of
''' EnumCmdCorrectTimeMode0, EnumCmdCorrectTimeMode2 and EnumCmdCorrectTimeMode6; 9 has no matching
''' enum here. Casting any other byte, such as 1, gives an unnamed value that Enum.IsDefined reports
''' as undefined.
''' </summary>
Public Enum EnumCmdCorrectTimeMode As Byte
    校时 = 0
    设置工作日作息时间表 = 2 '----复杂应答
    设置追踪器工作模式 = 6 '----复杂应答
    与服务器保持同步 = 9
End Enum


''' <summary>
''' Only 1 and 5 have names. The default value 0 of an unassigned variable therefore matches neither
''' member, so code that uses this enum must set it explicitly.
''' </summary>
Public Enum EnumCmdCutMode As Integer
    切断 = 1
    恢复 = 5
End Enum

''' <summary>
''' Integer is needed because the values run from &amp;HE1 (225) up to 9999, far beyond the Byte
''' limit of 255. Hex entries count up from cmdposition = 1000 (&amp;H3E8), so cmdoilom &amp;H3E9 is
''' 1001 and cmdcut &amp;H3F7 is 1015.
''' </summary>
Public Enum EnumCommCmd As Integer
    ''' <summary>
    ''' Value 225. AckInfo.plzChange has the same number, so this is the one name whose value agrees
    ''' across the two enums.
    ''' </summary>
    plzChange = &HE1 ' 司机状态上报
    ''' <summary>
    ''' Written in decimal while its neighbours are in hex. 1000 equals &amp;H3E8, exactly one below
    ''' cmdoilom, so the run stays consecutive.
    ''' </summary>
    cmdposition = 1000
    cmdoilom = &H3E9
    cmdcomctrl = &H3EA ' 集群指令： 串口控制
    cmdinterval = &H3EB ' 快的指令：修改定位间隔
    cmdupdate = &H3EC ' 快的指令： 固件升级状态
    cmdaccalert = &H3ED ' 快的指令： 设置设备上报后台的acc报警
    cmdmodifyip = &H3EE '快的指令： 修改IP&端口
    cmdmodifyid = &H3EF ' 快的指令： 修改终端id
    cmdcancelalert = &H3F0 ' 快的指令： 取消一切类报警
    cmdstopalert = &H3F1 ' 快的指令： 停车报警
    cmddltalert = &H3F2 ' 快的指令： 查询/设置/取消驾驶员连续驾驶超时报警
    cmdlowspdalert = &H3F3 ' 快的指令： 查询/设置/取消低速报警
    cmdsendmsg = &H3F4 ' 快的指令：向设备上发送短信
    cmddistance = &H3F5 '快的指令：查询总里程
    cmdsetdis = &H3F6 '快的指令：设置总里程
    cmdcut = &H3F7 ' 快的指令：中心断油
    cmdoverspeed = &H3F8 ' 快的指令：查询/设置/取消超速报警
    cmdostips = &H3F9 ' 快的指令：设置设备超速后超速提示音
    cmdmodeselect = &H3FA ' 快的指令：设置升级使用密钥进行加密选择
    cmdphoneset = &H3FB ' 快的指令：重新设置拨号电话号码
    cmdledopenclose = &H3FC ' 快的指令： led开关
    cmdledmsgboxdelete = &H3FD ' 快的指令： led指令，清除信息盒子
    cmdledtime = &H3FE ' 快的指令： 设置led屏的时间
    cmdledlight = &H3FF ' 快的指令： 设置亮度
    cmdledalert = &H400 ' 快的指令： 设置显示警报信息
    cmdoilset = &H401 ' 快的指令：设置加油信息
    cmdlisten = &H402 ' 快的指令：远程监听
    cmdoilalert = &H403 ' 快的指令： 查询/设置/取消加油量异常报警
    cmdreset = &H404 '快的指令：系统重置
    cmdquery = &H405 '快的指令：完整状态查询
    cmdsleep = &H406 '快的指令：设置/查询睡眠间隔 '最后3字节为休眠密码:FFFFFF
    cmdjzarea = &H407 '快的指令：设置监测中心区域
    cmdtakephoto = &H408 '快的指令：拍照
    cmdatpopen = &H409 '快的指令：远程锁车
    cmdmsg = &H40A '快的指令：发送报警信息
    cmdpos = &H40B '快的指令：车辆最后位置请求
    cmddfttts = &H40C '快的指令：默认 TTS 内容配置
    cmdbustts = &H40D '快的指令：转乘 TTS 内容配置
    cmdcomoilset = &H40E '快的指令：串口油耗设备设置
    cmdvehicle = &H40F '快的指令：车牌号设置
    cmdvinfo = &H410 '快的指令：车辆加密信息设置（VIN 码）'----二进制
    cmdipt = &H411 '快的指令：修改私有域名服务器地址
    cmdtmsg = &H412 '快的指令： 文本消息下发
    cmdtrackall = &H413 '快的指令：追溯所有类型报警
    cmdtrack = &H414 ' 追溯类型报警
    cmdvtreport = &H415 ' 设置车辆在线时传统的全速上报类型
    CmdDayReport = &H416   '查询 每日报表
    CmdLookPhoto = &H417  '远程拍照
    ''' <summary>
    ''' The numbered sub-operations 1 to 5 in the comment lines below are not enum members. Only
    ''' &amp;H418 (1048) itself is defined, so those numbers have to be carried in a separate field.
    ''' </summary>
    CmdMessages = &H418  '1-->给设备发短信 2-->查询/设置远程监听号码（调度、紧急）
 '3-->查询/设置智能状态上报(智能跟随已取消)
 '4-->查询/取消/设置距离上报 5-->远程升级（还定不下或者没详细描述）
    CmdMsgs = &H419  ' 短消息
    CmdNormalAlertmsg = &H41A  '报警确认
    CmdNAlertBatch = &H41B  '批量报警
    CmdPtAlertMsg = &H41C  '周边报警信息
    CmdLnAlertMsg = &H41D  '路线报警信息
    CmdZoneAlertMsg = &H41E  '区域报警信息
    CmdOprlog = &H41F   '操作记录 旧
    CmdOprlogNew = &H420  ' 操作记录 新
    CmdOilReport = &H421  '油量上报
    Cmdptdel = &H422   '删除 周边
    Cmdlndel = &H423   '删除 路线
    Cmdzonedel = &H424   '删除 区域
    Cmdvmas_del = &H425 '音视频流控制指令
    Cmdvmas_end = &H426 '流信息注册
    Cmdvmas_list = &H427 '透传info
    Cmdsorttable = &H428   '群组，用户的排序表
    Cmdlnsave = &H429 '群组，用户的排序表
    Cmdlnzips = &H42A '路线存取
    Cmdlnzipsl_begin = &H42B '路线库 开始
    Cmdlnzipsl_list = &H42C '路线库 列表
    Cmdlnzipsl_end = &H42D '路线库 结束
    Cmdzonesave = &H42E '区域存取
    vehicletrAck = &H42F '车辆转到分组
    Cmdtangci_save = &H430 '糖醇
    Cmdtangci_list = &H431 '糖醇
    Cmdtangci_sql = &H432 '糖醇
    Cmdtangci_details = &H433 '糖醇
    CmdCheLiangBaoYang = &H434   ' 车辆保养
    CmdOfflineDownload = &H435 '离线下载
    CmdOfflineBatch = &H436 '离线下载的列表
    cmdpostquery = &H437 '邮件查询间隔
    cmdAccReport = &H438 ' / 查询/设置/取消acc开关上报 等设置
    cmdReport = &H439
    cmdphorpt = &H43A
    cmdzar = &H43B
    cmddriver = &H43C ' 司机端语音调度
    cmddrlog = &H43D '司机登录相关
    cmdllj = &H43E ' 流量计增强
    cmdvehdisrep = &H43F              '车辆距离
    cmdtransdata = &H440              '透传命令
    Cmdlnzipsl = &H441 '路线库 结束
    Cmdoilsub = &H442 '油箱检定命令 充/抽
    cmdtskrpt = &H443 '任务记录上报
    cmdoflc = &H444 ' 多数据中心设置
    cmdNone = &H445 '空命令
    cmdtmsgAck = &H446 '文本上报确认
    cmdtmsgKeyPress = &H447 ' 菜单命令下发
    cmdlastall = &H448
    cmdgdian = &H449
    cmdoknavi = &H44A
    naviroute = &H44B
    cmdpt = &H44C
    cmdln = &H44D
    cmdzone = &H44E
    cmdgetip2ll = &H44F
    cmdposxin = &H450
    cmdCorrectTime = &H451
    cmdMutiDetailReport = &H452      '多 疲劳驾驶
    ''' <summary>
    ''' The consecutive run that began at 1000 ends at cmdMutiDetailReport &amp;H452 (1106). This
    ''' block restarts at &amp;H4B0 (1200), so 1107 to 1199 have no name, and it continues to
    ''' cmdprogram &amp;H4C0 (1216).
    ''' </summary>
    cmdsetshakealert = &H4B0 '快的指令： 设置震动报警
    cmdctrequ = &H4B1 '重新设置超时请求间隔时间
    cmdsetltinterval = &H4B2 '设置再连续定位回传间隔
    cmdVoiceModiLtnChn = &H4B3   '修改声卡监听通道:设置为监听(0,1,2,3)；取消监听(0xff)
    cmdVoiceModiSvr = &H4B4   '修改语音上报服务器
    cmdVoiceModiLckSta = &H4B5   '修改声卡锁定状态:
    cmdVoiceQryPara = &H4B6 '查询语音上报控制参数
    cmdVoiceModiSpkChn = &H4B7   ' 修改解码通道:需要将语音定向播放到某路摄像头或者终端
    cmdVoiceAdv = &H4B8   '高级语音上报控制（第一路音频为特种车报警、第二、三字节为GPS定位前进速度)
    cmdVoiceOpenClose = &H4B9   '开关语音上报功能：0表示关闭调度消息，非0表示打开语音上报功能
    cmdInfoPoint = &H4BA '信息点
    cmdTaxiFeeSet = &H4BB '出租车计费标准设置
    cmdQueryAddr = &H4BC '查询上报地址
    cmdatpopengb = &H4BD '远程锁车
    cmdSingleValueAlertSet = &H4BE '单值阈值报警设置
    cmdtmsgCancel = &H4BF '取消调度消息
    cmdprogram = &H4C0  '固件编程


    ''' <summary>
    ''' &amp;H270F is 9999, the largest value in this enum and well apart from every other block.
    ''' </summary>
    cmdHrt = &H270F

    ' names 006_Pelnera writes
    BatchOil = 5000
    ''' <summary>
    ''' BatchOil = 5000 starts this decimal run, which continues one by one to 频道图片_查询 = 5035. The
    ''' whole run falls between cmdprogram (1216) and cmdHrt (9999), so it overlaps no hex code
    ''' above.
    ''' </summary>
    CCS_CMD_MAN_BATCH_ALERT_INFO = 5001
    CCS_CMD_MAN_BATCH_OFF_INFO = 5002
    CMD_TANG_CI_DETAILS_QUERY = 5003
    CMD_TANG_CI_QUERY = 5004
    CMD_TRACK_TRIP_SUMMARY = 5005
    CancelAlert = 5006
    CmdSendDataByTranData = 5007
    CmdZoneAlertList = 5008
    GETSORTTABLE = 5009
    GET_REPORT = 5010
    GetCenterState = 5011
    InterCmdControl = 5012
    LINE_ALERT_REPORTH = 5013
    Map_LINE = 5014
    Map_POINT = 5015
    Map_ZONE = 5016
    ModifyLine = 5017
    ModifyPoint = 5018
    ModifyZone = 5019
    POINT_ALERT_REPORTH = 5020
    RecTirePositionInfo = 5021
    SendPostqueryMsg = 5022
    TANGCI_SEND = 5023
    TANGCI_UPDATE = 5024
    View_Alert_Del = 5025
    View_Alert_Finished = 5026
    View_Alert_set = 5027
    ZONE_ALERT_REPORTH = 5028
    ZoneAlertReport = 5029
    cmdRequestTrack = 5030
    cmdlnsql = 5031
    cmdptsql = 5032
    cmdtrAckvplayback = 5033
    停车报表 = 5034
    频道图片_查询 = 5035
End Enum

''' <summary>
''' 非压缩 is 0 and 压缩 is 1, so an unassigned value is 非压缩.
''' </summary>
Public Enum EnumCompressMode As Byte
    非压缩
    压缩
End Enum

''' <summary>
''' AddLine 0 through NaviRoute 16 are numbered implicitly, and the aliases below reuse those
''' numbers. AddCustom and the entries after it start a separate run at 100, so they never coincide
''' with the first block.
''' </summary>
Public Enum EnumCursorType As Integer
    AddLine
    AddZone
    AddPoint
    AddInfoPoint
    SearchRect
    Distance
    NaviStartPoint
    NaviEndPoint
    Arrow
    IsNothing
    ZoomIn
    ZoomOut
    Pan
    SearchPasshere
    CarStatus
    OneKeyNavi
    NaviRoute
    ' names 006_Pelnera writes
    [Default] = Arrow
    ''' <summary>
    ''' [Default] above is bracketed because Default is a Visual Basic keyword, and it equals Arrow,
    ''' which is 8. None and EnumCursorNothing both share IsNothing's value, 9.
    ''' </summary>
    None = IsNothing
    EnumCursorNothing = IsNothing
    EnumCursorPan = Pan
    EnumCursorZoomIn = ZoomIn
    EnumCursorZoomOut = ZoomOut
    EnumCursorPt = AddPoint
    EnumCursorMeterDis = Distance
    EnumCursorLine1 = AddLine
    SearchVehicle = SearchRect
    ''' <summary>
    ''' RectSelect equals SearchPasshere (13), not SearchRect (4); SearchRect is the one that
    ''' SearchVehicle aliases.
    ''' </summary>
    RectSelect = SearchPasshere
    ''' <summary>
    ''' The explicit 100 restarts numbering. Entries from here to EnumCursorTagPoint = 108 are new
    ''' values, not aliases.
    ''' </summary>
    AddCustom = 100
    ClearDistance = 101
    EnumCursorCircleOneCenter = 102
    EnumCursorCircleTwoRaduis = 103
    EnumCursorCircleTwoRaduisObb = 104
    EnumCursorDelFeature = 105
    EnumCursorFreehand = 106
    EnumCursorMapSwitch = 107
    EnumCursorTagPoint = 108
End Enum


Public Enum EnumDataTransType As Byte
    无
    转发给用户
    转发给分组
End Enum

''' <summary>
''' Defined values are 0 to 22 and 45 to 60. A byte from 23 to 44, or above 60, casts to an unnamed
''' member that Enum.IsDefined rejects.
''' </summary>
Public Enum EnumDefaultTtsContent As Byte
    请注意_您的车已超速请减速行驶 = 0
    前方陡坡_请注意行车安全 = 1
    请注意_前方急转弯请减速行驶 = 2
    请注意_您的车已偏离正常行驶路线 = 3
    前方设有休息站请需要休息 = 4
    前方设有休息站有需要_请休息 = 5
    请注意_您的车在上一站休息时间不足 = 6
    您已偏离路线 = 7
    您的行驶速度过快 = 8
    您的行驶里程 = 9
    前方属危险路段_请小心行驶 = 10
    请保持车距 = 11
    前方弯道请慢行 = 12
    前方陡坡请小心驾驶 = 13
    前方属事故多发地段 = 14
    您已驶入区域 = 15
    您已驶出区域 = 16
    对不起_您的停留时间不足 = 17
    对不起_您的停留时间过长 = 18
    此处不能停车_请迅速驶离 = 19
    前方有隧道_请注意安全 = 20
    前方有桥梁_请注意安全 = 21
    下坡减速路段_请缓行 = 22

    请注意_不要超员行驶 = 45
    您的车已超员行驶_请在下站停车卸客 = 46
    温馨提示_冰雪路面_请您谨慎驾驶 = 47
    请把摄像头方向调正 = 48
    请不要遮挡摄像头 = 49
    温馨提示_为保证春运期间旅客安全_请减速慢行_保证行车安全_并祝司乘人员全家幸福 = 50
    温馨提示_节日期间_减速慢行_保证行车安全 = 51
    温馨提示_阴雨天气_视线不好_请减速慢行 = 52
    温馨提示_能见度不好_注意了望_请保持车距_减速慢行 = 53
    温馨提示_雨大路滑_保持车距_保证行车安全 = 54
    祝司乘人员节日愉快_身体健康_全家幸福 = 55
    祝全体乘客周末愉快_高高兴兴乘车_平平安安回家 = 56
    向全体乘客问好_春运期间客流量大_为了保证您的安全_请不要乘座超员车辆 = 57
    向全体乘客问好_节日期间客流量大_为了保证您的安全_请不要乘座超员车辆 = 58
    监控中心提示_请您认真保护Gps设备_违者按管理制度处罚 = 59
    监控中心提示_请您连接好视频连接线 = 60

End Enum


''' <summary>
''' 返回不成功 is 0, so a result that is never set reads as 返回不成功. 成功调用 is 1, and the rest follow up to
''' 没有此ID = 6.
''' </summary>
Public Enum EnumFiveDataResult As Byte
    返回不成功
    成功调用
    写库错误
    其他错误
    格式错误
    已存在此ID
    没有此ID
End Enum


Public Enum EnumFindAddr As Byte
    根据地名查找经纬度
    根据经纬度查找地名
End Enum


Public Enum EnumDistanceMode As Byte
    清零 = 0
    查询 = 1
    设置 = 2
End Enum
Public Enum EnumDistanceTipsType As Byte
    基于里程
    基于时间
End Enum

Public Enum EnumClientReportMode As Byte '上报类型
    原始
    重量 '流量计
    温度 '电阻
    油量
    速度
End Enum

''' <summary>
''' Numbered the same way as EnumDataTransType: 无 0, then 1 and 2.
''' </summary>
Public Enum EnumDstObjectType As Byte
    无
    用户
    分组
End Enum

'以下类型均为NetLibrary.Paket.Packets中的SentMode用到的值  设备发指令给服务器用的
Public Enum EnumACKResult As Byte
    成功_确认
    失败
    消息有误
    不支持
    报警处理确认
    已存在
    开始
    结束
    ' names 006_Pelnera writes
    Success = 成功_确认
    acksuccess = 成功_确认
    Fail = 失败
    ackfail = 失败
    Exist = 已存在
    Select_Start = 开始
    Select_End = 结束
    ''' <summary>
    ''' The implicit order gives 成功_确认 0 up to 结束 7. So _0, _1, _5, _6 and _7 equal 成功_确认, 失败, 已存在,
    ''' 开始 and 结束, and _2 to _4 are absent. The leading underscore is needed because an identifier
    ''' cannot start with a digit.
    ''' </summary>
    _0 = 0
    _1 = 1
    _5 = 5
    _6 = 6
    _7 = 7
End Enum

''' <summary>
''' 一路 is 0, so 八路 is 7. 所有 = 99 leaves 8 to 98 without names.
''' </summary>
Public Enum EnumCameraNum As Byte
    一路
    二路
    三路
    四路
    五路
    六路
    七路
    八路
    所有 = 99
End Enum

''' <summary>
''' 所有 uses 255, the largest Byte value. 静止 below is an alias of 停车, which is 0.
''' </summary>
Public Enum EnumCarRunState As Byte
    停车 = 0
    行驶 = 1
    怠速 = 2
    反转 = 3
    正转 = 4
    停转 = 5
    所有 = 255
    静止 = 停车
End Enum

'设备的通道列表
Public Enum EnumAccessDeviceType As Byte
    人工发送_语音
    转接器自动发送_语音
    微信
    ''' <summary>
    ''' IOS is 3 and 安卓 is 4. APP_IOS, Android手机 and APP_安卓 below are aliases of these two values,
    ''' not new channels.
    ''' </summary>
    IOS
    安卓
    短信
    网页
    电话拼车
    ''' <summary>
    ''' CS客户端 ends the implicit run at 8. The next entry jumps to 50 and counts up to 网约车苹果乘客端 = 53.
    ''' </summary>
    CS客户端
    网约车安卓司机端 = 50
    网约车苹果司机端
    网约车安卓乘客端
    网约车苹果乘客端
    未知 = 99
    所有 = 100
    Android手机 = 安卓
    APP_安卓 = 安卓
    APP_IOS = IOS
    ''' <summary>
    ''' 54 is the first value after 网约车苹果乘客端 (53), so this is a new, distinct member and not an
    ''' alias.
    ''' </summary>
    Android_LNG设备 = 54

End Enum


''' <summary>
''' Integer because 10000 and 10001 exceed the Byte range of 0 to 255. The named values are 0 to 5
''' plus those two.
''' </summary>
Public Enum EnumClassCellIdLoc As Integer
    成功 = 0
    未传入参数_或传入的参数不完整 = 1
    传入参数格式不正确_必须为整数 = 2
    token密钥错误或无效 = 3
    未查询到结果 = 4
    当日接口调用次数超过所允许上限 = 5
    参数错误 = 10000
    无查询结果 = 10001


End Enum

Public Enum EnumChinaTelcom As Byte
    移动
    联通
    电信
End Enum
Public Enum EnumDriveLongTimeAlertOprMode As Byte
    取消
    查询
    设置
End Enum


''' <summary>
''' 星期天 is 0 through 星期六 6, the same numbering as System.DayOfWeek, where Sunday is 0. A DayOfWeek
''' value therefore casts straight to the matching member.
''' </summary>
Public Enum EnumChineseWeek As Byte
    星期天
    星期一
    星期二
    星期三
    星期四
    星期五
    星期六
End Enum

Public Enum EnumBusDir As Byte
    同向_正向
    反向
    未知
End Enum
Public Enum EnumBusRunningState As Byte
    未知
    进站
    离站
End Enum

''' <summary>
''' 所有 = 99, here and in EnumAttendaceWorkType, lies outside the implicit run 0 to 3, so it never
''' collides with a real status.
''' </summary>
Public Enum EnumAttendanceStatus As Byte
    正常
    迟到
    早退
    未知
    所有 = 99
End Enum
Public Enum EnumAttendaceWorkType As Byte
    未知
    上班
    下班
    所有 = 99
End Enum

''' <summary>
''' Explicit values 0 to 4. Only 0 is IC卡读卡成功; the name of every other member begins with 读卡失败原因为.
''' </summary>
Public Enum EnumDriverCardReadStatus As Byte
    IC卡读卡成功 = 0
    读卡失败原因为卡片密钥认证未通过 = 1
    读卡失败原因为卡片已被锁定 = 2
    读卡失败原因为卡片被拔出 = 3
    读卡失败原因为数据校验错误 = 4
End Enum

''' <summary>
''' Explicit, sparse Byte values from 3 to 211. Sensors of one kind take consecutive numbers; for
''' example, 温度传感器 to 温度传感器4 occupy 33 to 37. The 多路重量传感数据1 to 多路重量传感数据4 entries are aliases of
''' 载重传感器 to 载重传感器3 (113 to 116). Any byte not listed casts to an unnamed value.
''' </summary>
<Serializable()> _
Public Enum EnumExternalDeviceIDF3 As Byte

    紧急报警器 = 3

    基站定位 = 8
    WIFI定位 = 9

    行业信息终端机 = 16
    行业信息终端机1 = 17
    行业信息终端机2 = 18

    调度显示屏 = 19
    调度显示屏1 = 20
    调度显示屏2 = 21

    车载导航显示屏 = 22
    车载导航显示屏1 = 23

    SIM卡 = 26                '门禁设备
    运输证IC卡读卡器 = 27
    指纹阅读器 = 28

    RFID = 29
    RFID1 = 30
    RFID2 = 31

    温度传感器 = 33
    温度传感器1 = 34
    温度传感器2 = 35
    温度传感器3 = 36
    温度传感器4 = 37
    湿度传感器 = 38
    湿度传感器1 = 39
    湿度传感器2 = 40
    湿度传感器3 = 41

    压力传感器 = 42 '控制器压力
    压力传感器1 = 43
    压力传感器2 = 44
    压力传感器3 = 45
    压力传感器4 = 46  '制动总泵
    压力传感器5 = 47
    胎压传感器 = 48
    胎压传感器1 = 49
    胎压传感器2 = 50
    胎压传感器3 = 51
    胎压传感器4 = 52
    胎压传感器5 = 53
    胎压传感器6 = 54
    胎压传感器7 = 55
    胎压传感器8 = 56
    胎压传感器9 = 57
    胎压传感器10 = 58
    胎压传感器11 = 59
    胎压传感器12 = 60
    胎压传感器13 = 61
    胎压传感器14 = 62
    胎压传感器15 = 63

    油位传感器 = 65
    双油位传感器 = 66

    油耗传感器 = 69
    双油耗传感器 = 70
    正反转_速度传感器 = 81
    里程_车速传感器 = 83 '暂定，后续需详细确定
    发动机转速 = 86   '暂定，后续需详细确定
    加速度检测器 = 87
    震动传感器 = 90
    震动传感器1 = 91
    震动传感器2 = 92
    震动传感器3 = 93
    震动传感器4 = 94
    震动传感器5 = 95

    防盗报警器 = 97

    碰撞 = 98
    侧翻传感器 = 99

    载重传感器 = 113
    载重传感器1 = 114
    载重传感器2 = 115
    载重传感器3 = 116
    多路重量传感数据1 = 载重传感器
    多路重量传感数据2 = 载重传感器1
    多路重量传感数据3 = 载重传感器2
    多路重量传感数据4 = 载重传感器3

    门开关状态 = 117

    客流检测类 = 118
    甲烷传感器 = 119
    液位传感器 = 120

    开关量传感器 = 144 '暂定，后续需详细确定
    VOC传感器 = 145 '暂定，后续需详细确定
    HS传感器 = 146 '暂定，后续需详细确定
    地面湿度传感器 = 147 '暂定，后续需详细确定
    灯光传感器 = 148 '暂定，后续需详细确定
    蹲位传感器 = 149 '暂定，后续需详细确定
    厕纸传感器 = 150 '暂定，后续需详细确定
    洗手液传感器 = 151 '暂定，后续需详细确定
    烟感传感器 = 152 '暂定，后续需详细确定
    漏水传感器 = 153 '暂定，后续需详细确定
    女厕蹲位传感器 = 154 '暂定，后续需详细确定
    第三方蹲位传感器 = 155 '暂定，后续需详细确定

    客流检测器1 = 156 '暂定，后续需详细确定
    客流检测器2 = 157 '暂定，后续需详细确定
    客流检测器3 = 158 '暂定，后续需详细确定
    客流检测设备 = 159

    仪表盘数据 = 160

    ''' <summary>
    ''' 168 stands alone. The values 161 to 167 and 169 to 208 have no names.
    ''' </summary>
    CAN数据 = 168 '暂定，后续需详细确定

    电表 = 209
    水表 = 210
    ''' <summary>
    ''' 211 is the highest value. 电表, 水表 and PM25 are consecutive from 209.
    ''' </summary>
    PM25 = 211

End Enum
Public Enum EnumFeeContractPriceModel As Byte
    普通按里程 = 0
    普通按重量 = 1
End Enum
''' <summary>
''' Matches EnumFeeContractPriceModel above: 0 is the 里程 case and 1 the 重量 case in both, so the
''' values line up one to one.
''' </summary>
Public Enum EnumFeeContractPriceType As Byte
    里程 = 0
    重量 = 1
End Enum
''' <summary>
''' Only 3 and 7 have names, the same numbers EnumCarBizTodoState and EnumCarBusinessInfoState use
''' for 审批不同意. 0 has no name here.
''' </summary>
Public Enum EnumCAR_BIZ_DONEState As Byte
    审批通过 = 3
    审批不同意 = 7
End Enum
Public Enum EnumDiJingType As Byte
    未知 = 0
    雨水 = 1
    污水 = 2
End Enum
'轨迹回放使用
Public Enum EnumCheckedNodeType As Byte
    group
    vehicle
    user
End Enum
Public Enum EnumComControlType As Byte '集群的情况下
    东营流量计
    上海流量计
    设备一
    设备二
    设备三
    设备四
End Enum

Public Enum ComboxDisplayType As Byte
    设备号
    设备名称
    sim卡号
    设备型号
    颜色
End Enum

''' <summary>
''' 无 is 0, then moving 1 through sound2 8.
''' </summary>
Public Enum EnumALertSoundType As Byte
    无
    moving
    onLine
    offLine
    overspeed
    powerCutOff
    warn
    sound1
    sound2
End Enum
''' <summary>
''' Implicit values run add 0, del 1, update 2, transBegin 3, transList 4 and transEnd 5.
''' </summary>
Public Enum AddDel As Integer '数据库的情况下
    [add]
    del
    update
    transBegin
    transList
    transEnd
End Enum

''' <summary>
''' Integer enum with 零 0, FF 255 and Photo 1. Photo is its own value and does not alias either of
''' the others.
''' </summary>
Public Enum EmptyFlag As Integer '数据库的情况下
    零 = 0
    FF = 255

    ' names 006_Pelnera writes
    Photo = 1
End Enum

''' <summary>
''' 不禁用 is 0, so an unset field of this type is 不禁用.
''' </summary>
Public Enum EnumDenyType As Integer
    不禁用
    按时间禁用
    按日期禁用
    直接禁用
End Enum

Public Enum EnumDenyObjectType As Integer
    车辆
    电话
    设备


End Enum


Public Enum EnumDataTransitProtocolType As Integer
    平台标准协议
    终端原始协议
    海康EHomeGpsUdp
End Enum

'*****门禁*******
Public Enum EnumDoorType As Integer
    库房门
    通道门
    所有门 = 99
    未知 = 100
End Enum




''' <summary>
''' 所有设备 = 99, like 所有门 and 所有位置, lies outside the implicit run starting at 0.
''' </summary>
Public Enum EnumDoorDeviceType As Integer
    大华视频
    门控继电器
    RFID设备
    所有设备 = 99
End Enum

Public Enum EnumDoorDevicePosition As Integer
    入口
    出口
    所有位置 = 99
End Enum

''' <summary>
''' All values are explicit hex. Gaps such as &amp;H19 (25) and &amp;H72 (114) have no member.
''' RecIntervalPositionGps and AckCommTerSetInfoOK are aliases of existing values.
''' </summary>
Public Enum AckInfo As Integer
    None = 0 '无应答
    RecAckCmd = &H10 '16		收到应答命令
    RecIntervalPosition = &H11 '17		收到定时上传点
    RecIntervalPositionGps = RecIntervalPosition
    RecCompressPosition = &H12 '18		收到 压缩上传点
    RecMessage = &H13 '19
    recRunningRoadTaskChange = &H14 '20 在途被调度数据  注意ab的区别 
    recTaxiInfo = &H15 '21
    recRunningRoadChange = &H16 '22
    RecAlert = &H17 '23		收到报警
    RecAckPosition = &H18 '24
    RecHistoryPosition = &H1A '26    上传历史点11.09.13
    RecParaAnswer = &H21 '33   收到查询参数1 集群通信定义
    RecTerminalExtInfo = &H62 '98
    RecTerminalOffline = &H63 '99
    AckPositionOk = &H64 '100		确认抢单指令成功
    AckNotOnline = &H65 '101 ----另外一用户已抢单最后一个抢到的不返回错误
    AckQueryOk = &H66 '102
    AckIntervalOk = &H67 '103
    AckOverspeedOk = &H68 '104
    AckSendMsgOk = &H69 '105
    AckCutOk = &H6A '106
    AckModifyMsgOk = &H6B '107
    AckModifyIdOk = &H6C '108
    AckModifyIPOk = &H6D '109
    AckCancelAlertOk = &H6E '110
    AckStopAlertOk = &H6F '111
    AckDriveLongTimeAlertOk = &H70 '112 ' '暂停上报类报警
    AckLowSpdAlertOk = &H71 '113 '确认1006指令成功
    AckPositionSendAnswer = &H73 '115
    AckSleepOk = &H74 '116
    AckListenOk = &H75 '117
    AckResetOk = &H76 '118
    AckTakePhotoOk = &H77 '119
    AckReadPhotoOk = &H78 '120
    AckPhotoLightOk = &H79 '121
    AckPhotoContrastOk = &H7A '122
    AckPhotoColor = &H7B '123
    AckPhotoTestOk = &H7C '124
    SendPhoto = &H7D '125
    AckZoneDownOk = &H7E '126 / '推送文件 开始
    AckCompressOk = &H7F '127
    AckMsgOk = &H80 '128
    AckGetPosForMobile = &H81 '129
    AckAtpOpenOk = &H82 '130
    AckAtpSetOk = &H83 '131
    AckAccAlertOk = &H84 '132
    AckModeSelectOk = &H85 '133
    ''' <summary>
    ''' Alias of AckModeSelectOk, so both names map to &amp;H85 (133).
    ''' </summary>
    AckCommTerSetInfoOK = AckModeSelectOk
    ExtendInfo = &H86 '134
    AckDistanceOk = &H87 '135  / / 查询/设置/取消连续行驶距离上报 功能--接收到服务器21--18指令Page18
    AckJZAreaOk = &H88 '136    / / 监测中心接收到服务器21--15指令 把上传的一段时间的区域更新到所有设备上 !!!
    DailyReport = &H89 '137   /   每日 上传点用
    AckCHAlertOk = &H8A '138   / /拆除报警  确认
    AckPhoneSetOk = &H8B '139 
    AckOilAlertOk = &H8C '140     /////油量传感器及加油量异常报警、规则设置指令接收到 正确(3)
    AckCmdSetDistance = &H8D '141  ' '设置总里程
    AckCmdDriverCard = &H8E '142        '上传上线司机ic卡信息
    ackLiuLiangJi = &H8F '143
    ackComControl = &H90 '发送到设备串口
    ''' <summary>
    ''' Same name as EnumCommCmd.cmdoilom, but a different number: &amp;H91 (145) here and &amp;H3E9
    ''' (1001) there. The same holds for the entries down to NaviRoute. Converting by name from one
    ''' enum to the other changes the value.
    ''' </summary>
    cmdoilom = &H91
    cmdupdate = &H92
    cmdtmsg = &H93
    cmdgdian = &H94
    cmdoknavi = &H95
    NaviRoute = &H96 '150
    AckLedOpenCloseOk = &HA0 '160
    AckLedMsgBoxDeleteOk = &HA1 '161
    AckLedTimeOk = &HA2 '162
    AckLedAlertOk = &HA3 '163
    AckLedLightOk = &HA4 '164
    AckConvertOil = &HA5 '165
    ZoneSortCast = &HA6 '166 /////分组电子围栏组播命令
    ZoneMobileAlert = &HA7 '167
    TtsOrMsgPlayAlert = &HA8 '168
    cheLiangBaoYang = &HA9 '车辆保养           '169
    getVehicleInfo = &HAA '获取车辆信息        '170
    TtsOrMsgPlayInForBusStation = &HAB '进站转乘调度指令  '171
    TtsOrMsgPlayOutForBusStation = &HAC '出战转乘调度指令  '172
    PGISExchange = &HAD '数据交互              '173
    transitData = &HAE '透传数据              ' 174
    TtsOrMsgPlay = &HAF '调度指令              
    cmdshakealert = &HB0 ' 震动报警
    cmdsetltinterval = &HB1 '设置连续定位回传间隔
    AckDemoInfo = &HC5
    ReportResult = &HC6
    GateWayNotSupport = &HC7 '公共客户端收到不支持的指令，主要用于初次接入不支持的命令,(对于单台终端的命令直接返回199,对于多台终端的命令汇总获得)
    MobilePosition = &HC8 ' 给手机计费的位置点 客户端专用
    SyncWithDatabase = &HC9 ' 永久 网关推送给客户端，用于与数据库同步
    SyncWithAlert = &HCA ' 网关推送给客户端，用于与报警服务器同步
    broadCastInfo = &HD2 '新版报考广播数据) 收到车载报班上传的电文消息
    voiceCastInfo = &HD3 '收到车载报班上传的电文消息的语音广播信息 3
    weatherYujingAlert = &HD4 '气象预警报警 4
    cmdTaxiFeeSet = &HD5 '出租车计费标准设置标准
    postquery = &HD6 '邮件查询间隔
    eWayBill = &HD7 '电子运单
    batchAlert = &HD8
    cmdtmsgCancel = &HD9 '取消调度指令
    procTaskNode = &HDA ' 任务上报，PROC_SCHEDULINGCAR_RETURNTYPE(int iCarid,int iReturnType)
    procTaskPickTool = &HDB ' 任务回收，PROC_BACK_ROAD_TOOL(int iCarID,int iReruenType,int iToolsID,string sToolsName,string sComments)
    cmdprogram = &HDC '指令打包
    rfid = &HDD  'rfid内容 带属性 。 6   
    cmdLogin = &HDE  '用户登录指令
    cmdTerminalControl = &HDF  '远程控制指令
    cmdHeart = &HE0  '心跳指令
    ''' <summary>
    ''' 225, the highest value in this enum and the same number as EnumCommCmd.plzChange.
    ''' </summary>
    plzChange = &HE1 ' 司机状态上报

End Enum
