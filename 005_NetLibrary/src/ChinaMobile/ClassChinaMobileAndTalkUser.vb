Namespace ChinaMobile
    '' <summary>
    '' 通话用户
    '' </summary>
    Public Class ClassChinaMobileAndTalkUser
        ''' <summary>
        ''' Text properties start as empty strings rather than Nothing, so a new record can be
        ''' concatenated or compared without null checks. Phone and OrgName follow the same rule.
        ''' The enum properties have no initializer, so they start at their underlying value 0.
        ''' </summary>
        Property Uid As String = ""
        Property Name As String = ""
        ''' <summary>
        ''' 是否支持远程操作
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property RemoteCtl As EnumChinaMobileAndTalkHave
        ''' <summary>
        ''' 被叫限制
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property LimitCallIn As EnumChinaMobileAndTalkPermit
        ''' <summary>
        ''' 主叫限制
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property LimitCallOut As EnumChinaMobileAndTalkPermit
        ''' <summary>
        ''' 通话限制
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property LimitCallChannel As EnumChinaMobileAndTalkPermit
        ''' <summary>
        ''' 视频回传权限
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property VideoPermissions As EnumChinaMobileAndTalkPermit
        ''' <summary>
        ''' 呼叫权限
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Role As EnumChinaMobileAndTalkUserRole
        ''' <summary>
        ''' 调度员权限
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property BroadCastRole As EnumChinaMobileAndTalkHave
        ''' <summary>
        ''' 限制状态
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property LimitStatus As EnumChinaMobileAndTalkHave
        ''' <summary>
        ''' 终端号码
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Phone As String = ""
        ''' <summary>
        ''' 单位名称
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property OrgName As String = ""


    End Class

End Namespace
