Namespace Voice

#Region "手机app及平板用户"
    ''' <summary>
    ''' 根据用户类型可以设定不同的地图路径
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumUserLocationNum As Integer

        普通用户 = 0
        七台河用户 = 1

    End Enum
#End Region

    ''' <summary>
    ''' 企业叫车模式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiCompanyCallMode As Byte
        语音叫车 = 0
        网约叫车 = 1
    End Enum

    ''' <summary>
    ''' 应答类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiCallAckSmsType As Byte
        短信禁发 = 0
        短信已发
        全部

    End Enum

    ''' <summary>
    ''' 叫车方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumCallType As Byte
        即时叫车 = 0
        预约叫车 = 1
    End Enum

    ''' <summary>
    ''' 平台对乘客进行叫车时的结果信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiCallAckResult As Byte
        未知_失败 = 0
        已应答_成功确认 = 1
        成功 = 已应答_成功确认
        超时无应答 = 2
        应答超时 = 超时无应答
        当地无服务 = 3
        系统服务失败 = 4
        用户取消订单 = 5
        司机取消订单 = 6
        失败_已存在 = 8
        失败_已禁用 = 9
        失败_未找到司机信息 = 10
        失败_未找到企业信息 = 11
        失败_订单已被抢 = 12
        失败_订单已结束 = 13
        失败_正在接乘客途中 = 14
        失败_未找到订单 = 15
        失败_未找到对应车辆 = 17
        失败_订单已失效 = 18
        失败_更新失败 = 19
        失败_在语音表中没有企业对应的登陆信息 = 20
        正在排队下发 = 21
        失败_终端不在任意区域内 = 22
        乘客已上车 = 23
    End Enum


    ''' <summary>
    ''' 出租车拼车模式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiPinCheRequestCmd As Byte
        请求退出拼车模式_返回普通接单模式 = 0
        退出拼车模式 = 请求退出拼车模式_返回普通接单模式
        进入拼车模式
    End Enum

    ''' <summary>
    ''' 查询用户类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiUserType As Byte
        普通用户 = 0
        司机
        其它
        所有 = 99
    End Enum

    ''' <summary>
    ''' 政审人员提交政审信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTaxiZhengShuUpdateType As Byte
        驾驶证 = 0
        行驶证
        人车合影照
        网络预约出租车证
    End Enum

End Namespace
