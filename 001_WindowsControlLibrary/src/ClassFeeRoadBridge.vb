''' <summary>
''' Holds one road and bridge toll record for a vehicle and driver: where and when the toll was
''' paid, the amount, a description, a photo path, who created it and which batch it belongs to. The
''' constructor puts every property in a known starting state, so a new instance can be filled field
''' by field. Most properties are plain wrappers that read and write one private field, with no
''' checks or conversion. The length limits in the summaries are not enforced here, so callers or
''' storage must keep to them.
''' </summary>
Public Class ClassFeeRoadBridge

    ''' <summary>
    ''' These are backing fields for the properties below. Each is named after its property with the
    ''' Value suffix, and code in this class writes them only through the constructor or the
    ''' setters.
    ''' </summary>
    Private driverZhengShuValue As String
    Private driverNameValue As String
    Private vehicleNoValue As String
    Private snValue As Integer
    Private vehicleSnValue As Integer
    Private driverIdValue As Integer
    Private feeStationValue As String
    Private feeDateValue As Date
    Private feeValue As Decimal
    Private feeDescValue As String
    Private feePhotoValue As String
    Private currentTaskValue As String
    Private batchManValue As String
    Private createManValue As Integer
    Private memoValue As String
    Private createDateValue As Date
    Private totalFeeValue As Decimal

    ''' <summary>
    ''' The defaults are assigned through the property setters rather than the fields directly.
    ''' Strings become empty, identifiers become -1, fee becomes 0 and both dates become the current
    ''' time.
    ''' </summary>
    Public Sub New()
        batchMan = ""
        ' Now is read separately here and for feeDate, so the two dates on a new record can differ
        ' by a few ticks.
        createDate = Now
        ' The starting value for createMan, driverId, sn and vehicleSn is -1, which can't match
        ' any non-negative identifier a caller assigns later.
        createMan = -1
        ' The summary of currentTask says an empty value means the record is not yet batched. So
        ' every new instance starts un-batched until a caller sets it.
        currentTask = ""
        fee = 0D
        feeDate = Now
        feeDesc = ""
        feePhoto = ""
        feeStation = ""
        memo = ""
        driverId = -1
        sn = -1
        vehicleSn = -1
        vehicleNo = ""
        driverName = ""
        driverZhengShu = ""
    End Sub

    ''' <summary>
    ''' The string setters store the value exactly as given, including Nothing. A setter call can
    ''' replace the empty constructor default with Nothing.
    ''' </summary>
    Public Property driverZhengShu As String
        Get
            Return driverZhengShuValue
        End Get
        Set(value As String)
            driverZhengShuValue = value
        End Set
    End Property

    Public Property driverName As String
        Get
            Return driverNameValue
        End Get
        Set(value As String)
            driverNameValue = value
        End Set
    End Property

    Public Property vehicleNo As String
        Get
            Return vehicleNoValue
        End Get
        Set(value As String)
            vehicleNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 序号
    ''' </summary>
    ''' <returns></returns>
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    ''' <summary>
    ''' 该条记录对应的机动车序号
    ''' </summary>
    ''' <returns></returns>
    Public Property vehicleSn As Integer
        Get
            Return vehicleSnValue
        End Get
        Set(value As Integer)
            vehicleSnValue = value
        End Set
    End Property


    ''' <summary>
    ''' 该条记录对应的司机编号
    ''' </summary>
    ''' <returns></returns>
    Public Property driverId As Integer
        Get
            Return driverIdValue
        End Get
        Set(value As Integer)
            driverIdValue = value
        End Set
    End Property

    ''' <summary>
    ''' 收缴费用地点 不超过50字
    ''' </summary>
    ''' <returns></returns>
    Public Property feeStation As String
        Get
            Return feeStationValue
        End Get
        Set(value As String)
            feeStationValue = value
        End Set
    End Property

    ''' <summary>
    ''' 收费时间
    ''' </summary>
    ''' <returns></returns>
    Public Property feeDate As Date
        Get
            Return feeDateValue
        End Get
        Set(value As Date)
            feeDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 高速公路费用（元）
    ''' </summary>
    ''' <returns></returns>
    Public Property fee As Decimal
        Get
            Return feeValue
        End Get
        Set(value As Decimal)
            feeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 收费描述，不超过120字
    ''' </summary>
    ''' <returns></returns>
    Public Property feeDesc As String
        Get
            Return feeDescValue
        End Get
        Set(value As String)
            feeDescValue = value
        End Set
    End Property

    Public Property feePhoto As String
        Get
            Return feePhotoValue
        End Get
        Set(value As String)
            feePhotoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 路桥费，用于查询是否已成单，为空表示未成单
    ''' </summary>
    ''' <returns></returns>
    Public Property currentTask As String
        Get
            Return currentTaskValue
        End Get
        Set(value As String)
            currentTaskValue = value
        End Set
    End Property

    ''' <summary>
    ''' 成单人，仅10位
    ''' </summary>
    ''' <returns></returns>
    Public Property batchMan As String
        Get
            Return batchManValue
        End Get
        Set(value As String)
            batchManValue = value
        End Set
    End Property

    ''' <summary>
    ''' 创建人（也就是收费人）
    ''' </summary>
    ''' <returns></returns>
    Public Property createMan As Integer
        Get
            Return createManValue
        End Get
        Set(value As Integer)
            createManValue = value
        End Set
    End Property

    ''' <summary>
    ''' 备忘录
    ''' </summary>
    ''' <returns></returns>
    Public Property memo As String
        Get
            Return memoValue
        End Get
        Set(value As String)
            memoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 创建时间
    ''' </summary>
    ''' <returns></returns>
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 合计所有费用
    ''' </summary>
    ''' <returns></returns>
    Public Property totalFee As Decimal
        Get
            Return fee
        End Get
        Set(value As Decimal)
            totalFeeValue = value
        End Set
    End Property

End Class
