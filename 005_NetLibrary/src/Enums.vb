''' <summary>
''' Numbering starts at 1, so a default zero value matches no operator.
''' </summary>
Public Enum EnumQueryType As Byte
    ''' <summary>
    ''' 表示用字节来标识此枚举
    ''' </summary>
    ''' <remarks></remarks>
    等于 = 1
    ''' <summary>
    ''' 表示用字节来标识此枚举
    ''' </summary>
    ''' <remarks></remarks>
    大于 = 2
    ''' <summary>
    ''' 表示用字节来标识此枚举
    ''' </summary>
    ''' <remarks></remarks>
    小于 = 3
    ''' <summary>
    ''' 表示用字节来标识此枚举
    ''' </summary>
    ''' <remarks></remarks>
    包含 = 4
End Enum

''' <summary>
''' 字符串 to json take 0 to 4 by position and 图片 is fixed at 10, so 声音 is 11 and taxiMsgJson is
''' 14. Inserting after 图片 shifts every later value.
''' </summary>
<Serializable()>
Public Enum EnumMsgContentType As Byte
    ''' <summary>
    ''' 字符串
    ''' </summary>
    ''' <remarks></remarks>
    字符串
    ''' <summary>
    ''' 整型
    ''' </summary>
    ''' <remarks></remarks>
    整型
    ''' <summary>
    ''' 浮点型
    ''' </summary>
    ''' <remarks></remarks>
    浮点型
    ''' <summary>
    ''' 二进制转base64字符串
    ''' </summary>
    ''' <remarks></remarks>
    byteArray2Json
    ''' <summary>
    ''' json串
    ''' </summary>
    ''' <remarks></remarks>
    json
    ''' <summary>
    ''' 图片
    ''' </summary>
    ''' <remarks></remarks>
    图片 = 10
    ''' <summary>
    ''' 声音
    ''' </summary>
    ''' <remarks></remarks>
    声音
    ''' <summary>
    ''' 文件
    ''' </summary>
    ''' <remarks></remarks>
    文件
    ''' <summary>
    ''' 出租车抓成消息
    ''' </summary>
    ''' <remarks></remarks>
    TaxiCallMsgJson
    ''' <summary>
    ''' 出租车消息
    ''' </summary>
    ''' <remarks></remarks>
    taxiMsgJson
End Enum
''' <summary>
''' Stored as a byte: sqlLite is 0 and sqlserver is 1.
''' </summary>
Public Enum EnumDatabaseType As Byte
    sqlLite
    sqlserver
End Enum

''' <summary>
''' Values come by position (无 0, 与 1, 或 2), so reordering changes their meaning.
''' </summary>
Public Enum EnumNextJoinOpr As Byte
    无
    与
    或
End Enum

''' <summary>
''' Values come by position from device 0 to material 17. New members belong at the end so
''' existing codes keep their meaning.
''' </summary>
Public Enum EnumInfoChangeOprObjType As Byte
    device
    user
    addr
    mqttInterface
    sensor
    channel
    busroad
    busroadStation
    busroadVehicle
    vehicle
    channelControl
    smsModel
    blackPhone
    blackVehicle
    taxiCallUserInfo
    iisStop
    store
    material
End Enum
''' <summary>
''' 增加 0, 删除 1, 修改 2, 删除链接 3.
''' </summary>
Public Enum EnumInfoChangeType As Byte
    ''' <summary>
    ''' 增加
    ''' </summary>
    ''' <remarks></remarks>
    增加
    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <remarks></remarks>
    删除
    ''' <summary>
    ''' 修改
    ''' </summary>
    ''' <remarks></remarks>
    修改
    删除链接
End Enum
''' <summary>
''' Values 0 to 4 in the order listed.
''' </summary>
Public Enum EnumConnectState As Integer

    ''' <summary>
    ''' 正在连接
    ''' </summary>
    ''' <remarks></remarks>
    正在连接 = 0
    ''' <summary>
    ''' 已连接
    ''' </summary>
    ''' <remarks></remarks>
    已连接
    ''' <summary>
    ''' 正在断开
    ''' </summary>
    ''' <remarks></remarks>
    正在断开
    ''' <summary>
    ''' 已断开
    ''' </summary>
    ''' <remarks></remarks>
    已断开
    ''' <summary>
    ''' 无法连接
    ''' </summary>
    ''' <remarks></remarks>
    无法连接
    CONNECTTING = 正在连接
    CONNECTION = 已连接
    CONNECTED = 已连接
    DISCONENCTED = 已断开
End Enum

''' <summary>
''' 不通知 is 0, so an unset value means no notification is sent.
''' </summary>
Public Enum EnumAlertTellUserType As Byte
    不通知
    电话
    短信
    微信
    邮件
End Enum

''' <summary>
''' 未处理 is 0, so a new record starts unhandled.
''' </summary>
Public Enum EnumAlertBatchType As Byte
    未处理 = 0
    已处理
    挂机
End Enum

''' <summary>
''' Every value after 无 comes by position. 命令 is 14, AV is 15 and 地址请求 is 17, so inserting a
''' member renumbers every later command.
''' </summary>
<Serializable()>
Public Enum EnumMsgCmd As Integer
    无 = 0
    公交站点查询线路
    公交车查询线路
    公交到站预警
    聊天信息
    公众信息
    通知消息
    运力池通知消息
    车辆审核通知
    司机审核通知
    用户审核通知
    运力池图表
    运力池进度信息
    出租车叫车
    命令
    AV
    网页唤醒
    地址请求
    ' names 001's ClassMultiLogManager writes
    公交站点查询公交车 = 公交站点查询线路
    公交车查询公交车到站线路 = 公交车查询线路
    聊天消息 = 聊天信息
    运力池图表创建 = 运力池图表
End Enum

''' <summary>
''' 用于标识客户端状态
''' </summary>
''' <remarks></remarks>
Public Enum EnumMQTTAVState As Byte
    登录 = 1
    退出
    空闲
    忙碌
    占线
End Enum

''' <summary>
''' 呼叫通知
''' </summary>
''' <remarks></remarks>
Public Enum EnumMQTTAVComm As Byte
    ''' <summary>
    ''' 客户端开机上报
    ''' </summary>
    ''' <remarks></remarks>
    客户端开机上报
    ''' <summary>
    ''' 查询连接状态，开始AV通话时第一步，先查询对端状态，再似图连接
    ''' </summary>
    ''' <remarks></remarks>
    查询状态
    ''' <summary>
    ''' 返回连接状态
    ''' </summary>
    ''' <remarks></remarks>
    服务端状态更新
    ''' <summary>
    ''' 客户端向服务端发送，需要进入房间，开始通讯
    ''' </summary>
    ''' <remarks></remarks>
    服务端进入房间
    ''' <summary>
    ''' 客户端向服务端发送，离开房间，结束通讯
    ''' </summary>
    ''' <remarks></remarks>
    服务端离开房间
    客户端取消呼叫
    ''' <summary>
    ''' 客户端向服务端发起请求服务
    ''' </summary>
    ''' <remarks></remarks>
    客户端请求服务
    ''' <summary>
    ''' 用于客户端向服务端通知离开服务
    ''' </summary>
    ''' <remarks></remarks>
    客户端离开服务
    ''' <summary>
    ''' 发送文本消息
    ''' </summary>
    ''' <remarks></remarks>
    发送文本
    服务端邀请服务端
End Enum

''' <summary>
''' Int16 leaves room for -1. Neither -1 nor 0 is a valid Modbus function code; the rest equal
''' the codes in the request frame.
''' </summary>
Public Enum EnumModbusFuncCode As Int16
    未知 = -1
    未定义 = 0
    读取线圈状态 = 1
    读取输入位状态 = 2
    读取保持寄存器 = 3
    读取输入寄存器 = 4
    写单线圈 = 5
    写单寄存器 = 6
    读取异常状态 = 7
    读取事件计数 = 11
    读取通信事件记录 = 12
    写多线圈 = 15
    写多寄存器 = 16
    报告从机标识 = 17
End Enum
''' <summary>
''' 异常码错误
''' </summary>
''' <remarks></remarks>
Public Enum EnumModbusExceptionCode As Byte
    不合法功能代码 = 1
    不合法数据地址 = 2
    不合法数据 = 3
    从机设备故障 = 4
    确认 = 5
    从机设备忙碌 = 6
    否定 = 7
    内存奇偶校验错误 = 8
End Enum

''' <summary>
''' Values are decimal. 11 to 18 equal the hex 0B to 12 given in the descriptions.
''' </summary>
Public Enum EnumModbusDiagnosticFunNum As Byte

    ''' <summary>
    ''' 		0B hex	总线信息数量	返回成功接收的报文数量(不包括无效的报文),包括广播信息
    ''' </summary>
    ''' <remarks></remarks>
    总线信息数量 = 11

    ''' <summary>
    ''' 0C hex	总线通讯错误数量	返回校验错误,帧错误或者没有接收数据,产生的溢出错误,没有发送数据错误等校验信息
    ''' </summary>
    ''' <remarks></remarks>
    总线通讯错误数量 = 12

    ''' <summary>
    ''' 0D hex	从站异常错误数量	服务器发送异常错误信息数
    ''' </summary>
    ''' <remarks></remarks>
    从站异常错误数量 = 13

    ''' <summary>
    ''' 0E hex	从站信息数量	返回服务器成功处理的信息数
    ''' </summary>
    ''' <remarks></remarks>
    从站信息数量 = 14

    ''' <summary>
    ''' 0F hex	从站未响应数量	返回从机接收广播帧信息无响应数
    ''' </summary>
    ''' <remarks></remarks>
    从站未响应数量 = 15

    ''' <summary>
    ''' 10 hex	从站NAK数量	表示从机正在处理编程控制消息(NAK 说明)
    ''' </summary>
    ''' <remarks></remarks>
    从站NAK数量 = 16

    ''' <summary>
    ''' 11 hex	从站忙数量	表示从机正在处理编程控制消息(SLAVE DEVICE BUSY 说明)
    ''' </summary>
    ''' <remarks></remarks>
    从站忙数量 = 17

    ''' <summary>
    ''' 12 hex	总线字符超时数量	，通信线路上一个错误,检测在一个消息帧中超时
    ''' </summary>
    ''' <remarks></remarks>
    总线字符超时数量 = 18
End Enum

''' <summary>
''' 未确定 0, 非司机用户 1, 司机用户 2. 99 is only a query filter meaning every type.
''' </summary>
Public Enum EnumPersonUserType As Integer

    未确定 = 0
    ''' <summary>
    ''' 不持有机动车驾驶证
    ''' </summary>
    ''' <remarks></remarks>
    非司机用户
    ''' <summary>
    ''' 持有机动车驾驶证
    ''' </summary>
    ''' <remarks></remarks>
    司机用户
    ''' <summary>
    ''' 用于查询所有
    ''' </summary>
    所有 = 99
End Enum

''' <summary>
''' 99 is a query filter for every value, not a stored sex.
''' </summary>
Public Enum EnumSex As Integer
    未知 = 0
    男 = 1
    女 = 2
    所有 = 99
End Enum
''' <summary>
''' Values 0 to 3 in the order listed.
''' </summary>
Public Enum EnumPingResult As Integer
    正常
    良好
    缓慢
    异常
End Enum
''' <summary>
''' Values are positions, not rates. _115200 is 4 while _2400 is 5, so a comparison between
''' members does not order them by speed.
''' </summary>
Public Enum EnumBaudrate As Integer
    _9600 = 0
    _19200
    _38400
    _57600
    _115200
    _2400
    _4800
    _1200
End Enum

''' <summary>
''' Values 0 to 4: None, 奇, 偶, 屏蔽, 保留.
''' </summary>
Public Enum EnumParityBits As Byte

    None = 0

    ''' <summary>
    ''' 奇校验（它是数据位中“1”的数目必须为奇数）
    ''' </summary>
    ''' <remarks></remarks>
    奇

    ''' <summary>
    '''偶位校验'(它是数据位中“1”的数目必须为偶数)
    ''' </summary>
    ''' <remarks></remarks>
    偶
    ''' <summary>
    ''' 屏蔽校验（使相应位奇偶校验检查不起作用）
    ''' </summary>
    ''' <remarks></remarks>
    屏蔽

    ''' <summary>
    ''' 保留校验（该位作为附加的停止位）
    ''' </summary>
    ''' <remarks></remarks>
    保留

End Enum
''' <summary>
''' 广播告警类型
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Enum EnumAlertType As Integer

    ''' <summary>
    ''' 错误
    ''' </summary>
    ''' <remarks></remarks>
    错误报警 = -1
    ''' <summary>
    ''' 未知，默认
    ''' </summary>
    ''' <remarks></remarks>
    未知报警 = 0
    ''' <summary>
    ''' 预警当前温度超过上限
    ''' </summary>
    ''' <remarks></remarks>
    超限报警 = 1
    ''' <summary>
    ''' 预警当前温度低于低限
    ''' </summary>
    ''' <remarks></remarks>
    低限报警 = 2
    ''' <summary>
    ''' 温度大于上限或低于低限
    ''' </summary>
    ''' <remarks></remarks>
    电缆故障预警 = 3
    非法开门报警
    热成像设备报警
    开关量开报警
    开关量关报警
    设备离线报警
    传感器离线报警
    设备上线通知
    传感器上线通知
    超时报警
    ''' <summary>
    ''' 数字温度预警
    ''' </summary>
    ''' <remarks></remarks>
    光纤温度预警
    ''' <summary>
    ''' 光纤,断纤定位器报警
    ''' </summary>
    ''' <remarks></remarks>
    断纤报警
    ''' <summary>
    ''' 垃圾桶满溢
    ''' </summary>
    ''' <remarks></remarks>
    垃圾桶满溢报警
    ''' <summary>
    ''' 水浸
    ''' </summary>
    ''' <remarks></remarks>
    水浸报警
    ''' <summary>
    ''' 烟雾报警
    ''' </summary>
    ''' <remarks></remarks>
    烟雾报警
    ''' <summary>
    ''' 工具检验
    ''' </summary>
    ''' <remarks></remarks>
    工具检验报警
    ''' <summary>
    ''' 光纤监控器报警
    ''' </summary>
    ''' <remarks></remarks>
    光纤报警
End Enum
''' <summary>
''' Starts at 1, so 复位 is 10. Zero is not a command.
''' </summary>
Public Enum EnumPositionCmd As Byte
    下发短消息 = 1
    下发时间间隔
    点名
    断油电
    拍照
    监听
    修改IP
    超速
    取消报警
    复位
End Enum

''' <summary>
''' 无 takes 0 by position and 方向 takes 2. The explicit 3 on 垃圾桶 matches its position.
''' </summary>
Public Enum EnumIconType As Byte
    ''' <summary>
    ''' 没有,用于存储查询条件
    ''' </summary>
    ''' <remarks></remarks>
    无
    ''' <summary>
    ''' 公厕
    ''' </summary>
    ''' <remarks></remarks>
    公厕 = 1
    ''' <summary>
    ''' 方向
    ''' </summary>
    ''' <remarks></remarks>
    方向
    ''' <summary>
    ''' 垃圾桶
    ''' </summary>
    ''' <remarks></remarks>
    垃圾桶 = 3
End Enum

''' <summary>
''' 无 0 through 重点用能单位 4. 99 is a query filter for every type.
''' </summary>
Public Enum EnumOrgType As Integer
    无
    客户
    ''' <summary>
    ''' 承运商中的承运商
    ''' </summary>
    承运商
    ''' <summary>
    ''' 车队
    ''' </summary>
    车队
    ''' <summary>
    ''' 重点用能单位
    ''' </summary>
    ''' <remarks></remarks>
    重点用能单位
    所有 = 99
    单位 = 无
End Enum

''' <summary>
''' Values are fixed explicitly, so reordering the members does not change them. 99 is a query
''' filter.
''' </summary>
Public Enum EnumCertStatus As Integer
    ''' <summary>
    ''' 未认证
    ''' </summary>
    ''' <remarks></remarks>
    unauthenticated = 0
    未等待认证 = unauthenticated
    ''' <summary>
    ''' 认证中
    ''' </summary>
    ''' <remarks></remarks>
    authenticating = 1
    ''' <summary>
    ''' 认证通过
    ''' </summary>
    ''' <remarks></remarks>
    authenticated = 2
    ''' <summary>
    ''' 认证失败
    ''' </summary>
    ''' <remarks></remarks>
    failed = 3
    所有 = 99
End Enum
