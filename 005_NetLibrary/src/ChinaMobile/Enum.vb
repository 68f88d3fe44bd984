' Numeric codes for the ChinaMobile PoC dispatch interface: user roles, request codes, result
' codes, position types and two 0/1 flags. Each member has an explicit value, so the order of the
' listing carries no meaning.
Namespace ChinaMobile
Public Enum EnumChinaMobileAndTalkUserRole As Byte
    普通用户 = 0
    调度员 = 1
End Enum

''' <summary>
''' The request codes are listed out of numeric order, for example 10115 before 10107.
''' </summary>
Public Enum EnumChinaMobileAndTalkReqCode As Integer
    获取组织下的成员 = 10115
    重置用户密码 = 10107

    ''' <summary>
    ''' PoC入驻平台接入鉴权
    ''' </summary>
    PoC入驻平台接入鉴权 = 10000

    ''' <summary>
    ''' /调度员获取Session信息，用于辅助调度员登录
    ''' </summary>
    调度员获取Session信息 = 10010

    ''' <summary>
    ''' 获取车辆当前位置
    ''' </summary>
    获取车辆当前位置 = 10200
End Enum

''' <summary>
''' Result codes follow HTTP-style numbers: 200 is the only success, and every other member names a
''' failure case.
''' </summary>
Public Enum EnumChinaMobileAndTalkResult As Integer
    成功 = 200
    发送报文格式有误或其它参数错误 = 400
    HostIp未注册 = 410
    CustomId不是有效厂商ID或CustomPwd错误 = 411
    服务器内部错误 = 500
    Code码无效 = 503
    ServiceCode已失效服务器拒绝请求 = 403
    DispatcherId不是有效调度员账户 = 404
    调度员账户密码鉴权失败 = 401
    调度员密码已过有效期 = 405
    密码已经输错3次请等待10分钟后再登录 = 406
    DispatcherId已过有效期 = 408
    新密码与前五次中的某一次相同 = 415
End Enum

Public Enum EnumChinaMobileAndTalkPositionType As Byte
    ''' <summary>
    ''' 基站坐标
    ''' </summary>
    基站坐标 = 1

    ''' <summary>
    ''' GPS坐标
    ''' </summary>
    GPS坐标 = 2
End Enum

''' <summary>
''' 0-没有,1-有
''' </summary>
Public Enum EnumChinaMobileAndTalkHave As Byte

    没有 = 0
    有 = 1
End Enum

''' <summary>
''' 0-允许, 1-禁止
''' </summary>
Public Enum EnumChinaMobileAndTalkPermit As Byte
    允许 = 0
    禁止 = 1
End Enum
End Namespace
