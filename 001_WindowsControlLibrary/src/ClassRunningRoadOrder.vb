''' <summary>
''' 运行
''' </summary>
Public Class ClassRunningRoadOrder

    ''' <summary>
    ''' Copies eight consignment fields from wtInfo onto the wt-prefixed properties. It has no path
    ''' that returns False, so any failure while reading wtInfo comes out as an exception rather
    ''' than as a return value.
    ''' </summary>
    Public Function FromConsignInfo(ByVal wtInfo As NetLibrary.GarroRel.ClassYktBalanceConsignInfo) As Boolean
        With wtInfo
            Me.wtBillNumber = .billNumber
            Me.wtCargo = .cargo
            Me.wtClient = .client
            Me.wtCompany = .company
            Me.wtConsignNo = .consignNo
            Me.wtCreateTime = .createTime
            Me.wtShip = .ship
            Me.wtType = .type
        End With
        Return True
    End Function
#Region "委托信息"
    ''' <summary>
    ''' The consignment properties start as empty strings and are filled only when FromConsignInfo
    ''' is called.
    ''' </summary>
    Public Property wtConsignNo As String = ""
    Public Property wtCompany As String = ""
    Public Property wtClient As String = ""
    Public Property wtShip As String = ""
    Public Property wtType As String = ""
    Public Property wtBillNumber As String = ""
    Public Property wtCargo As String = ""

    ''' <summary>
    ''' The create time is kept as text in whatever form the consignment info supplied, unlike
    ''' createDate, which is a Date.
    ''' </summary>
    Public Property wtCreateTime As String = ""
#End Region
    ''' <summary>
    ''' 行程编号
    ''' </summary>
    Public Property runningRoadSn As Integer = -1
    ''' <summary>
    ''' 承运商名称
    ''' </summary>
    Public Property carrierOrgName As String = ""
    ''' <summary>
    ''' 承运商代码
    ''' </summary>
    Public Property carrierOrgCode As String = ""
    ''' <summary>
    ''' 已完成货物重量
    ''' </summary>
    Private finishedGoodsWeightValue As Decimal
    ''' <summary>
    ''' The setter stores the raw value, and rounding to two decimals happens only on read.
    ''' </summary>
    Public Property finishedGoodsWeight As Decimal
        Get
            ' CLng rounds half to even, so 12.345 becomes 1234.5, then 1234, then 12.34, while
            ' 12.355 becomes 1235.5, then 1236, then 12.36. Dividing a Long with / gives a Double,
            ' which CDec turns back into a Decimal. A value whose hundredfold does not fit in a
            ' Long throws an OverflowException.
            Return CDec(CLng(finishedGoodsWeightValue * 100) / 1 / 100)
        End Get
        Set(ByVal value As Decimal)
            finishedGoodsWeightValue = value
        End Set
    End Property
    ''' <summary>
    ''' 完成百分比
    ''' </summary>
    Public ReadOnly Property percent As Decimal
        Get
            ' Decimal division by zero would throw, so an order with no goods weight reports zero
            ' progress.
            If goodsWeight = 0 Then
                Return 0
            End If
            ' The result is a fraction, not a number out of 100, rounded to three decimals from
            ' the already rounded weights. For example, 1 of 3 gives 333.33, then 333, then 0.333,
            ' and 3.5 of 7 gives 0.5.
            Return CDec(CLng((finishedGoodsWeight / goodsWeight) * 1000) / 1 / 1000)
        End Get
    End Property
    Public Property clientOrgCode As String = ""
    Public Property memo As String = ""
    ''' <summary>
    ''' Both dates default to the moment the instance is constructed.
    ''' </summary>
    Public Property endDate As Date = Now
    Public Property beginDate As Date = Now
    ''' <summary>
    ''' A new instance starts in the 未知 status until it is assigned.
    ''' </summary>
    Public Property status As EnumRunningRoadCacheStatus = EnumRunningRoadCacheStatus.未知

    ''' <summary>
    ''' This has no initializer, so it starts at 0, while runningRoadSn starts at -1.
    ''' </summary>
    Public Property sn As Integer
    ''' <summary>
    ''' 物流单号
    ''' </summary>
    Public Property logisticsCode As String = ""
    ''' <summary>
    ''' 货物名称
    ''' </summary>
    Public Property goodsName As String = ""
    ''' <summary>
    ''' 货物重量
    ''' </summary>
    Private goodsWeightValue As Decimal
    Public Property goodsWeight As Decimal
        Get
            ' This uses the same half-to-even two-decimal rounding as finishedGoodsWeight, and the
            ' stored value stays unrounded.
            Return CDec(CLng(goodsWeightValue * 100) / 1 / 100)
        End Get
        Set(ByVal value As Decimal)
            goodsWeightValue = value
        End Set
    End Property

    ''' <summary>
    ''' 未完成的重量
    ''' </summary>
    Private unfinishedWeightValue As Decimal
    Public Property unfinishedWeight As Decimal
        Get
            ' The getter derives its value from the two rounded weights and never reads
            ' unfinishedWeightValue. For example, 10.00 minus 3.25 gives 6.75. The result goes
            ' negative if the finished weight exceeds the goods weight.
            Return CDec(CLng((goodsWeight - finishedGoodsWeight) * 100) / 1 / 100)
        End Get
        Set(ByVal value As Decimal)
            unfinishedWeightValue = value
        End Set
    End Property
    ''' <summary>
    ''' 货物重量单位
    ''' </summary>
    Public Property goodsWeightUnit As String = ""
    ''' <summary>
    ''' 货主平台货主机构代码
    ''' </summary>
    Public Property platformClientOrgCode As String = ""
    ''' <summary>
    ''' 货主机构名称
    ''' </summary>
    Public Property clientOrgName As String = ""

    ''' <summary>
    ''' 货主联系人姓名
    ''' </summary>
    Public Property clientLinkman As String = ""
    ''' <summary>
    ''' 货主联系人电话
    ''' </summary>
    Public Property clientLinkmanPhone As String = ""
    ''' <summary>
    ''' 平台承运商机构代码
    ''' </summary>
    Public Property platformCarrierOrgCode As String = ""
    ''' <summary>
    ''' 服务供应商组织机构代码
    ''' </summary>
    Public Property serviceSupplyOrgCode As String = ""
    ''' <summary>
    ''' 服务供应组织机构名称
    ''' </summary>
    Public Property serviceSupplyOrgName As String = ""
    ''' <summary>
    ''' 服务供应商联系人姓名
    ''' </summary>
    Public Property serviceSupplLinkman As String = ""
    ''' <summary>
    ''' 服务供应商联系人电话
    ''' </summary>
    Public Property serviceSupplPhone As String = ""
    ''' <summary>
    ''' 发货省代码
    ''' </summary>
    Public Property loadingProvinceCode As String = ""
    ''' <summary>
    ''' 发货市代码
    ''' </summary>
    Public Property loadingCityCode As String = ""
    ''' <summary>
    ''' 发货区代码
    ''' </summary>
    Public Property loadingCountyCode As String = ""
    ''' <summary>
    ''' 发货地址
    ''' </summary>
    Public Property loadingAddress As String = ""
    ''' <summary>
    ''' 创建时间
    ''' </summary>
    Public Property createDate As Date = Now
    ''' <summary>
    ''' 收货省代码
    ''' </summary>
    Public Property unloadingProvinceCode As String = ""
    ''' <summary>
    ''' 收获市代码
    ''' </summary>
    Public Property unloadingCityCode As String = ""
    ''' <summary>
    ''' 收货区代码
    ''' </summary>
    Public Property unloadingCountyCode As String = ""
    ''' <summary>
    ''' 收货地址
    ''' </summary>
    Public Property unloadingAddress As String = ""
    ''' <summary>
    ''' 路线代码
    ''' </summary>
    Public Property routeCode As String = ""
    ''' <summary>
    ''' 路线名称
    ''' </summary>
    Public Property routeName As String = ""
    ''' <summary>
    ''' 所有者机构代码
    ''' </summary>
    Public Property ownerOrgCode As String = ""
    ''' <summary>
    ''' 所有者机构名称
    ''' </summary>
    Public Property ownerOrgName As String = ""
End Class
