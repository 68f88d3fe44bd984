Namespace WuYe
''' <summary>
''' Plain property bag for one vehicle record, with no logic of its own. Until set, strings start
''' empty, integer ids (id, sqId, creator) start at -1, and SJLY starts at "29". Every Date property
''' defaults to Now when the object is constructed. A record whose purchase, factory, update or
''' delete time is never assigned therefore carries the construction moment, not an empty value. The
''' second DescAttribute argument lists the codes that CLLX and CLYS hold, kept as strings, for
''' example "13" for 小型客车 or "10" for 黑.
''' </summary>
Public Class ClassWyVehicle
#Region "类属性"
    ''' <summary>
    ''' 唯一标识
    ''' </summary>
    ''' <returns></returns>
    Public Property guid As String = "" '唯一标识


    ''' <summary>
    ''' 根据R_SHEQU表的guid
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区GUID", "")>
    Public Property SQ_GUID As String = "" '社区GUID 
    ''' <summary>
    ''' 根据R_SHEQU表的dz_bm去更新，查询的时候用于显示分县局，派出所，责任区
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区地址编码", "")>
    Public Property SQ_DZBM As String = "" '社区地址编码
    ''' <summary>
    ''' 根据R_SHEQU表的dz_mc去更新，查询的时候用于显示分县局，派出所，责任区
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区地址名称", "")>
    Public Property SQ_DZMC As String = "" '社区地址名称
    ''' <summary>
    ''' 长宁920 ，闵行940，普陀960，杨铝970，南岸2305，永川2306，沙坪坝2307，巫山2318
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属市局", "")>
    Public Property SSSJ As String = "" '所属市局

    ''' <summary>
    ''' 根据R_SHEQU表的dz_bm
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属分县局", "")>
    Public Property SSFXJ As String = "" '所属分县局
    ''' <summary>
    ''' 根据R_SHEQU表的dz_bm
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属派出所", "")>
    Public Property SSPCS As String = "" '所属派出所
    ''' <summary>
    ''' 根据R_SHEQU表的dz_bm
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("所属责任区", "")>
    Public Property SSZRQ As String = "" '所属责任区
    ''' <summary>
    ''' 自动编号，序号
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("标识", "")>
    Public Property id As Integer = -1

    ''' <summary>
    ''' 车主姓名
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车主姓名*", "")>
    Public Property CZ_XM As String = ""
    ''' <summary>
    ''' 车主证件号码
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车主证件号码*", "")>
    Public Property CZ_ZJHM As String = ""
    ''' <summary>
    ''' 车主联系电话
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车主联系电话*", "")>
    Public Property CZ_LXDH As String = ""
    ''' <summary>
    ''' 车辆类型
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车辆类型*", "班车客运 = 1100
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
        厢式货车 = 66
        翻斗车 = 69
        摩托车 = 76
        出租车 = 81
        教练车 = 82
        其他车辆 = 90

        公务车辆 = 93
        私家车辆 = 94
        旅游包车 = 1200
        营运班车 = 1100")>
    Public Property CLLX As String = ""

    ''' <summary>
    ''' 车辆颜色
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车辆颜色", "白 = 1
        灰 = 2
        黄 = 3
        粉 = 4
        红 = 5
        紫 = 6
        绿 = 7
        蓝 = 8
        棕 = 9
        黑 = 10
        其他 = 11")>
    Public Property CLYS As String = ""

    ''' <summary>
    ''' 车辆品牌
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车辆品牌", "")>
    Public Property CLPP As String = ""

    ''' <summary>
    ''' 车辆发动机型号
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车辆发动机型号", "")>
    Public Property CLFDJXH As String = ""


    ''' <summary>
    ''' 车牌号
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车牌号*", "")>
    Public Property CPH As String = ""


    ''' <summary>
    ''' 车辆识别代码
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车架号/车辆识别代码*", "")>
    Public Property CLSBDM As String = ""
    ''' <summary>
    ''' 购买日期
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("购买日期", "")>
    Public Property GMRQ As Date = Now
    ''' <summary>
    ''' 汽车生产日期
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("出厂日期", "")>
    Public Property CCRQ As Date = Now
    ''' <summary>
    ''' 采集人
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("采集人", "")>
    Public Property CJR As String = ""
    ''' <summary>
    ''' 采集人部门
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("采集部门", "")>
    Public Property CJBM As String = ""
    ''' <summary>
    ''' 采集时间
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("采集时间", "")>
    Public Property CJSJ As Date = Now
    ''' <summary>
    ''' 更新人
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("更新人", "")>
    Public Property GXR As String = ""
    ''' <summary>
    ''' 更新部门
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("更新部门", "")>
    Public Property GXBM As String = ""
    ''' <summary>
    ''' 更新时间
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("更新时间", "")>
    Public Property GXSJ As Date = Now
    ''' <summary>
    ''' 删除人
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除人", "")>
    Public Property SCR As String = ""
    ''' <summary>
    ''' 删除部门
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除部门", "")>
    Public Property SCBM As String = ""
    ''' <summary>
    ''' 删除时间
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除时间", "")>
    Public Property SCSJ As Date = Now
    ''' <summary>
    ''' 删除标识
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("删除标识", "Y/N")>
    Public Property SCBS As String = ""
    ''' <summary>
    ''' 采集的社区ID
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("社区ID", "")>
    Public Property sqId As Integer = -1
    ''' <summary>
    ''' 数据来源，即采集端编码
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("数据来源", "")>
    Public Property SJLY As String = "29"

    ''' <summary>
    ''' 车辆照片名
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("车辆照片名", "命名方式：sycl+公司名+分局代码+其他")>
    Public Property ZPXP_URL As String = ""
    ''' <summary>
    ''' 创建人id
    ''' </summary>
    ''' <returns></returns>
    <CommonDll.DescAttribute("创建人", "")>
    Public Property creator As Integer = -1
    ''' <summary>
    ''' DateTime here is the same type as Date, and Now is read once per instance at construction.
    ''' Two records built a moment apart get different createDate values even if nothing else
    ''' differs. The record does not fill this in again when it is saved.
    ''' </summary>
    <CommonDll.DescAttribute("创建日期", "")>
    Public Property createDate As DateTime = Now
#End Region
End Class
End Namespace
