''' <summary>
''' Holds one driver's fee totals by category for a date range. totalFee is not stored but
''' recomputed from the eight category fields on every read, so what is read always follows those
''' fields.
''' </summary>
Public Class ClassFeeDriverReport
    Private totalFeeValue As Decimal

    Public Property totalFee As Decimal
        Get
            ' For example, feeDriver 100, feeFuel 50 and feeRoadBridge 30 with the rest at 0 give
            ' 180; the two repair fields have no initializer but start at 0 as Decimal.
            Return feeDriver + feeDriverCardReview + feeFuel + feeRoadBridge + feeShiGu + feeViolation + feeWeiXiuNormal + feeWeiXiuShiGu
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property
    Public Property feeDriverCardReview As Decimal = 0
    ''' <summary>
    ''' 非正常维修
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property feeWeiXiuShiGu As Decimal
    ''' <summary>
    ''' 正常保养维修
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property feeWeiXiuNormal As Decimal
    Public Property feeFuel As Decimal = 0
    ''' <summary>
    ''' 路桥费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property feeRoadBridge As Decimal = 0
    Public Property feeDriver As Decimal = 0
    ''' <summary>
    ''' 非司机事故费
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property feeShiGu As Decimal = 0
    Public Property feeViolation As Decimal = 0
    Public Property endDate As DateTime = Now
    Public Property startDate As DateTime = Now
    Public Property driverZhengShu As String = ""
    Public Property driverName As String = ""
End Class
