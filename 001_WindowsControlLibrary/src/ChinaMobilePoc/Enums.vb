' Result codes (200–503, status-code style) and five-digit request codes for the PoC platform
' interface; every member has an explicit value.
Namespace ChinaMobilePoc
    Public Enum EnumChinaMobileRespResult
        成功 = 200
        发送报文格式有误或其它参数错误_如包含其它参数 = 400
        HostIp未注册 = 410
        CustomId不是有效厂商ID或CustomPwd错误 = 411
        服务器遇到未知错误_无法完成请求_服务器内部错误 = 500
        Code码无效 = 503
    End Enum
    Public Enum EnumReqCode
        PoC入驻平台接入鉴权 = 10000
        调度员获取Session信息 = 10010
        获取组织下所有人员 = 10115
    End Enum

End Namespace
