''' <summary>
''' Holds the fields of one fee record as plain get and set properties, with two reads derived from
''' other fields: dateStr formats wxDate and totalFee returns wxFee. No method checks or links the
''' other fields. The constructor gives eight text properties an empty string, both dates the
''' current time, three integer identifiers -1 and wxType its 正常维修 value. Anything it skips, such as
''' maintenancePeriod, keeps the language default.
''' </summary>
Public Class ClassFeeWeiXiu

#Region "  属性定义"

    ''' <summary>
    ''' Reading builds the text from wxDate with the pattern yyyy年MM月dd日, a four-digit year and a
    ''' zero-padded month and day, so month 3 prints as 03. The setter's value goes to dateStrValue,
    ''' which this getter does not consult.
    ''' </summary>
    Property dateStr() As String
        Get
            Return Me.wxDate.ToString("yyyy年MM月dd日")
        End Get
        Set(ByVal value As String)
            dateStrValue = value
        End Set
    End Property
    Private dateStrValue As String
    ''' <summary>
    ''' The constructor does not assign this, so it starts at Integer's default of 0.
    ''' </summary>
    Property maintenancePeriod As Integer
        Set(ByVal value As Integer)
            maintenancePeriodValue = value
        End Set
        Get
            Return maintenancePeriodValue
        End Get
    End Property
    Private maintenancePeriodValue As Integer
    Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property
    Private vehicleNoValue As String
    Property sn As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    Private snValue As Integer
    Property vehicleSn As Integer
        Get
            Return vehicleSnValue
        End Get
        Set(ByVal value As Integer)
            vehicleSnValue = value
        End Set
    End Property
    Private vehicleSnValue As Integer
    Property wxDate As Date
        Set(ByVal value As Date)
            wxDateValue = value
        End Set
        Get
            Return wxDateValue
        End Get
    End Property
    Private wxDateValue As Date
    Property wxAddr As String
        Set(ByVal value As String)
            wxAddrValue = value
        End Set
        Get
            Return wxAddrValue
        End Get
    End Property
    Private wxAddrValue As String
    Property wxContent As String
        Set(ByVal value As String)
            wxContentValue = value
        End Set
        Get
            Return wxContentValue
        End Get
    End Property
    Private wxContentValue As String
    Property wxReason As String
        Set(ByVal value As String)
            wxReasonValue = value
        End Set
        Get
            Return wxReasonValue
        End Get
    End Property
    Private wxReasonValue As String
    ''' <summary>
    ''' Decimal keeps the fee exact in base ten, so amounts such as 0.10 add without binary rounding
    ''' error.
    ''' </summary>
    Property wxFee As Decimal
        Set(ByVal value As Decimal)
            wxFeeValue = value
        End Set
        Get
            Return wxFeeValue
        End Get
    End Property
    Private wxFeeValue As Decimal
    Property wxPhoto As String
        Set(ByVal value As String)
            wxPhotoValue = value
        End Set
        Get
            Return wxPhotoValue
        End Get
    End Property
    Private wxPhotoValue As String
    Property currentTask As String
        Set(ByVal value As String)
            currentTaskValue = value
        End Set
        Get
            Return currentTaskValue
        End Get
    End Property
    Private currentTaskValue As String
    Property wxType() As EnumWeiXiuType
        Get
            Return wxTypeValue
        End Get
        Set(ByVal value As EnumWeiXiuType)
            wxTypeValue = value
        End Set
    End Property
    Private wxTypeValue As EnumWeiXiuType
    Property memo As String
        Set(ByVal value As String)
            memoValue = value
        End Set
        Get
            Return memoValue
        End Get
    End Property
    Private memoValue As String
    Property batchMan As String
        Set(ByVal value As String)
            batchManValue = value
        End Set
        Get
            Return batchManValue
        End Get
    End Property
    Private batchManValue As String
    Property createMan As Integer
        Set(ByVal value As Integer)
            createManValue = value
        End Set
        Get
            Return createManValue
        End Get
    End Property
    Private createManValue As Integer
    Property createDate As Date
        Set(ByVal value As Date)
            createDateValue = value
        End Set
        Get
            Return createDateValue
        End Get
    End Property
    Private createDateValue As Date
    ''' <summary>
    ''' Reading returns wxFee itself, so a wxFee of 150.50 reads back as a totalFee of 150.50.
    ''' Values written through the setter are kept in totalFeeValue, which the getter does not
    ''' report.
    ''' </summary>
    Property totalFee() As Decimal
        Get
            Return wxFee
        End Get
        Set(ByVal value As Decimal)
            totalFeeValue = value
        End Set
    End Property
    Private totalFeeValue As Decimal
#Region "自定义事件"
#End Region
    ''' <summary>
    ''' After construction, the text properties read as empty strings rather than Nothing, so
    ''' callers can concatenate or compare them without a null check.
    ''' </summary>
    Public Sub New()
        Me.batchMan = ""
        ' createDate and wxDate each take Now at construction, so both start at about the same
        ' moment until a caller overwrites them.
        Me.createDate = Now
        Me.currentTask = ""
        Me.memo = ""
        Me.vehicleNo = ""
        Me.wxAddr = ""
        Me.wxContent = ""
        Me.wxDate = Now
        Me.wxFee = 0
        Me.wxPhoto = ""
        Me.wxReason = ""
        Me.wxType = EnumWeiXiuType.正常维修

        ' The three integer identifiers start at -1 rather than Integer's default of 0, so a value
        ' that was never assigned is distinct from a stored zero.
        Me.sn = -1
        Me.vehicleSn = -1
        Me.createMan = -1
        Me.vehicleNo = ""
    End Sub
#End Region


End Class
