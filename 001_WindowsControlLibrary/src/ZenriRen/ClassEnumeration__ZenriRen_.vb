Namespace ZenriRen
''' <summary>
''' 用户角色(同数据库内定义一样)
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenUserRole As Byte
    司机
    物流服务商

    项目经理
    运输合同执行经理
    运输安全主管
    部长
    分管副总
    中心安全管理
    总经理

    所有角色 = 99
End Enum

''' <summary>
''' 用户角色 2(同数据库内定义一样,英文)
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenUserRoleEn As Byte
    ''' <summary>
    ''' Members take their numbers from position, so this list must keep the same order as
    ''' EnumZenriRenUserRole: driver is 0 and GeneralManager is 8 in both.
    ''' </summary>
    driver
    carrier

    projectManager
    dispather
    safetyManager
    minister
    DeputyGeneralManager
    centerManager
    GeneralManager

    所有角色 = 99
End Enum

Public Enum EnumZenrirenAutoUnloadNameType As Byte
    项目
    片区

    全部 = 99
End Enum

''' <summary>
''' 全部 is -1, which a Byte cannot hold, so this enum is Integer; the unnumbered members after 未定义
''' count on as 1 to 4.
''' </summary>
Public Enum EnumZenriRenCategoryType As Integer
    全部 = -1
    未定义 = 0
    机舱
    叶轮
    发电机
    叶片
End Enum

Public Enum EnumZenriRenDispatcher_type As Byte
    未知
    出厂业务调度
    入厂零担调度
    非物流派车
    其它
End Enum

Public Enum EnumZenriRenTransitCategorySearchType As Byte
    物料名称
    批次号
    序列号
    发货方
    卸货时间
    物料类型
End Enum

Public Enum EnumsIsUserRole As Byte
    user
    role
End Enum

Public Enum EnumFiveDataValidateResult As Byte
    正常
    装箱单不存在
    装箱单线路编号有误
    装箱单的接收方项目有误
    装箱单行不存在
    装箱单行物料不存在
    装箱单行物料未分配
    装箱单行单位有误
    现场签收人员设置有误 '无现场签收人员设定
    签收人员不允许库存事务
    签收日期不能为空
    发出库的库存会计期没打开
    发出库的帐套总账会计期没打开
    接收库的库存会计期没打开
    接收库的帐套总账会计期没打开
    已签收不可以重复签收
    签收数量不能为空
    签收数量不能为0 '包括负数也不可以
    采购发运行不存在
    不允许超量接收
    不允许部分签收
    无入库成本
    未知错误
    没有签收数据
End Enum

''' <summary>
'''   天气预警等级
''' </summary>
''' <remarks>从天津环保局Web Service得到</remarks>
Public Enum EnumWeatherYuJingLevel As Byte
    红色 = 1
    橙色
    黄色
    蓝色
    无预警信号 = 0
    所有预警 = 99
End Enum

''' <summary>
'''   天气预警等级Englisg
''' </summary>
''' <remarks>从天津环保局Web Service得到</remarks>
Public Enum EnumWeatherYuJingLevelEn As Byte
    ''' <summary>
    ''' orange, yellow and blue count on from red as 2, 3 and 4, the same numbers as
    ''' EnumWeatherYuJingLevel.
    ''' </summary>
    red = 1
    orange
    yellow
    blue
    无预警信号 = 0
    所有预警 = 99
End Enum


''' <summary>
'''   天气预警类型
''' </summary>
''' <remarks>从天津环保局Web Service得到</remarks>
Public Enum EnumWeatherYuJingType As Byte
    台风
    暴雨
    暴雪
    寒潮
    大风
    高温
    霜冻
    大雾
    路面结冰
    沙尘暴
    雷电
    冰雹
    霾
    森林火灾
    雷电大风
End Enum

''' <summary>
'''   天气预警类型Englisg
''' </summary>
''' <remarks>从天津环保局Web Service得到</remarks>
Public Enum EnumWeatherYuJingTypeEn As Byte
    ''' <summary>
    ''' Tythoon is 0 and ThunderstormGale is 14; the order must match EnumWeatherYuJingType member
    ''' for member.
    ''' </summary>
    Tythoon '台风
    TorrentialRain '暴雨
    Blizzard '暴雪
    ColdSnap '寒潮
    GaleWind '大风
    HighTemperature '高温
    Frost '霜冻
    Fog '大雾
    IceRoad '路面结冰
    Sandstorm '沙尘暴
    Thunderbolt '雷电
    Hail '冰雹
    Haze '霾
    ForestFireHazard '森林火灾
    ThunderstormGale '雷电大风
End Enum

End Namespace
