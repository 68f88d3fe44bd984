''' <summary>
''' Holds one running-route task record with its driver, vehicle, route, goods, platform codes,
''' status and a log object. Every property starts with a non-null default, set either by an inline
''' initializer or by the constructor, so strings start empty and numbers start at zero or -1 before
''' callers fill them.
''' </summary>
Public Class ClassRunningRoadTask
    Public Property carrierOrgCode As String = ""
    Public Property ownerOrgName As String
    Public Property ownerOrgCode As String

    ''' <summary>
    ''' 司机平台编号
    ''' </summary>
    Public Property platformDriverCode As String
    ''' <summary>
    ''' 货车平台编号
    ''' </summary>
    Public Property platformTruckCode As String
    ''' <summary>
    ''' 卸货数量单位
    ''' </summary>
    Public Property unloadingGoodsNumUnit As String
    ''' <summary>
    ''' 卸货数量
    ''' </summary>
    Public Property unloadingGoodsNum As Decimal
    ''' <summary>
    ''' 装载货物重量单位
    ''' </summary>
    Public Property loadingGoodsWeightUnit As String
    ''' <summary>
    ''' Each task gets its own new log instance at construction rather than sharing one.
    ''' </summary>
    Public Property taskLog As New ClassRunningRoadLog
    Public Property terminalId As String
    Public Property isOver As Boolean
    Public Property sn As Integer
    Public Property taskNo As String
    Public Property driver As String
    Public Property driverPhone As String
    Public Property driverEvalLevel As Integer
    Public Property vehicleNo As String
    Public Property roadSn As Integer
    Public Property roadName As String
    Public Property goodsName As String
    Public Property logisticsCode As String
    Public Property loadWeight As Decimal
    Public Property tag As String
    Public Property createDate As Date
    Public Property createSrc As EnumUserLoginMode
    Public Property vehicleSn As Integer
    Public Property runningStatus As EnumRunningRoadStatus


    Public Sub New()
        Me.logisticsCode = ""
        Me.createDate = Now
        Me.createSrc = EnumUserLoginMode.BS
        Me.driver = ""
        Me.driverEvalLevel = 0
        Me.driverPhone = ""
        Me.goodsName = ""
        Me.loadWeight = 0
        ' sn, roadSn and vehicleSn all start at -1 rather than 0 until a caller assigns them.
        Me.roadSn = -1
        Me.sn = -1
        Me.tag = "运行线路"
        ' The task number is the local time as fourteen digits (year, month, day, hour, minute,
        ' second), so two tasks built within the same second get the same taskNo. It reads Now
        ' separately from createDate, so the two can differ slightly.
        Me.taskNo = Now.ToString("yyyyMMddHHmmss")
        Me.vehicleNo = ""
        Me.vehicleSn = -1
        Me.isOver = False
        Me.terminalId = ""
        Me.runningStatus = EnumRunningRoadStatus.未知
        Me.loadingGoodsWeightUnit = ""
        Me.unloadingGoodsNum = 0
        Me.unloadingGoodsNumUnit = ""
        Me.platformTruckCode = ""
        Me.platformDriverCode = ""
        Me.ownerOrgCode = ""
        Me.ownerOrgName = ""
        Me.roadName = ""
    End Sub

End Class
