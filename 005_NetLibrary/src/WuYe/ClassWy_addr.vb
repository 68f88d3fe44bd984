' Holds one address record as auto-properties with no behaviour of their own. Each property is
' tagged with a DescAttribute that gives a label and, for some, a note on allowed values. Every
' string property starts as an empty string rather than Nothing. Numbers start at zero and flags
' at False, and each date property is set from Now when the instance is constructed.
Imports CommonDll

Namespace WuYe

''' <summary>
''' 地址 ，已弃用，用 CachAddr
''' </summary>
''' <remarks></remarks> 
Public Class ClassWy_addr
    ''' <summary>
    ''' id is an Integer and stays 0 until assigned.
    ''' </summary>
    <DescAttribute("标识")> Public Property id As Integer
    <DescAttribute("数据类型*", "JLXXQ 街路巷小区 JZWLD 建筑物楼栋 JZWDY建筑物单元 DYFW 单元房屋")> Public Property NODE_TYPE As String = ""
    <DescAttribute("地址编码")> Public Property NODE_CODE As String = ""
    <DescAttribute("门楼牌号")> Public Property NODE_NAME As String = ""
    <DescAttribute("父地址编码")> Public Property UP_NODE_CODE As String = ""
    <DescAttribute("所属建筑物地址编码")> Public Property SSJZW_DZBM As String = ""
    <DescAttribute("地址名称")> Public Property ORDER_CODE As String = ""
    <DescAttribute("警务区")> Public Property JWQ As String = ""
    ''' <summary>
    ''' Decimal keeps these coordinate values exact in base ten. A new instance starts with both ZBX
    ''' and ZBY at 0.
    ''' </summary>
    <DescAttribute("x坐标")> Public Property ZBX As Decimal
    <DescAttribute("y坐标")> Public Property ZBY As Decimal
    <DescAttribute("确认标识", "Y/N")> Public Property QRBZ As String = ""
    <DescAttribute("所属市局")> Public Property SSSJ As String = ""
    <DescAttribute("所属分局")> Public Property SSFJ As String = ""
    <DescAttribute("所属派出所")> Public Property SSPCS As String = ""
    <DescAttribute("局村委代码")> Public Property JCWDM As String = ""
    ''' <summary>
    ''' Each Now initialiser runs on its own during construction, in declaration order, so DJSJ,
    ''' GXSJ, IN_TIME and createDate can differ by a few ticks.
    ''' </summary>
    <DescAttribute("登记时间")> Public Property DJSJ As Date = Now
    <DescAttribute("所属警务区")> Public Property SSZRQ As String = ""
    <DescAttribute("所属辖区代码")> Public Property SSXQDM As String = ""
    <DescAttribute("地址名称")> Public Property DZMC As String = ""
    <DescAttribute("更新时间")> Public Property GXSJ As DateTime = Now
    <DescAttribute("所属社区居村委会地址编码")> Public Property SSSQJCWH_DZBM As String = ""
    <DescAttribute("所属街路巷小区地址编码")> Public Property SSJLXXQ_DZBM As String = ""
    <DescAttribute("所属街路巷小区地址名称")> Public Property SSJLXXQMC As String = ""
    <DescAttribute("排序字段")> Public Property TREE_ORDER As String = ""
    <DescAttribute("区划内详细地址")> Public Property QHNXXDZ As String = ""
    <DescAttribute("入库时间")> Public Property IN_TIME As DateTime = Now
    <DescAttribute("别名简称")> Public Property BMJC As String = ""
    ''' <summary>
    ''' A Boolean, so a new record reads as False here until it is set.
    ''' </summary>
    <DescAttribute("有无门楼牌号")> Public Property YWMLPH As Boolean
    <DescAttribute("类行政区域代码")> Public Property LXZQYDM As String = ""
    <DescAttribute("所属社区居委网格地址编码")> Public Property SSSQJWWG_DZBM As String = ""
    <DescAttribute("登记人账号")> Public Property DJR_ZH As String = ""
    <DescAttribute("门楼牌号前缀")> Public Property MLPHQZ As String = ""
    <DescAttribute("门楼牌号")> Public Property MLPH As String = ""
    <DescAttribute("门楼牌号后缀")> Public Property MLPHHZ As String = ""
    <DescAttribute("门楼牌号附号后缀")> Public Property MLPH_FHHZ As String = ""
    ''' <summary>
    ''' These counts start at 0, and nothing in the class keeps them in step with any related
    ''' records.
    ''' </summary>
    <DescAttribute("关联房屋数量")> Public Property GLFWSL As Integer
    <DescAttribute("关联单位数量")> Public Property GLDWSL As Integer
    <DescAttribute("关联人员数量")> Public Property GLRYSL As Integer

    <DescAttribute("创建日期")> Public Property createDate As Date = Now

    <DescAttribute("地址元素类型代码", "省 = 11
    市 = 12
    县 = 13
    类行政区域 = 19
    建制乡 = 21
    建制镇 = 22
    街道办事处 = 23
    特殊区域 = 29
    社区 = 31
    居委会 = 32
    村委会 = 33
    组 = 34
    社区_警务_网格 = 35
    街路巷_小区= 40
    街路巷 = 41
    小区 = 42
    单位_住宅_院 = 43
    自然村 = 44
    建筑物 = 50
    建筑物单元房屋 = 60
    单元_门= 61
    室_号= 62")>
    Public Property DZYSLXDM As EnumDZYSLXDM

    ''' <summary>
    ''' creator is an Integer and is 0 until assigned.
    ''' </summary>
    <DescAttribute("创建人")> Public Property creator As Integer

End Class


End Namespace
