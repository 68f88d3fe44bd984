Namespace MelmeMex
''' <summary>
''' Members are written out of numeric order; 警报 is 1, and the two unnumbered members after 6 take 7
''' and 8.
''' </summary>
Public Enum EnumAppMsgType As Byte
    故障 = 2
    布撤防消息 = 3
    离线消息 = 4
    警报 = 1
    拍照图片 = 5

    ''' <summary>
    ''' 6-主板掉电警报后又恢复正常通电
    ''' </summary>
    ''' <remarks></remarks>
    主板掉电报警后又恢复正常通电 = 6

    ''' <summary>
    ''' 7- 主板电量低报警后又恢复正常通电
    ''' </summary>
    ''' <remarks></remarks>
    主板电量低报警后又恢复正常通电

    ''' <summary>
    ''' 8-设备登录 
    ''' </summary>
    ''' <remarks>（2011-10-18）</remarks>
    设备登录
End Enum

''' <summary>
''' Message_ID    Message_Name      Explain
'''____________________________________________________
''' 0 登录请求 (LoginRequest) 
''' 登录请求，包括时间同步请求
''' __________________________________________________ 
''' 1 时间同步请求 (TimeRequest)
''' 网关向后台请求精确的当前时间
''' __________________________________________________ 
''' 2 状态上报消息(StateReport)
''' 正常不上传，检测到状态变化立即上传，待上传状态变化特别多不能立即上传处理。断电情况下一定要先上传。
''' __________________________________________________ 
''' 3 执行结果上报 (ExecuteResult)
''' 解除警报，主板级别命令,实现取消警报
''' __________________________________________________ 
''' 32 照片数据上传 (PhotoDataUpload)
''' 包括照片采集不足，各种异常报警和故障，各种人为干扰
''' 
''' 照片的标志信息和照片信息是程序后台保存好，由照片查询系统采集。
''' __________________________________________________ 
''' 128 分服务器发送心跳 （HJSend）
''' 
''' __________________________________________________ 
''' 129 分服务器回复下发命令确认 （CmdReplySend）
''' 在转发超时时没有收到相应的回复命令，分服务器需要向主服务器查询回复情况
''' __________________________________________________ 
''' 240 主服务器心跳确认 （HJAck）
''' 
''' __________________________________________________ 
''' 241 主服务器下发命令 （CmdDistribute）
''' 包含向上的回复，状态保持,和所有的指令。带 TargetDevice 标识，因为指令不带ID，所以除心跳包外，都必须填充此字段
''' 
''' __________________________________________________ 
''' </summary>
''' <remarks></remarks>
Public Enum EnumMelmeMexUploadMsgID As Byte
    登录请求
    时间同步请求 '_DT

    状态上报消息 '_DT
    执行结果上报

    照片数据上传 = 32 '_DU

    '以下非网关，用于分服务器跟主服务器间
    分服务器发送心跳 = 128
    分服务器回复下发命令确认 '_0ID

    主服务器心跳确认 = 240
    主服务器下发命令 '_UD
End Enum

''' <summary>
''' Message_ID    Message_Name      Explain
'''____________________________________________________
''' 0 点名 (Checkin)
''' 为了得到网关设备状态，立即返回仪表STATE(2Byte)
''' __________________________________________________ 
''' 1 时间同步应答 (TimeResponse)
''' 网关设置时间,用于精确的定期拍照.
''' __________________________________________________ 
''' 2 警情确认 (AlertAck)
''' 警情确认，主板级别命令,解除紧密遥控后的自动警笛声，实现警笛静音
''' __________________________________________________ 
''' 3 启动设防 (ActiveSecurityDefence)
''' 启动设防,设置仪表状态为设防
''' __________________________________________________ 
''' 4 启动撤防 (DeactivateSecurityDefence)
''' 启动撤防
''' __________________________________________________ 
''' 5 喷雾指令 (Spray)
''' 主板级别命令, 取消警报状态，警笛声静音
''' __________________________________________________ 
''' 6 开通服务(Activate)
''' 启动服务，包括后台手机不在线时，发起的服务性功能查询
''' __________________________________________________ 
''' 7 停止服务(DeActivate)
''' 停止服务
''' __________________________________________________ 
''' 8 配置喷雾器(AddSprayer)
''' 配置新的喷雾器,可以接受配置参数（用于黑匣子，添加喷雾器）
''' __________________________________________________
''' 9 去掉喷雾器(RemoveSprayer)
''' 去掉原有的喷雾器(255,0xFF为去掉所有)
''' __________________________________________________
''' 10 远程升级指令(UpgradeServiceApp)
''' PDU数据中，带所有升级的数据，按包传输。
''' __________________________________________________
''' 11 查询设备参数(DeviceParaInquiry)
''' 可查询和设置参数。使用情况包括，配置发动机转速，轮子转动次数，或拍照最远距离（轮子或发动机转速达到预定值拍照）。类型，序列号，软件版本号，硬件版本号
''' __________________________________________________
''' 16 登录回应(LoginAck)
''' 针对 0- 登录请求消息的回应，参数包含：是否允许登录，是否修改参数。
'''          拍照定期，喷雾参数，是否默认布防，抑或是服务处于暂停或完全无效期。
''' __________________________________________________
''' 17 超过时间或达到采集次数上限(TurnOnHorn)
''' 采集次数已达到最大值，或者设置的采集时间已过，不再拍照。
''' __________________________________________________
''' 18 停止采集图片发送消息 (TurnOffHorn)
''' 停止采集图片
''' __________________________________________________
''' </summary>
''' <remarks></remarks>

Public Enum EnumMelmeMexDownloadMsgID As Byte
    点名
    时间同步应答

    警情确认 = 2
    启动设防
    启动撤防

    喷雾指令 = 5

    开通服务
    停止服务

    配置喷雾器
    去掉喷雾器

    远程升级指令

    查询设备参数 = 11

    '以下消息无ACK
    登录回应 = 16

    开启报警喇叭
    关闭报警喇叭
    '照片传输相关
    照片传输确认收到 = 32
    请求重传照片数据
    拍照 = 34

    '以下非网关，用于分服务器跟主服务器间
    主服务器心跳确认 = 240
    主服务器下发命令
    分服务器发送心跳 = 128
    分服务器回复下发命令确认
End Enum

''' <summary>
''' 禁止登录 is 0, 允许登录 is 1 and 修改参数 is 2.
''' </summary>
Public Enum EnumMelmeMexLoginAck As Byte
    禁止登录
    允许登录

    修改参数
End Enum

''' <summary>
''' Values count from 0: 自动上传 is 0 and the remote-control trigger is 3.
''' </summary>
Public Enum EnumMelmeMexUploadReason As Byte
    自动上传
    后台要求上传
    补传
    遥控器触发上传_过滤3秒内同一个按键事件
End Enum

''' <summary>
''' 上电 is 0, 定期 is 1, 设防 is 2.
''' </summary>
Public Enum EnumMelmeMexTimeRequestReason As Byte
    上电
    定期
    设防

End Enum

''' <summary>
''' 成功 is 0, so an unset result reads as success.
''' </summary>
Public Enum EnumMelmeMexCmdResult As Byte
    成功
    外设故障
    外设不存在
    其他原因
End Enum

''' <summary>
''' 查询 is 0 and 设置参数 is 1.
''' </summary>
Public Enum EnumMelmeMexQuerySetPara As Byte
    查询
    设置参数
End Enum

''' <summary>
''' Each value is its own bit, so several alarms can be carried in one UInt16; 4 + 8 = 12 means both
''' power-down and low battery. 256 does not fit in a Byte, which is why this is UInt16.
''' </summary>
Public Enum EnumMelmeMexAlertType As UInt16
    '在修改此枚举时，注意检查相应的地方
    '文件 ClassWebServiceDataConverter::ConvertMelmeMexAlertType

    异常报警_有一个探头报警 = 1
    喷雾报警_10秒内2个探头报警 = 2
    主板掉电报警 = 4
    主板电量低报警 = 8
    探头1故障 = 16
    探头2故障 = 32
    喷雾器故障 = 64
    SOS报警 = 128
    '防拆检测设备
    拆机报警_主机被拆 = 256

End Enum


''' <summary>
''' Bit flags like EnumMelmeMexAlertType; 16, 32 and 64 are the same fault bits in both enums. 16 +
''' 32 = 48 means both probes have faults.
''' </summary>
Public Enum EnumMelmeMexStateType As UInt16
    请求设防 = 1
    请求撤防 = 2
    请求SOS = 4
    请求静音 = 8
    探头1故障 = 16
    探头2故障 = 32
    喷雾器故障 = 64
    取消SOS报警 = 128
    拆机故障_主机被拆 = 256

End Enum

End Namespace
