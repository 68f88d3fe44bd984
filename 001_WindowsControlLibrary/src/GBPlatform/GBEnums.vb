' Code tables for the GB vehicle-terminal protocol layer: message IDs, alarm bit positions, status
' flags, multimedia and audio/video codes, extension-info IDs and platform-link replies. The
' declared base type caps each table, so Byte tables stay within 0–255 and the UShort message IDs
' within 0–&HFFFF. Several enums add alias members that share a value with an earlier member, so a
' name looked up from a value may be any of them. Members without an explicit value take the
' previous value plus one, so inserting or reordering such members renumbers everything after
' them.
Namespace GBPlatform
    ''' <summary>
    ''' Each value is the class number minus one: 一类客运班线 is 0 and 四类客运班线 is 3.
    ''' </summary>
    Public Enum EnumBanLineType As Byte
        一类客运班线 = 0
        二类客运班线 = 1
        三类客运班线 = 2
        四类客运班线 = 3
    End Enum
    Public Enum EnumBussinessArea As Byte
        县内 = 0
        县际 = 1
        市际 = 2
        省际 = 3
        国际 = 4
    End Enum

    ''' <summary>
    ''' Two parent codes (100 and 1100) are followed by a consecutive run 1101–1184; every value is
    ''' explicit, so members can be reordered without changing any code.
    ''' </summary>
    Public Enum EnumDGType As Integer
        道路旅客运输 = &H64         '100
        班车客运 = &H44C        '1100
        县内班车客运 = 1101
        县际班车客运 = 1102
        市际班车客运 = 1103
        省际班车客运 = 1104
        包车客运 = 1105
        县内包车客运 = 1106
        县际包车客运 = 1107
        市际包车客运 = 1108
        省际包车客运 = 1109
        定线旅游 = 1110
        县内定线旅游 = 1111
        县际定线旅游 = 1112
        市际定线旅游 = 1113
        省际定线旅游 = 1114
        非定线旅游 = 1115
        县内非定线旅游 = 1116
        县际非定线旅游 = 1117
        市际非定线旅游 = 1118
        省际非定线旅游 = 1119
        道路普通货运 = 1120
        道路普通货物运输 = 1121
        道路普通货物运输１ = 1122
        货物专用运输 = 1123
        货物专用运输_集装箱 = 1124
        货物专用运输_冷藏保鲜设备 = 1125
        货物专用运输_罐式容器 = 1126
        大型物件运输 = 1127
        大型物件运输_一类 = 1128
        大型物件运输_二类 = 1129
        大型物件运输_三类 = 1130
        大型物件运输_四类 = 1131
        道路危险货物运输 = 1132
        经营性道路危险货物运输 = 1133
        危险货物运输 = 1134
        危险货物运输_1类1项 = 1135
        危险货物运输_1类2项 = 1136
        危险货物运输_1类3项 = 1137
        危险货物运输_1类4项 = 1138
        危险货物运输_1类5项 = 1139
        危险货物运输_1类6项 = 1140
        危险货物运输_2类1项 = 1141
        危险货物运输_2类2项 = 1142
        危险货物运输_2类3项 = 1143
        危险货物运输_3类 = 1144
        危险货物运输_4类1项 = 1145
        危险货物运输_4类2项 = 1146
        危险货物运输_4类3项 = 1147
        危险货物运输_5类1项 = 1148
        危险货物运输_5类2项 = 1149
        危险货物运输_6类1项 = 1150
        危险货物运输_6类2项 = 1151
        危险货物运输_7类 = 1152
        危险货物运输_8类 = 1153
        危险货物运输_9类 = 1154
        非经营性危险货物运输 = 1155
        非经营性危险货物运输_1类1项 = 1156
        非经营性危险货物运输_1类2项 = 1157
        非经营性危险货物运输_1类3项 = 1158
        非经营性危险货物运输_1类4项 = 1159
        非经营性危险货物运输_1类5项 = 1160
        非经营性危险货物运输_1类6项 = 1161
        非经营性危险货物运输_2类1项 = 1162
        非经营性危险货物运输_2类2项 = 1163
        非经营性危险货物运输_2类3项 = 1164
        非经营性危险货物运输_3类 = 1165
        非经营性危险货物运输_4类1项 = 1166
        非经营性危险货物运输_4类2项 = 1167
        非经营性危险货物运输_4类3项 = 1168
        非经营性危险货物运输_5类1项 = 1169
        非经营性危险货物运输_5类2项 = 1170
        非经营性危险货物运输_6类1项 = 1171
        非经营性危险货物运输_6类2项 = 1172
        非经营性危险货物运输_7类 = 1173
        非经营性危险货物运输_8类 = 1174
        非经营性危险货物运输_9类 = 1175
        机动车维修 = 1176
        公交运输 = 1177
        公交运输1 = 1178
        公交运输2 = 1179
        出租运输 = 1180
        客运出租运输1 = 1181
        客运出租运输2 = 1182
        货运出租运输 = 1183
        货运出租运输1 = 1184
    End Enum
    Public Enum EnumGBACCStatus As Byte
        关 = 0
        开 = 1
    End Enum
    ''' <summary>
    ''' The 32 members take implicit values 0–31, one per bit of a 32-bit word; shifting 1 left by a
    ''' value gives its mask, e.g. 超速报警 1 gives 2, while bit 31 is the sign bit of an Integer and
    ''' gives a negative mask. Adding or moving a member shifts every later bit.
    ''' </summary>
    Public Enum EnumGBAlertMaskBit As Integer
        紧急报警 = 0
        超速报警
        疲劳驾驶
        危险驾驶行为预警
        GNSS模块发生故障
        GNSS天线未接或被剪断
        GNSS天线短路
        终端主电源欠压
        终端主电源掉电
        终端LCD或显示器故障
        TTS模块故障
        摄像头故障
        IC卡模块故障报警
        超速预警
        疲劳驾驶预警
        违规行驶报警
        胎压预警
        右转盲区异常报警
        当天累计驾驶超时
        超时停车
        进出区域
        进出路线
        路段行驶时间不足或过长
        路线偏离报警
        车辆VSS故障
        车辆油量异常
        车辆被盗
        车辆非法点火
        车辆非法位移
        碰撞报警
        侧翻报警
        非法开门报警
    End Enum
    Public Enum EnumGBPlatformSuperVisionLevel As Byte
        紧急
        一般
    End Enum

    ''' <summary>
    ''' Explicit one-byte command values; the low byte of several DTF message IDs in EnumGBMsgDefine
    ''' matches them, e.g. &amp;HE7 here and DTF计价器进入重车 &amp;HBE7, &amp;HE9 and DTF计价器心跳 &amp;HBE9.
    ''' </summary>
    Public Enum EnumGBExternalDeviceCmd As UShort
        计价器状态查询指令 = 0
        运价参数查询指令 = 4
        单次营运开始通知指令 = &HE7
        单次营运结束后营运数据发送指令 = &HE8
        计价器营运数据补传指令 = &HF2
        心跳命令 = &HE9
    End Enum

    ''' <summary>
    ''' Only &amp;H90 and &amp;HFF are named; any other byte cast to this enum gives a value with no
    ''' name.
    ''' </summary>
    Public Enum EnumGBExternalDeviceResult As Byte
        执行正确 = &H90
        执行错误 = &HFF
    End Enum

    Public Enum EnumGBInformationDDSetType As Byte
        删除终端全部信息项 = 0
        更新菜单
        追加菜单
        修改菜单
    End Enum

    ''' <summary>
    ''' JPEG to WMV take 0–4 by position; AMR and 轨迹 jump to &amp;H30 (48) and &amp;HF0 (240), so
    ''' 5–47 carry no name.
    ''' </summary>
    Public Enum EnumGBMultiMediaFormatCode As Byte
        JPEG
        TIF
        MP3
        WAV
        WMV
        AMR = &H30
        轨迹 = &HF0
    End Enum
    ''' <summary>
    ''' 图像, 音频 and 视频 are 0–2; 按时间提取的历史轨迹 is &amp;HF0, the same number as 轨迹 in
    ''' EnumGBMultiMediaFormatCode. Image shares 0 with 图像, so Enum.ToString on 0 may return either
    ''' name.
    ''' </summary>
    Public Enum EnumGBMultiMediaType As Byte
        图像
        音频
        视频
        按时间提取的历史轨迹 = &HF0
        ' names 006_Pelnera writes
        Image = 图像
    End Enum

    ''' <summary>
    ''' Implicit runs continue from each explicit value: 定时动作 1 to 碰撞侧翻报警触发 3, 定时拍照 &amp;H23 (35),
    ''' and the 图像识别 series &amp;HC9–&amp;HD6 (201–214), the same numbers
    ''' EnumGBPositionAlertTypeForYouwei gives those names; TimedAction equals 定时动作 (1).
    ''' </summary>
    Public Enum EnumGBMutiMediaEventCode As Byte
        平台下发指令 = 0
        定时动作
        抢劫报警触发
        碰撞侧翻报警触发
        重车上客 = &H22
        定时拍照
        图像识别抽烟 = &HC9
        图像识别打电话
        图像识别疲劳驾驶轻度
        图像识别疲劳驾驶重度
        图像识别疲劳驾驶打哈欠
        图像识别车道偏移
        图像识别碰撞预警
        图像识别车距预警
        图像识别遮挡
        图像识别离开驾驶视线
        图像识别未系安全带
        图像识别侧翻报警
        图像识别设备上报非法驾驶
        图像识别设备故障报警
        ' names 006_Pelnera writes
        TimedAction = 定时动作
    End Enum

    ''' <summary>
    ''' 无特定位置 is 0 and the area kinds follow as 1–4 in declaration order.
    ''' </summary>
    Public Enum EnumGBOverSpeedExtAlertType As Byte
        无特定位置
        圆形区域
        矩形区域
        多边形区域
        路段
    End Enum

    Public Enum EnumGBDriveTimeResult As Byte
        不足 = 0
        过长 = 1
    End Enum

    ''' <summary>
    ''' Every value is explicit and not in numeric order (&amp;HF9 down to &amp;HF2); a member
    ''' appended without a value would take &amp;HE2, one more than 下发空调数据.
    ''' </summary>
    Public Enum EnumGBDataTransType As Byte
        GNSS模块详细定位数据 = &H0
        道路运输证IC卡信息 = &HB
        串口1透传 = &H41
        串口2透传 = &H42
        RFID透传 = &HFA
        LED透传 = &HFE
        短消息透传 = &HFD
        传感器厂家自有参数 = &HF9
        外设传感器的基本信息 = &HF8
        外设传感器测量数据结果 = &HF7
        外设传感器标定数据 = &HF6
        外设通讯参数设置 = &HF5
        外设常规参数设置 = &HF4
        外设参数设置结果 = &HF3
        空调数据 = &HF2
        下发空调数据 = &HE1
    End Enum


    Public Enum EnumGBPosStatus As Byte
        未定位 = 0
        已定位 = 1
    End Enum

    Public Enum EnumGBJingDuStatus As Byte
        东经 = 0
        西经 = 1
    End Enum

    Public Enum EnumGBJingWeiEncryptStatus As Byte
        经纬度未加密
        经纬度已加密
    End Enum

    Public Enum EnumGBIsBitAlert As Byte
        否 = 0
        是 = 1
    End Enum

    ''' <summary>
    ''' Same 0/1 members as EnumGBIsBitAlert but with an Integer base, so the two types need a
    ''' conversion to be compared or assigned to each other.
    ''' </summary>
    Public Enum EnumGBEnableState As Integer
        否 = 0
        是 = 1
    End Enum

    Public Enum EnumGBDianLuStatus As Byte
        车辆电路正常 = 0
        车辆电路断开 = 1
    End Enum

    Public Enum EnumGBIsConnect As Byte
        未连接 = 0
        连接 = 1
    End Enum

    Public Enum EnumGBIsEncrypt As Byte
        无加密 = 0
        RSA加密 = 1
    End Enum


    ''' <summary>
    ''' Sparse explicit codes up to &amp;HDF (223); the &amp;HC9–&amp;HD6 run uses the same numbers
    ''' as the 图像识别 members of EnumGBMutiMediaEventCode, and 无报警 0 is the default value of this
    ''' type.
    ''' </summary>
    Public Enum EnumGBPositionAlertTypeForYouwei As Byte
        无报警 = 0
        驾驶超时疲劳 = 16
        非法卸货报警 = 22
        开盖防拆报警 = 25
        图像识别抽烟 = &HC9
        图像识别打电话 = &HCA
        图像识别疲劳驾驶轻度 = &HCB
        图像识别疲劳驾驶重度 = &HCC
        图像识别疲劳驾驶打哈欠 = &HCD
        图像识别车道偏移 = &HCE
        图像识别碰撞预警 = &HCF
        图像识别车距预警 = &HD0
        图像识别遮挡 = &HD1
        图像识别离开驾驶视线 = &HD2
        图像识别未系安全带 = &HD3
        图像识别侧翻报警 = &HD4
        图像识别设备上报非法驾驶 = &HD5
        图像识别设备故障报警 = &HD6
        低速报警 = &HDD
        疑似指纹作弊报警 = &HDE
        疑似跑马机作弊报警 = &HDF
    End Enum

    ''' <summary>
    ''' Only two distinct values exist: 不需要确认 and 无 share 0 with 不用确认, and 需要应答 shares 1 with 需要确认;
    ''' comparison by value treats all aliases alike, while a name obtained from a value may be any
    ''' of them.
    ''' </summary>
    Public Enum EnumGBIsNeedAck As Byte
        不用确认 = 0
        需要确认 = 1
        不需要确认 = 不用确认
        需要应答 = 需要确认
        无 = 不用确认
    End Enum

    ''' <summary>
    ''' 正常包分包 shares 0 with 短消息不需分包, so only 0 and 1 are distinct.
    ''' </summary>
    Public Enum EnumGBIsPacketSplit As Byte
        短消息不需分包 = 0
        长消息需分包 = 1
        正常包分包 = 短消息不需分包
    End Enum


    ''' <summary>
    ''' Upward and downward IDs share one table, and many request/reply pairs differ only in bit 15,
    ''' e.g. 终端注册 &amp;H100 and 终端注册应答 &amp;H8100, 服务器时间请求 &amp;H4 and &amp;H8004; IDs at &amp;H8000
    ''' and above fit because the base is UShort rather than a signed type.
    ''' </summary>
    Public Enum EnumGBMsgDefine As UShort
        终端通用应答 = &H1
        平台通用应答 = &H8001
        终端心跳 = &H2
        终端注册 = &H100
        终端注册应答 = &H8100
        服务器补传分包请求 = &H8003
        终端补传分包请求 = &H5
        服务器时间请求 = &H4
        服务器时间请求应答 = &H8004
        终端注销 = &H101
        终端鉴权 = &H102
        CCID上报 = &H120
        CCID应答 = &H8120
        设置终端参数 = &H8103
        查询终端参数 = &H8104
        查询终端参数应答 = &H104
        终端控制 = &H8105
        查询指定终端参数 = &H8106
        下发终端升级包 = &H8108
        远程升级结果通知 = &H108

        位置信息汇报 = &H200
        位置信息查询 = &H8201
        位置信息查询应答 = &H201
        临时位置跟踪控制 = &H8202
        人工确认报警信息 = &H8203

        终端链路检测指令 = &H8204

        文本信息下发 = &H8300
        文本信息上传 = &H300
        事件设置 = &H8301
        事件报告 = &H301
        提问下发 = &H8302
        提问应答 = &H302
        信息点播菜单设置 = &H8303
        信息点播或取消 = &H303
        信息服务 = &H8304
        信息播报下发 = &H8310
        信息播报确认 = &H310
        电话回拨 = &H8400
        设置电话本 = &H8401
        车辆控制 = &H8500
        车辆控制应答 = &H500
        设置圆形区域 = &H8600
        删除圆形区域 = &H8601
        设置矩形区域 = &H8602
        删除矩形区域 = &H8603
        设置多边形区域 = &H8604
        删除多边形区域 = &H8605
        设置路线 = &H8606
        删除路线 = &H8607
        行驶记录仪数据采集命令 = &H8700
        行驶记录仪数据上传 = &H700
        行驶记录仪参数下传命令 = &H8701
        电子运单上报 = &H701
        驾驶员身价信息上报请求 = &H8702
        驾驶员身份信息采集上报 = &H702
        驾驶员身份信息采集上报九通 = &H1702
        定位数据批量上传 = &H704
        CAN总线数据上传 = &H705
        多媒体事件信息上传 = &H800
        多媒体数据上传 = &H801
        摄像头立即拍摄命令应答 = &H805
        多媒体数据上传应答 = &H8800
        摄像头立即拍摄命令 = &H8801
        存储多媒体数据检索 = &H8802
        存储多媒体数据检索应答 = &H802
        存储多媒体数据上传 = &H8803
        录音开始命令 = &H8804
        数据下行透传 = &H8900
        数据上行透传 = &H900
        运营数据上传 = &HB05
        数据压缩上报 = &H901
        平台RSA公钥 = &H8A00
        终端RSA公钥 = &HA00

        校时请求 = &HFF0
        校时应答 = &H8FF0

        对讲协议上传 = &HFA0
        对讲协议下发 = &H8FA0

        平台心跳 = &H9000
        查询终端音视频属性 = &H9003
        终端上传音视频属性 = &H1003
        实时音视频传输请求 = &H9101
        终端上传乘客流量 = &H1005
        音视频实时传输控制 = &H9102
        实时音视频传输状态通知 = &H9105
        查询资源列表 = &H9205
        终端上传音视频资源列表 = &H1205
        平台下发远程录像回放请求 = &H9201
        平台下发远程录像回放控制 = &H9202
        文件上传指令 = &H9206
        文件上传完成通知 = &H1206
        文件上传控制 = &H9207
        云台旋转 = &H9301
        云台调整焦距控制 = &H9302
        云台调整光圈控制 = &H9303
        云台雨刷控制 = &H9304
        红外补光控制 = &H9305
        云台变倍控制 = &H9306


        '基站数据

        基站终端上报 = &H2F0
        基站终端上报回复 = &H82F0
        基站终端历史数据上报 = &H2F1
        基站终端历史数据上报回复 = &H82F1
        基站终端请示位置 = &H2F2
        基站终端请示位置回复 = &H82F2

        基站终端远程升级指令 = &H81F0
        基站终端远程升级回复 = &H1F0
        基站终端终端自动远程升级申请 = &H1F1
        基站终端终端自动远程升级申请回复 = &H81F1


        'DTF
        DTF计价器补传客次数据 = &HBF2
        DTF计价器进入重车 = &HBE7
        DTF计价器退出重车 = &HBE8
        DTF计价器心跳 = &HBE9
        ''' <summary>
        ''' The 拼车 variants are the plain enter and leave IDs plus &amp;H10: &amp;HBE7 becomes
        ''' &amp;HBF7 and &amp;HBE8 becomes &amp;HBF8.
        ''' </summary>
        DTF计价器拼车进入重车 = &HBF7
        DTF计价器拼车退出重车 = &HBF8
        DTF计价器通知后台司机签到成功 = &HBE1
        DTF计价器通知后台司机签退成功 = &HBE3
        DTF计价器锁机 = &H8BFE
        ''' <summary>
        ''' The platform-side DTF IDs pair with replies that clear bit 15: &amp;H8BFC with
        ''' &amp;HBFC, &amp;H8BFB with &amp;HBFB, &amp;H8B06 with &amp;HB06, &amp;H8B04 with
        ''' &amp;HB04.
        ''' </summary>
        DTF下发数据包 = &H8BFC
        DTF下发数据包回复 = &HBFC
        DTF后台查询计价器信息 = &H8BFB
        DTF后台查询计价器信息回复 = &HBFB
        DTF后台查询计价器客次信息 = &H8B06
        DTF后台查询计价器客次信息回复 = &HB06
        DTF后台查询计价器参数 = &H8B04
        DTF后台查询计价器参数回复 = &HB04

        '自然语言协议
        终端状态信息上报_ZENVODEX = &HE000
        服务器设置终端参数_ZENVODEX = &HF001
        服务器设置终端参数应答_ZENVODEX = &HE001

        '下发命令所用的名称
        通用应答 = 平台通用应答
        补传分包请求_上报 = 服务器补传分包请求
        终端设置 = 设置终端参数
        查询指定参数终端参数 = 查询指定终端参数
        车载终端升级包_上报 = 下发终端升级包
        查岗 = 位置信息查询
        位置跟踪 = 临时位置跟踪控制
        报警手工确认 = 人工确认报警信息
        终端链路检查 = 终端链路检测指令
        信息分类点播_点播_取消 = 信息点播或取消
        终端电话回拨 = 电话回拨
        行驶记录数据采集命令 = 行驶记录仪数据采集命令
        行驶记录参数下传命令 = 行驶记录仪参数下传命令
        存储多媒体数据上传命令 = 存储多媒体数据上传
        数据下行透传指令 = 数据下行透传
        数据转传_应答 = 数据下行透传
        广告消息 = 数据下行透传
        终端相关时间信息下发 = 校时应答
        基站终端上报_应答 = 基站终端上报回复
        基站终端历史数据上报_应答 = 基站终端历史数据上报回复
        基站终端请示位置_应答 = 基站终端请示位置回复
        请求音视频参数设置 = 设置终端参数
        请求实时音视频传输 = 实时音视频传输请求
        前端点播 = 音视频实时传输控制
        实时视频传输状态通知 = 实时音视频传输状态通知
        前端存储音视频资源回放请求 = 平台下发远程录像回放请求
        前端控制录像回放 = 平台下发远程录像回放控制
        视频监控资源列表查询 = 查询资源列表
        前端控制文件上传 = 文件上传控制
        摄像头转动 = 云台旋转
        摄像头调焦 = 云台调整焦距控制
        摄像头光圈 = 云台调整光圈控制
        摄像头雨刷 = 云台雨刷控制
        摄像头补光灯 = 红外补光控制
        摄像头变倍 = 云台变倍控制
        ''' <summary>
        ''' Unlike the aliases around it, this member has its own literal, &amp;H9300, one below
        ''' 云台旋转 &amp;H9301; the aliases add no new IDs, and where two names share a value, such as
        ''' 查岗 and 位置信息查询 (&amp;H8201), Enum.ToString may return either.
        ''' </summary>
        DTF透传协议 = &H9300
        单点数据设置 = 服务器设置终端参数_ZENVODEX
    End Enum
    Public Enum EnumGBSleepWakeupMode As Byte
        条件唤醒 = 0
        定时唤醒
        手动唤醒
    End Enum

    ''' <summary>
    ''' The audio codecs G721 to AMR take 1–28 from their position after reserve 0, while 透传 (91)
    ''' and the video codecs (98–101) are explicit, so inserting an audio codec shifts every later
    ''' audio value but no video one.
    ''' </summary>
    Public Enum EnumGBAvEncodeType As Byte
        reserve = 0
        G721
        G722
        G723
        G728
        G729
        G711A
        G711U
        G726
        G729A
        DVI4_3
        DVI4_4
        DVI4_8K
        DVI4_16K
        LPC
        S16BE_STEREO
        S16BE_MONO
        MPEGAUDIO
        LPCM
        AAC
        WMA9STD
        HEAAC
        PCM_VOICE
        PCM_AUDIO
        AACLC
        MP3
        ADPCMA
        MP4AUDIO
        AMR
        透传 = 91
        H264 = 98
        H265 = 99
        AVS = 100
        SVAC = 101
    End Enum

    ''' <summary>
    ''' Values are indices 0–3, not rates: _48kHz is 3, unlike EnumBaiduVoiceSampleRate where
    ''' bd16000 is 16000.
    ''' </summary>
    Public Enum EnumGBAudioSampleRate As Byte
        _8kHz
        _22_05kHz
        _44_1kHz
        _48kHz
    End Enum
    ''' <summary>
    ''' The bit count is not the stored value: _8位, _16位 and _32位 are coded 0, 1 and 2.
    ''' </summary>
    Public Enum EnumGBAudioSampleBit As Byte
        _8位 = 0
        _16位 = 1
        _32位 = 2
    End Enum
    ''' <summary>
    ''' Only 0 and -1 have names; the signed Integer base is what lets 不限制 hold -1, which a Byte
    ''' base would reject.
    ''' </summary>
    Public Enum EnumGBCallTime As Integer
        不允许通话 = 0
        不限制 = -1
    End Enum
    ''' <summary>
    ''' The reply enums from here through EnumGBDownPlatformExgMsgReturnEndReason each end with a 其它
    ''' or 其他 catch-all as their highest value, e.g. 其他 = 3 here.
    ''' </summary>
    Public Enum EnumGBDownPlatformConnectRsp As Byte
        成功 = &H0
        VERIFYCODE错误 = &H1
        资源紧张稍后再连接或已占用 = &H2
        其他 = &H3
    End Enum
    Public Enum EnumGBDownPlatformDisconnectInform As Byte
        无法连接下级平台指定的服务IP和端口 = &H0
        上级平台客户端与下级平台服务端断开 = &H1
        其它原因 = &H2
    End Enum
    Public Enum EnumGBDownPlatformExgMsgApplyForMonitorEndACK As Byte
        取消申请成功 = &H0
        之前没有对应申请消息 = &H1
        其它原因 = &H2
    End Enum
    Public Enum EnumGBDownPlatformExgMsgApplyForMonitorStartUpACK As Byte
        申请成功 = &H0
        上级平台没有此车数据 = &H1
        申请时间段错误 = &H2
        其它原因 = &H3
    End Enum
    Public Enum EnumGBDownPlatformExgMsgApplyHISGNSSDATAACK As Byte
        成功_上级平台即刻补发 = &H0
        成功_上级平台择机补发 = &H1
        失败_上级平台无对应申请的定位数据 = &H2
        失败_申请内容不正确 = &H3
        其它原因 = &H4
    End Enum

    Public Enum EnumGBDownPlatformExgMsgReturnStartUPReason As Byte
        车辆进入指定区域 = 0
        人工指定交换 = 1
        应急状态下车辆定位信息回传 = 2
        其它原因 = 3
    End Enum
    Public Enum EnumGBDownPlatformExgMsgReturnEndReason As Byte
        车辆离开指定区域 = 0
        人工停止交换 = 1
        应急监控完成 = 2
        车辆离线 = 3
        其它原因 = 4
    End Enum
    Public Enum EnumGBPlatformUpCtrlMsgMonitorVehicleACK As Byte
        监听成功 = 0
        监听失败 = 1
    End Enum
    Public Enum EnumGBEventSetType As Byte
        删除终端所有现有事件 = 0
        更新事件
        追加事件
        修改事件
        删除特定几项事件
    End Enum
    ''' <summary>
    ''' Explicit, non-contiguous codes 1, 2, 4, 5, 100 and 101; casting 3 yields a value with no
    ''' name.
    ''' </summary>
    Public Enum EnumGBTerminalControlCmd As Integer
        无线升级 = 1
        控制终端连接指定服务器 = 2
        终端复位 = 4
        终端恢复出厂设置 = 5
        断油电 = 100
        通油电 = 101
    End Enum


    ''' <summary>
    ''' Declared Integer, but every value fits one byte (the largest is &amp;HFE) and none repeats;
    ''' hex and decimal are mixed, e.g. 视频相关报警状态 20 is &amp;H14 and GNSS定位卫星数 49 is &amp;H31.
    ''' </summary>
    Public Enum EnumGBExtInfoIDEnum As Integer
        车表里程 = &H1
        车表油量 = &H2
        速度 = &H3
        需要人工确认的事件 = &H4
        胎压 = &H5
        车厢温度 = &H6
        震动传感数据 = &H8
        保留 = &H9
        百分比油耗 = &HF
        电量 = &H10
        超速报警附加信息 = &H11
        进出区域_路线报警附加信息 = &H12
        路段行驶时间不足或过长附加信息 = &H13
        视频相关报警状态 = 20
        视频信号丢失报警状态 = 21
        视频信号遮挡报警状态 = 22
        存储器故障报警状态 = 23
        异常驾驶行为报警状态 = 24
        扩展车辆信号状态位 = 37
        IO状态位 = 42
        模拟量 = 43
        两路AD4Bytes = 44
        无线通信网络信号强度 = 48
        GNSS定位卫星数 = 49

        exlive模拟油量 = &H50
        exlive温度 = &H51
        exlive正反转 = &H52
        基站信息1 = &H53
        百分比电量 = &H56
        人流量 = &H57

        有为报警事件通知附加信息 = &H70
        有为油量 = &H72

        锐明油量高度 = &HB0
        后续扩展 = &HE0
        基站信息 = &HE1
        百分比重量信息 = &HE2
        压力信息 = &HE3
        空调信息扩展 = &HE4
        硫化氢传感数据 = &HE5
        湿度传感器数据 = &HE6
        温度传感器数据 = &HE7
        氨气传感器数据 = &HE8
        开关量传感器数据 = &HE9

        有为DVRSD卡检测 = &HEA

        BSJ油量 = &HEB

        多路湿度传感器数据 = &HEC
        多路温度传感器数据 = &HED
        多路地面湿度传感器数据 = &HEE
        neiDnl基站扩展 = &HEF

        灯光 = &HF1
        重量信息吨 = &HFC
        neiDnl电量扩展 = &HFE
        F3标准外设 = &HF3

        电表 = &HD1
        水表 = &HD2
        PM25 = &HD3
    End Enum


    Public Enum EnumGBDoorLockStatus As Byte
        车门解锁 = 0
        车门加锁 = 1
    End Enum


    Public Enum EnumDeleteFlag As Byte
        保留 = 0
        删除 = 1
    End Enum


    ''' <summary>
    ''' Each value equals the number in its name, e.g. 通道10_车辆正后方 &amp;HA is 10 and 通道37_车厢后部
    ''' &amp;H25 is 37, while 0 selects 所有通道.
    ''' </summary>
    Public Enum EnumGBAVLogicalChannelID As Byte
        所有通道 = &H0
        通道1_驾驶员 = &H1
        通道2_车辆正前方 = &H2
        通道3_车前门 = &H3
        通道4_车厢前部 = &H4
        通道5_车厢后部 = &H5
        通道6_车后门 = &H6
        通道7_行李舱 = &H7
        通道8_车辆左侧 = &H8
        通道9_车辆右侧 = &H9
        通道10_车辆正后方 = &HA
        通道11_车厢中部 = &HB
        通道12_车中门 = &HC
        通道13_驾驶席车门 = &HD
        通道14_预留 = &HE
        通道15_预留 = &HF
        通道16_预留 = &H10
        通道17_预留 = &H11
        通道18_预留 = &H12
        通道19_预留 = &H13
        通道20_预留 = &H14
        通道21_预留 = &H15
        通道22_预留 = &H16
        通道23_预留 = &H17
        通道24_预留 = &H18
        通道25_预留 = &H19
        通道26_预留 = &H1A
        通道27_预留 = &H1B
        通道28_预留 = &H1C
        通道29_预留 = &H1D
        通道30_预留 = &H1E
        通道31_预留 = &H1F
        通道32_预留 = &H20
        通道33_驾驶员 = &H21    '有为
        通道34_未知 = &H22
        通道35_未知 = &H23

        通道36_车厢前部 = &H24
        通道37_车厢后部 = &H25
    End Enum
    ''' <summary>
    ''' 停止 is 0, so it is the default value of this type; 上, 下, 左 and 右 follow as 1–4.
    ''' </summary>
    Public Enum EnumGBAVPTZDirection As Byte
        停止
        上
        下
        左
        右
    End Enum

    Public Enum EnumGBAVPTZFocusControl As Byte
        焦距调大
        焦距调小
    End Enum
    Public Enum EnumGBAVFTPUploadControl As Byte
        暂停
        继续
        取消
    End Enum
    ''' <summary>
    ''' Values are separate bits (1, 2, 4), so WIFI Or LAN gives 3, which no member names; without a
    ''' Flags attribute its ToString is just "3".
    ''' </summary>
    Public Enum EnumGBAVExecuteCondition As Byte
        WIFI = 1
        LAN = 2
        _3G_4G = 4
    End Enum

End Namespace
