''' <summary>
''' One vehicle purchase record. createDate and buyDate default to the local time when the object is
''' created, not when it is saved.
''' </summary>
Public Class ClassFeeBuyCar
    Private totalFeeValue As Decimal

    ''' <summary>
    ''' 操作员
    ''' </summary>
    ''' <returns></returns>
    Property createMan As Integer = -1
    ''' <summary>
    ''' 操作时间
    ''' </summary>
    ''' <returns></returns>
    Property createDate As DateTime = Now

    ''' <summary>
    ''' 车辆机身号@FK
    ''' </summary>
    ''' <returns></returns>
    Property vehicleNo As String = ""
    ''' <summary>
    ''' 序列号@PK
    ''' </summary>
    ''' <returns></returns>
    Property sn As Integer = -1
    ''' <summary>
    ''' 车辆序列号@FK
    ''' </summary>
    ''' <returns></returns>
    Property vehicleSn As Integer = -1
    ''' <summary>
    ''' 发票照片
    ''' </summary>
    ''' <returns></returns>
    Property receiptPhoto As String = ""
    ''' <summary>
    ''' 发票编号
    ''' </summary>
    ''' <returns></returns>
    Property receipt As String = ""
    ''' <summary>
    ''' 供应商或经销商
    ''' </summary>
    ''' <returns></returns>
    Property provider As String = ""
    ''' <summary>
    ''' 供应商电话
    ''' </summary>
    ''' <returns></returns>
    Property providerPhone As String = ""
    ''' <summary>
    ''' 供应商地址
    ''' </summary>
    ''' <returns></returns>
    Property providerAddr As String = ""
    ''' <summary>
    ''' 车辆购入费用
    ''' </summary>
    ''' <returns></returns>
    Property carFee As Decimal = 0
    ''' <summary>
    ''' 附加费用
    ''' </summary>
    ''' <returns></returns>
    Property extFee As Decimal = 0
    ''' <summary>
    ''' 购入日期
    ''' </summary>
    ''' <returns></returns>
    Property buyDate As DateTime = Now
    ''' <summary>
    ''' 低值工具使用年限
    ''' </summary>
    ''' <returns></returns>
    Property useYearLimit As Integer = 0
    ''' <summary>
    ''' 车辆保修期（月）
    ''' </summary>
    ''' <returns></returns>
    Property maintenancePeriod As Integer = 0

    ''' <summary>
    ''' 购入车辆总费用
    ''' </summary>
    ''' <returns></returns>
    Property totalFee As Decimal
        Get
            ' The total is recomputed from carFee and extFee on every read, so it always follows
            ' those two fields: carFee 100000 with extFee 5000 gives 105000. A sum beyond the
            ' Decimal range throws an OverflowException.
            Return carFee + extFee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property
End Class
