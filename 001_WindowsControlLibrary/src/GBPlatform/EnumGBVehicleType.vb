Namespace GBPlatform
''' <summary>
''' 车辆类型定义
''' </summary>
''' <remarks></remarks>
Public Enum EnumGBVehicleType
    ''' <summary>
    ''' 班车客运
    ''' </summary>
    ''' <remarks></remarks>
    班车客运 = 1100
    客车 = 10
    大型客车 = 11
    中型客车 = 12
    小型客车 = 13
    轿车 = 14
    大型卧铺客车 = 15
    中型卧铺客车 = 16
    普通货车 = 20
    大型普通货车 = 21
    中型普通货车 = 22
    小型普通货车 = 23
    专用运输车 = 30
    集装箱车 = 31
    大件运输车 = 32
    保温冷藏车 = 33
    商品车运输专用车辆 = 34
    罐车 = 35
    牵引车 = 36
    挂车 = 37
    平板车 = 38
    其他专用车 = 39
    危险品运输车 = 40
    农用车 = 50
    拖拉机 = 60
    轮式拖拉机 = 61
    手扶拖拉机 = 62
    履带拖拉机 = 63
    特种拖拉机 = 64
    出租车 = 81
    教练车 = 82
    ''' <summary>
    ''' 其他车辆
    ''' </summary>
    ''' <remarks></remarks>
    其他车辆 = 90
    ''' <summary>
    ''' 承运商车辆
    ''' </summary>
    ''' <remarks></remarks>
    承运商车辆 = 91
    ''' <summary>
    ''' 现场服务车辆
    ''' </summary>
    ''' <remarks></remarks>
    现场服务车辆 = 92
    公务车辆 = 93
    私家车辆 = 94
    旅游包车 = 1200
    ''' <summary>
    ''' 营运班车
    ''' </summary>
    ''' <remarks></remarks>
    营运班车 = 1100
End Enum
End Namespace
