' Defines the constants used to build and read platform messages: terminal parameter IDs,
' inter-platform message types and subtypes, result and status codes, and video, playback and
' wake-up settings. The enums share no state and are linked only by value. A message is named by a
' GBUpPlatFormDataType main type and a GBUpPlatformSubDataType subtype, and the high byte of every
' subtype is a main type, so value And &HFF00 gives the parent (&H1202 gives &H1200, UP_EXG_MSG).
' Several enums give one value two names, so compare members by value; turning a shared value back
' into text may return either name.
Option Infer On

Imports WindowsControlLibrary.JT808
Imports WindowsControlLibrary.JT808Server

Namespace GBPlatform



    ''' <summary>
    ''' 国标扩展参数定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBTerminalParameterID As Integer
        心跳发送间隔 = &H1
        ''' <summary>
        ''' These decimal literals continue the run that &amp;H1 starts, so IDs 1 to 7 are
        ''' contiguous. The later groups follow the same pattern: 17 to 25 follow &amp;H10 (16), and
        ''' 113 to 116 follow &amp;H70 (112).
        ''' </summary>
        TCP消息应答超时时间 = 2
        TCP消息重传次数 = 3
        UDP消息应答超时时间 = 4
        UDP消息重传次数 = 5
        SMS消息应答超时时间 = 6
        SMS消息重传次数 = 7

        主服务器APN = &H10
        主服务器无线通信拨号用户名 = 17
        主服务器无线通信拨号密码 = 18
        主服务器地址 = 19
        备份服务器APN = 20
        备份服务器无线通信拨号用户名 = 21
        备份服务器无线通信拨号密码 = 22
        备份服务器地址 = 23
        服务器TCP端口 = 24
        服务器UDP端口 = 25

        位置汇报策略 = 32
        位置汇报方案 = 33
        驾驶员未登录汇报时间间隔 = 34
        休眠时汇报时间间隔 = 39
        紧急报警时汇报时间间隔 = 40
        缺省时间汇报间隔 = 41
        缺省距离汇报间隔 = 44
        驾驶员未登录汇报距离间隔 = 45
        休眠时汇报距离间隔 = 46
        紧急报警时汇报距离间隔 = 47
        拐点补传角度 = 48
        电子围栏半径 = 49

        监控平台电话号码 = &H40
        复位电话号码 = 65
        恢复出厂设置电话号码 = 66
        监控平台SMS电话号码 = 67
        接收终端SMS文本报警号码 = 68
        终端电话接听策略 = 69
        每次最长通话时间 = 70
        当月最长通话时间 = 71
        监听电话号码 = 72
        监管平台特权短信号码 = 73

        报警屏蔽字 = 80
        报警发送文本SMS开关 = 81
        报警拍摄开关 = 82
        报警拍摄存储标志 = 83
        关键标志 = 84
        最高速度 = 85
        超速持续时间 = 86
        连续驾驶时间门限 = 87
        当天累计驾驶时间门限 = 88
        最小休息时间 = 89
        最长停车时间 = 90

        图像视频质量 = &H70
        亮度 = 113
        对比度 = 114
        饱和度 = 115
        色度 = 116

        音视频参数设置 = 117
        音视频通道列表设置 = 118
        单独视频通道参数设置 = 119
        特殊报警录像参数设置 = 121
        视频相关报警屏蔽字设置 = 122
        图像分析报警参数设置 = 123
        终端休眠唤醒模式设置 = 124

        车辆里程表读数 = 128
        车辆所在的省域ID = 129
        车辆所在的市域ID = 130
        机动车号牌 = 131
        车辆颜色 = 132

        设置震动报警阀值 = &HF000
        设置外加热设备参数 = 61441

        油耗报警持续时间有为 = 49757
        油耗报警波动类型有为 = 49758
        油耗报警波动值有为 = 49759
    End Enum

    ''' <summary>
    ''' 终端电话接听策略
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBTerminalPhoneAction As Integer
        自动接听 = 0
        ''' <summary>
        ''' Only 0 and 1 are named. A larger stored parameter value still converts to this Integer
        ''' enum without error, but it matches no member.
        ''' </summary>
        ACCON时自动接听_Off时手动 = 1
    End Enum

#Region "联网上报"
    ''' <summary>
    ''' 上级平台断开通知消息内容
    ''' 0x1003
    ''' 断开原因
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUPPlatformDisConnectInform As Byte
        主链路断开 = 0
        其它原因 = 1
    End Enum

    ''' <summary>
    ''' 主链路链接状态
    ''' 0x1002消息
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformLinkConnectStatus As Byte
        成功 = 0
        ''' <summary>
        ''' Members without a value count up from 成功 = 0, so IP地址不正确 is 1, 密码错误 is 4 and 其它 is 6.
        ''' </summary>
        IP地址不正确
        接入码不正确
        用户没有注册
        密码错误
        资源紧张_稍后再连接或已占用
        其它
    End Enum

    ''' <summary>
    ''' 终端注册反馈消息结果字段
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTerminalRegisterACKResult As Byte
        成功
        车辆已被注册
        数据库中无此车辆
        终端已被注册
        数据库中无此终端
    End Enum

    ''' <summary>
    ''' 查岗目标类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatFormMsgPostQueryACKObjectType As Byte
        下级平台所属单一平台
        当前连接的下级平台
        下级平台所属单一业户
        下级平台所属所有业户
        下级平台所属所有平台
        下级平台所属所有平台和业主
        下级平台所属所有政府监管平台
        下级平台所属所有企业监管平台
        下级平台所属所有经营性企业监控平台
        下级平台所属所有非经营性企业监控平台
    End Enum

    ''' <summary>
    ''' 下发文本信息结果应答消息
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUPPlatformCtrlMsgTextInfoACK As Byte
        下发成功
        下发失败
    End Enum

    ''' <summary>
    ''' 申请处理超速报警上报消息报警来源
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformWarnMsgADPTInfoWarnSrc As Byte
        车载终端 = 1
        企业监控平台
        政府监管平台
        其它 = 9
    End Enum

    ''' <summary>
    ''' 报警督办应答结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformWarnMsgUrgeTodoAckResult As Byte
        处理中 = 0
        已处理完毕
        不做处理
        将来处理
    End Enum

    ''' <summary>
    ''' 车辆拍照应答标志
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformPhotoRspFlag As Byte
        不支持拍照
        完成拍照
        完成拍照数据稍后传送
        未拍照或不在线
        未拍照无法使用指定镜头
        未拍照其它原因
        车牌号码错误 = 9
    End Enum

    ''' <summary>
    ''' 下发车辆单向监听命令
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformCtrlMsgEmergencyMonitoringACK As Byte
        车辆终端成功收到此命令 = 0
        无此车辆
        其它原因失败
    End Enum

    ''' <summary>
    ''' 主链路断开通知 0x1004
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBUpPlatformCloseLinkeInfom As Byte
        网关重启 = 0
        其它原因 = 1
    End Enum

    ''' <summary>
    ''' 平台间业务数据类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum GBUpPlatFormDataType As UInt16
        ''' <summary>
        ''' In this enum every UP_ or Up_ code starts with &amp;H1 and every DOWN_ or Down_ code
        ''' starts with &amp;H9. Link-control requests are odd and their responses are the next even
        ''' number, for example &amp;H1001 and &amp;H1002.
        ''' </summary>
        UP_CONNECT_REQ = &H1001
        UP_CONNECT_RSP = &H1002
        UP_DISCONNECT_REQ = &H1003
        UP_DISCONNECT_RSP = &H1004
        UP_LINKTEST_REQ = &H1005
        UP_LINKTEST_RSP = &H1006
        UP_DISCONNECT_INFOR = &H1007
        ''' <summary>
        ''' UP_DISCONNECT_INFORM shares &amp;H1007 with UP_DISCONNECT_INFOR. Enum text for
        ''' &amp;H1007 may come out as either name, so match on the value.
        ''' </summary>
        UP_DISCONNECT_INFORM = UP_DISCONNECT_INFOR
        ''' <summary>
        ''' &amp;H1008 is the last upward link-control code here. Its downward counterpart is
        ''' DOWN_CLOSELINK_INFORM (&amp;H9008).
        ''' </summary>
        UP_CloseLink_inform = &H1008

        ''' <summary>
        ''' The video main types end in &amp;H00, and the low byte of their subtypes picks the
        ''' action. For example, Up_RealVideo_Msg_video (&amp;H1800) has the subtypes &amp;H1801 and
        ''' &amp;H1802.
        ''' </summary>
        Up_Authorize_Msg_video = &H1700
        Down_Authorize_Msg_video = &H9700
        Up_RealVideo_Msg_video = &H1800
        ''' <summary>
        ''' The 应答id_ alias after this member reuses &amp;H1800 from Up_RealVideo_Msg_video, not
        ''' this downward &amp;H9800.
        ''' </summary>
        Down_RealVideo_Msg_video = &H9800
        应答id_实时音视频请求 = Up_RealVideo_Msg_video
        Up_Search_Msg_video = &H1900
        Down_Search_Msg_video = &H9900
        应答id_实时音视频资源列表请求 = Up_Search_Msg_video
        Up_Playback_Msg_video = &H1A00
        Down_Playback_Msg_video = &H9A00
        Up_Download_Msg_video = &H1B00
        Down_Download_Msg_video = &H9B00

        ''' <summary>
        ''' Each DOWN_ link code here is its UP_ code plus &amp;H8000, for example &amp;H1001 +
        ''' &amp;H8000 = &amp;H9001.
        ''' </summary>
        DOWN_CONNECT_REQ = &H9001
        DOWN_CONNECT_RSP = &H9002
        DOWN_DISCONNECT_Req = &H9003
        DOWN_DISCONNECT_Rsp = &H9004
        DOWN_LINKTEST_REQ = &H9005
        DOWN_LINKTEST_RSP = &H9006
        DOWN_DISCONNECT_INFORM = &H9007
        DOWN_CLOSELINK_INFORM = &H9008
        ''' <summary>
        ''' No UP_ member has the matching &amp;H1101, so this downward code has no upward partner
        ''' in this enum.
        ''' </summary>
        DOWN_TOTAL_RECV_BACK_MSG = &H9101

        ''' <summary>
        ''' The business main types end in &amp;H00, and each pairs an UP_ value with a DOWN_ value
        ''' &amp;H8000 higher (&amp;H1200 and &amp;H9200). Their subtypes are in
        ''' GBUpPlatformSubDataType.
        ''' </summary>
        UP_EXG_MSG = &H1200
        DOWN_EXG_MSG = &H9200
        UP_PLATFORM_MSG = &H1300
        DOWN_PLATFORM_MSG = &H9300
        UP_WARN_MSG = &H1400
        ''' <summary>
        ''' UP_WARN_MSG_INFO is a second name for &amp;H1400. Lookups by value cannot tell it apart
        ''' from UP_WARN_MSG.
        ''' </summary>
        UP_WARN_MSG_INFO = UP_WARN_MSG
        DOWN_WARN_MSG = &H9400
        UP_CTRL_MSG = &H1500
        DOWN_CTRL_MSG = &H9500
        UP_BASE_MSG = &H1600
        DOWN_BASE_MSG = &H9600
    End Enum

    ''' <summary>
    ''' 平台间业务子数据类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum GBUpPlatformSubDataType As UInt16
        ''' <summary>
        ''' Each subtype value is its main type's high byte plus a one-byte action code. &amp;H1201
        ''' And &amp;HFF00 = &amp;H1200, which is UP_EXG_MSG.
        ''' </summary>
        UP_EXG_MSG_REGISTER = &H1201
        UP_EXG_MSG_REAL_LOCATION = &H1202
        UP_EXG_MSG_HISTORY_LOCATION = &H1203
        ''' <summary>
        ''' No member has &amp;H1204. A received &amp;H1204 still converts to this enum, but it has
        ''' no name.
        ''' </summary>
        UP_EXG_MSG_RETURN_STARTUP_ACK = &H1205
        UP_EXG_MSG_RETURN_END_ACK = &H1206
        ''' <summary>
        ''' Start and end requests use adjacent codes: &amp;H1207 starts and &amp;H1208 ends. Their
        ''' downward acknowledgements are &amp;H9207 and &amp;H9208.
        ''' </summary>
        UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP = &H1207
        UP_EXG_MSG_APPLY_FOR_MONITOR_END = &H1208
        UP_EXG_MSG_APPLY_HISGNSSDATA_REQ = &H1209
        UP_EXG_MSG_REPORT_DRIVER_INFO_ACK = &H120A
        UP_EXG_MSG_TAKE_EWAYBILL_ACK = &H120B
        UP_EXG_MSG_REPORT_DRIVER_INFO = &H120C
        UP_EXG_MSG_REPORT_EWAYBILL_INFO = &H120D

        ''' <summary>
        ''' The downward exchange codes start at &amp;H9202. &amp;H9201 is not defined.
        ''' </summary>
        DOWN_EXG_MSG_CAR_LOCATION = &H9202
        DOWN_EXG_MSG_HISTORY_ARCOSSAREA = &H9203
        DOWN_EXG_MSG_CAR_INFO = &H9204
        DOWN_EXG_MSG_RETURN_STARTUP = &H9205
        DOWN_EXG_MSG_RETURN_END = &H9206
        DOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACK = &H9207
        DOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACK = &H9208
        DOWN_EXG_MSG_APPLY_HISGNSSDATA_ACK = &H9209
        DOWN_EXG_MSG_REPORT_DRIVER_INFO = &H920A
        DOWN_EXG_MSG_TAKE_EWAYBILL_REQ = &H920B

        ''' <summary>
        ''' The platform-message subtypes pair upward acknowledgements (&amp;H1301, &amp;H1302) with
        ''' the downward requests that share their low byte (&amp;H9301, &amp;H9302).
        ''' </summary>
        UP_PLATFORM_MSG_POST_QUERY_ACK = &H1301
        UP_PLATFORM_MSG_INFO_ACK = &H1302
        DOWN_PLATFORM_MSG_POST_QUERY_REQ = &H9301
        DOWN_PLATFORM_MSG_INFO_REQ = &H9302

        ''' <summary>
        ''' The warning subtypes use high byte &amp;H14 (UP_WARN_MSG) upward and &amp;H94
        ''' (DOWN_WARN_MSG) downward.
        ''' </summary>
        UP_WARN_MSG_URGE_TODO_ACK = &H1401
        UP_WARN_MSG_ADPT_INFO = &H1402
        UP_WARN_MSG_ADPT_TODO_INFO = &H1403
        Down_WARN_MSG_URGE_TODO_REQ = &H9401
        Down_WARN_MSG_INFORM_TIPS = &H9402
        Down_WARN_MSG_EXG_INFORM = &H9403

        ''' <summary>
        ''' Each upward control acknowledgement has the same low byte as its downward request, so
        ''' &amp;H1502 answers &amp;H9502.
        ''' </summary>
        UP_CTRL_MSG_MONITOR_VEHICLE_ACK = &H1501
        UP_CTRL_MSG_TAKE_PHOTO_ACK = &H1502
        UP_CTRL_MSG_TEXT_INFO_ACK = &H1503
        UP_CTRL_MSG_TAKE_TRAVEL_ACK = &H1504
        UP_CTRL_MSG_EMERGENCY_MONITORING_ACK = &H1505
        DOWN_CTRL_MSG_MONITOR_VEHICLE_REQ = &H9501
        DOWN_CTRL_MSG_TAKE_PHOTO_REQ = &H9502
        DOWN_CTRL_MSG_TEXT_INFO = &H9503
        DOWN_CTRL_MSG_TAKE_TRAVEL_REQ = &H9504
        DOWN_CTRL_MSG_EMERGENCY_MONITORING_REQ = &H9505

        ''' <summary>
        ''' &amp;H1601 and &amp;H9601 are the only subtypes under UP_BASE_MSG and DOWN_BASE_MSG.
        ''' </summary>
        UP_BASE_MSG_VEHICLE_ADDED_ACK = &H1601
        DOWN_BASE_MSG_VEHICLE_ADDED = &H9601

        ''' <summary>
        ''' These subtypes belong to Up_Authorize_Msg_video (&amp;H1700), and the acknowledgement
        ''' &amp;H9702 belongs to Down_Authorize_Msg_video (&amp;H9700).
        ''' </summary>
        Up_Authorize_Msg_StartUp_video = &H1701
        Up_Authorize_Msg_Startup_Req_video = &H1702
        Down_Authorize_Msg_Startup_Req_Ack_video = &H9702

        ''' <summary>
        ''' Under &amp;H1800 and &amp;H9800, low byte 01 is startup and 02 is end, in both
        ''' directions.
        ''' </summary>
        Up_RealVideo_Msg_Startup_Ack_video = &H1801
        Up_RealVideo_Msg_End_Ack_video = &H1802
        Down_RealVideo_Msg_StartUp_video = &H9801
        Down_RealVideo_Msg_End_video = &H9802

        ''' <summary>
        ''' &amp;H1902 and &amp;H9902 are the request pair for the resource list under the &amp;H19
        ''' and &amp;H99 main types.
        ''' </summary>
        Up_FileList_Msg_video = &H1901
        Up_RealVideo_FileList_Req_Ack_video = &H1902
        Down_FileList_Msg_Ack_video = &H9901
        Down_RealVideo_FileList_Req_video = &H9902

        ''' <summary>
        ''' Under the playback main types, low byte 01 is startup and 02 is control, upward and
        ''' downward alike.
        ''' </summary>
        Up_Playback_Msg_Startup_Ack_video = &H1A01
        Up_Playback_Msg_Control_Ack_video = &H1A02
        Down_Playback_Msg_Startup_video = &H9A01
        Down_Playback_Msg_Control_video = &H9A02

        ''' <summary>
        ''' The download subtypes use low bytes 01 to 03 under &amp;H1B00 and &amp;H9B00.
        ''' </summary>
        Up_Download_Msg_Startup_Ack_video = &H1B01
        Up_Download_Msg_End_Inform_video = &H1B02
        Up_Download_Msg_Control_Ack_video = &H1B03
        Down_Download_Msg_StartUp_video = &H9B01
        ''' <summary>
        ''' By value, &amp;H9B02 belongs to Down_Download_Msg_video (&amp;H9B00) despite the Up_
        ''' prefix. Any grouping by high byte places it with the downward codes.
        ''' </summary>
        Up_Download_Msg_End_Inform_Ack_video = &H9B02
        Down_Download_Msg_Control_video = &H9B03
    End Enum
#End Region

    ''' <summary>
    ''' 协议类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGbProtocolType As Byte
        ''' <summary>
        ''' jt808 is 0 and gb905 takes the next value, 1.
        ''' </summary>
        jt808 = 0
        gb905
    End Enum

    ''' <summary>
    ''' 拍照录音开始结束
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumRecordAction As Byte
        停止录音 = &H0
        开始录音 = &H1
    End Enum

    ''' <summary>
    ''' 分辨率
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumResolution As Byte
        无 = 0
        ''' <summary>
        ''' Codes 1 to 8 name resolutions as width_height, and 0 (无) means none. The code is not the
        ''' pixel count.
        ''' </summary>
        R320_240 = 1
        R640_480 = 2
        R800_600 = 3
        R1024_768 = 4
        R176_144_QCIF = 5
        R352_288_CIF = 6
        R704_288_HALFD1 = 7
        R704_576_D1 = 8
    End Enum

    ''' <summary>
    ''' 录音采样率
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumSampleRate As Integer
        ''' <summary>
        ''' These are codes, not rates: _8k is 0 and _32k is 3. Unlike most enums here, the
        ''' underlying type is Integer.
        ''' </summary>
        _8k = 0
        _11k = 1
        _23k = 2
        _32k = 3
    End Enum

    ''' <summary>
    ''' 保存标记
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumSaveFlag As Byte
        实时上传 = 0
        保存 = 1

    End Enum

    ''' <summary>
    ''' 文本信息标记
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBTextMsgFlag As Byte
        紧急
        保留1
        终端显示器显示
        终端TTS播报
        广告屏显示
        保留5
        保留6
        保留7
    End Enum

    ''' <summary>
    ''' 进出区域方向
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumInOutZoneDirection As Byte
        进 = 0
        出 = 1
    End Enum

    ''' <summary>
    ''' 调价结果
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTiaoJiaResult As Byte
        调价成功 = 0
        调价失败 = 1
    End Enum

    ''' <summary>
    ''' Visual Basic converts True to -1 with CInt, not 1. Map a Boolean to 是 explicitly rather than
    ''' by numeric conversion.
    ''' </summary>
    Public Enum PropertyEnable As Integer
        否 = 0
        是 = 1
    End Enum

    ''' <summary>
    ''' 经营范围类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TransType As Integer
        道路旅客运输 = 10
        班车客运 = 11
        包车客运 = 12
        定线旅游 = 13
        非定线旅游 = 14
        道路货物运输 = 20
        道路普通货物运输 = 21
        货物专用运输 = 22
        大型物件运输 = 23
        道路危险货物运输 = 30
        营运性危险货物运输 = 31
        非营运性危险货物运输 = 32
        机动车维修 = 40
        汽车维修 = 41
        危险货物运输车辆维修 = 42
        摩托车维修 = 43
        其它机动车维修 = 44
        机动车驾驶员培训 = 50
        普通机动车驾驶员培训 = 51
        道路运输驾驶员从业资格培训 = 52
        机动车驾驶员培训教练场 = 53
        站场服务 = 60
        道路旅客运输站 = 61
        道路货运站或场 = 62
        国际道路运输 = 70
        国际道路旅客运输 = 71
        国际道路货物运输 = 72
        公交运输 = 80
        出租运输 = 90
        客运出租运输 = 91
        货运出租运输 = 92
        汽车租赁 = 100
        客运汽车租赁 = 101
        货运汽车租赁 = 102
    End Enum

#Region "记录保仪仪监控"
    ''' <summary>
    ''' 数据采集命令
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBTrackRecordControlCmd As Integer
        采集驾驶员代码及驾驶证号 = 1
        采集记录仪的实时时钟 = 2
        采集最近360小时的行驶里程 = 3
        采集记录仪的车辆特征系数 = 4
        采集最近360小时的行驶速度 = 5
        采集车辆VIN车辆号码车牌分类等 = 6
        采集记录中的事故疑点数据 = 7
        采集最近二个日历天内的行驶里程 = 8
        采集最近二个日历天的行驶速度 = 9
        采集最近二个日历天的单一驾驶员连续驾驶超三小时的记录 = 17
        设置驾驶员代码驾驶证号码 = 129
        设置记录仪中车辆VIN号车牌号分类 = 130
        设置记录仪时钟 = 194
        校验记录仪实时时钟 = 设置记录仪时钟
        设置车辆特征系数 = 195
        上传命令出错 = 250
        下传参数命令出错 = 251
    End Enum

    ''' <summary>
    ''' 文本信息发送标志
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBTxtMsgInfoType As Byte
        一般
        服务
        紧急
        通知
    End Enum

#End Region


#Region "油有为"

    ''' <summary>
    ''' With no explicit values, 车辆油路正常 is 0 and 车辆油路断开 is 1.
    ''' </summary>
    Public Enum EnumGBYouLuStatus As Byte
        车辆油路正常
        车辆油路断开
    End Enum

    ''' <summary>
    ''' 北纬 is 0 and 南纬 is 1.
    ''' </summary>
    Public Enum EnumGBWeiduStatus As Byte
        北纬
        南纬
    End Enum

    ''' <summary>
    ''' 运营状态 is 0 and 停运状态 is 1.
    ''' </summary>
    Public Enum EnumGBYunYingStatus As Byte
        运营状态
        停运状态
    End Enum

#End Region

#Region "视频"
    ''' <summary>
    ''' 时间字符串
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoOSDCascadeLabelSet As UInt16
        日期和时间
        车牌号码
        逻辑通道号
        经纬度
        行驶记录速度
        卫星定位速度
        连续驾驶时间
    End Enum

    ''' <summary>
    ''' 视频码流类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoResourceCodeStreamType As Byte
        所有码流 = 0
        主码流
        子码流 = 2
    End Enum

    ''' <summary>
    ''' 视频资源类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoResourceType As Byte
        音视频 = 0
        音频
        视频
        视频或音视频
    End Enum

    ''' <summary>
    ''' 视频资源存储器类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoResourceMemoryType As Byte
        所有存储器 = 0
        主存储器
        灾备存储器
    End Enum

    ''' <summary>
    ''' 单包或者分包的标识
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoSplitFlag As Byte
        原子包不可被拆分 = &H0
        分包处理时第一个包
        分包处理时最后一个包
        分包处理时的中间包
    End Enum

    ''' <summary>
    ''' 通道类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoChannelType As Byte
        音视频 = 0
        音频
        视频
    End Enum

    ''' <summary>
    ''' 指令传输的类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoTransDataType As Byte
        音视频 = 0
        视频
        双向对讲
        监听
        中心广播
        透传
    End Enum

    ''' <summary>
    ''' 关闭音视频类型
    ''' 0x9102
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoCloseAVType As Byte
        关闭此通道有关的音视频数据 = 0
        只关闭此通道有关的音频保留有关视频
        只关闭此通道有关的视频保留音频
    End Enum

    ''' <summary>
    ''' 对双向码流控制指令
    ''' 0x9102
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoControlCode As Byte
        关闭音视频传输指令 = 0
        切换码流增加暂停和继续
        暂停此通道所有流的发送
        恢复暂停前流的发送
        关闭双向对讲
    End Enum

    ''' <summary>
    ''' 码流类型
    ''' 0x9102
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoCodeStreamType As Byte
        主码流 = 0
        子码流
    End Enum

    ''' <summary>
    ''' 实时码流分辨率
    ''' 0x9101
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoRealStreamResolution As Byte
        ''' <summary>
        ''' The codes run from QCIF = 0 to P1080 = 6 in the order listed, so D1 is 3.
        ''' </summary>
        QCIF = 0
        CIF
        WCIF
        D1
        WD1
        P720
        P1080
    End Enum

    ''' <summary>
    ''' 实时流编码模式
    ''' 0x9101
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoRealStreamEncodeMode As Byte
        ''' <summary>
        ''' CBR is 0, VBR is 1 and ABR is 2.
        ''' </summary>
        CBR_固定码率 = 0
        VBR_可变码率
        ABR_平均码率
    End Enum

    ''' <summary>
    ''' 实时视频请求结果
    ''' 0x0001
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoRealVideoReqResult As Byte
        成功 = &H0
        失败
        不支持
        会话结束
        时效口令错误
        不满足跨域条件
        状态_成功 = 成功
    End Enum

    ''' <summary>
    ''' 指令数据类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoDataType As Byte
        视频I帧 = 0
        视频P帧
        视频B帧
        音频帧
        透传数据
    End Enum

#Region "回放控制"
    ''' <summary>
    ''' 回放模式
    ''' 0x9201
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoPlayBackMode As Byte
        正常回放 = 0
        快进回放
        关键帧快退回放
        关键帧播放
        单帧上传
        快进回放增加指定快进倍数 = 快进回放
        关键帧快退回放增加指定快退倍数 = 关键帧快退回放
    End Enum

    ''' <summary>
    ''' 回访播放指令
    ''' 0x9202
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoPlayBackControl As Byte
        开始回放 = 0
        暂停回放
        结束回放
        快进回放
        关键帧快退回放
        拖动回放
        关键帧播放
    End Enum

    ''' <summary>
    ''' 快进或者快退的倍数
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoPlaySpeed As Byte
        无效 = 0
        ''' <summary>
        ''' The code is not the multiplier: code n means 2^(n-1) times. For example _8倍 is 4 and
        ''' _16倍 is 5.
        ''' </summary>
        _1倍
        _2倍
        _4倍
        _8倍
        _16倍
    End Enum

    ''' <summary>
    ''' 播放控制
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoPlayMode As Byte
        暂停 = 0
        继续
        取消
    End Enum

#End Region

#Region "远程升级"
    ''' <summary>
    ''' 升级模块
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumUpdateModule As Integer
        终端 = 0
        道路运输证IC卡读卡器 = 12
        北斗卫星定位模块 = 52
    End Enum

#End Region

    ''' <summary>
    ''' 视频
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoAlert As Integer
        视频信号丢失报警 = 0
        视频信号遮挡报警 = 1
        存储单元故障报警 = 2
        其它视频设备故障报警 = 3
        客车超员报警 = 4
        异常驾驶行为报警 = 5
        特殊报警录像达到存储阈值报警 = 6
    End Enum

    ''' <summary>
    ''' 唤醒类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoWakeupType As Byte
        紧急报警 = 0
        碰撞侧翻报警
        车辆开门
    End Enum

    ''' <summary>
    ''' 星期
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoWakeupDay As Byte
        周一 = 0
        周二
        周三
        周四
        周五
        周六
        周日
    End Enum

    ''' <summary>
    ''' 时间段
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVideoWakeupOnHourEnableFlag As Byte
        时间段1启用 = 0
        时间段2启用
        时间段3启用
        时间段4启用
    End Enum

#End Region

    ''' <summary>
    ''' 话音监听状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumGBVoiceOpenStatus As Byte
        开 = 0
        关
    End Enum

End Namespace
