' Codes are implicit from 0, so 查询失败 is 0 and 成功 is 1.
Namespace TELVILIN
Public Enum EnumErrorCode
    查询失败
    成功
    未知
    用户名密码错误
    查询超时
End Enum
End Namespace
