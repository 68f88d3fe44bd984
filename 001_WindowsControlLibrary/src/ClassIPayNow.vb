''' <summary>
''' Holds the fields of one payment order and its result as a plain data object. Each private
''' backing field is exposed by a property whose getter and setter read and write it directly, with
''' no validation, conversion or side effects. The constructor is the only code that acts on several
''' fields together: it gives every one a defined empty string or zero. Whatever fills or reads the
''' object must therefore enforce lengths, formats and codes itself.
''' </summary>
Public Class ClassIPayNow
    Private payConsumerNameValue As String
    Private bankTypeValue As String
    Private cardTypeValue As String
    ''' <summary>
    ''' Money fields are Long rather than Decimal, so amounts are kept as whole integers in the
    ''' smallest currency unit, like mhtOrderAmt below.
    ''' </summary>
    Private discountAmtValue As Long
    Private oriMhtOrderAmtValue As Long
    Private tradeStatusValue As String
    ''' <summary>
    ''' These initializers run before the constructor body, which then sets funcode and version to
    ''' empty strings. A new instance therefore starts with both empty, and a caller must assign
    ''' them explicitly to get "N001" or "1.0.0".
    ''' </summary>
    Private funcodeValue As String = "N001"
    Private versionValue As String = "1.0.0"
    Private appIdValue As String
    Private mhtOrderNoValue As String
    Private mhtOrderNameValue As String
    Private mhtSubMchIdValue As String
    Private mhtOrderTypeValue As String
    Private mhtCurrencyTypeValue As String
    Private mhtOrderAmtValue As Long
    Private mhtOrderTimeOutValue As Integer
    Private mhtOrderStartTimeValue As String
    Private payTimeValue As String
    Private mhtCharsetValue As String
    Private nowPayOrderNoValue As String
    Private deviceTypeValue As String
    Private payChannelTypeValue As String
    Private channelOrderNoValue As String
    Private payConsumerIdValue As String
    Private mhtReservedValue As String
    Private signTypeValue As String
    Private signatureValue As String

    ''' <summary>
    ''' Resets every field so no string property returns Nothing after construction. Callers can
    ''' still assign Nothing later through any setter, because none of them checks.
    ''' </summary>
    Public Sub New()
        appId = ""
        channelOrderNo = ""
        deviceType = ""
        funcode = ""
        mhtCharset = ""
        mhtCurrencyType = ""
        ' Zero means no amount has been set yet; nothing here stops a zero or negative amount from
        ' being kept later.
        mhtOrderAmt = 0
        mhtOrderName = ""
        mhtOrderNo = ""
        mhtOrderStartTime = ""
        ' The timeout is an Integer while the amounts are Long; this class does not define its
        ' unit.
        mhtOrderTimeOut = 0
        mhtOrderType = ""
        mhtReserved = ""
        mhtSubMchId = ""
        nowPayOrderNo = ""
        payChannelType = ""
        payConsumerId = ""
        payTime = ""
        signature = ""
        signType = ""
        tradeStatus = ""
        version = ""
        payConsumerName = ""
        bankType = ""
        cardType = ""
        discountAmt = 0
        oriMhtOrderAmt = 0
    End Sub

    Public Property payConsumerName As String
        Get
            Return payConsumerNameValue
        End Get
        Set(value As String)
            payConsumerNameValue = value
        End Set
    End Property

    Public Property bankType As String
        Get
            Return bankTypeValue
        End Get
        Set(value As String)
            bankTypeValue = value
        End Set
    End Property

    Public Property cardType As String
        Get
            Return cardTypeValue
        End Get
        Set(value As String)
            cardTypeValue = value
        End Set
    End Property

    Public Property discountAmt As Long
        Get
            Return discountAmtValue
        End Get
        Set(value As Long)
            discountAmtValue = value
        End Set
    End Property

    Public Property oriMhtOrderAmt As Long
        Get
            Return oriMhtOrderAmtValue
        End Get
        Set(value As Long)
            oriMhtOrderAmtValue = value
        End Set
    End Property

    '订单状态. 0=成功，-1=失败，N=超时；如果最终结果未知（如超时状况）,交易状态默认是失败
    Public Property tradeStatus As String
        Get
            ' The status is held as text, so comparisons must use the string codes in the comment
            ' above, such as "0" or "-1", not numbers. An empty string after construction matches
            ' none of those codes.
            Return tradeStatusValue
        End Get
        Set(value As String)
            tradeStatusValue = value
        End Set
    End Property

    Public Property funcode As String
        Get
            Return funcodeValue
        End Get
        Set(value As String)
            funcodeValue = value
        End Set
    End Property

    Public Property version As String
        Get
            Return versionValue
        End Get
        Set(value As String)
            versionValue = value
        End Set
    End Property

    Public Property appId As String
        Get
            Return appIdValue
        End Get
        Set(value As String)
            appIdValue = value
        End Set
    End Property

    '商户订单号. 32字符以内
    Public Property mhtOrderNo As String
        Get
            Return mhtOrderNoValue
        End Get
        Set(value As String)
            ' The 32-character limit in the comment above is not checked here, so a longer value
            ' is stored unchanged.
            mhtOrderNoValue = value
        End Set
    End Property

    Public Property mhtOrderName As String
        Get
            Return mhtOrderNameValue
        End Get
        Set(value As String)
            mhtOrderNameValue = value
        End Set
    End Property

    Public Property mhtSubMchId As String
        Get
            Return mhtSubMchIdValue
        End Get
        Set(value As String)
            mhtSubMchIdValue = value
        End Set
    End Property

    'ZF01：普通商品订单 ZF02：虚拟商品订单 ZF03：叮咚批销订单 ZF04：行业订单 	二维码 必须
    Public Property mhtOrderType As String
        Get
            Return mhtOrderTypeValue
        End Get
        Set(value As String)
            mhtOrderTypeValue = value
        End Set
    End Property

    '币种：固定 'CNY' =人民币
    Public Property mhtCurrencyType As String
        Get
            Return mhtCurrencyTypeValue
        End Get
        Set(value As String)
            mhtCurrencyTypeValue = value
        End Set
    End Property

    '订单金额，整数，以分为单位
    Public Property mhtOrderAmt As Long
        Get
            Return mhtOrderAmtValue
        End Get
        Set(value As Long)
            ' Worked example: an order of 12.34 in the main currency unit is stored as 1234, since
            ' the value is counted in hundredths. Nothing here links this value to discountAmt or
            ' oriMhtOrderAmt; any relation between them is up to the caller.
            mhtOrderAmtValue = value
        End Set
    End Property

    Public Property mhtOrderTimeOut As Integer
        Get
            Return mhtOrderTimeOutValue
        End Get
        Set(value As Integer)
            mhtOrderTimeOutValue = value
        End Set
    End Property

    Public Property mhtOrderStartTime As String
        Get
            Return mhtOrderStartTimeValue
        End Get
        Set(value As String)
            mhtOrderStartTimeValue = value
        End Set
    End Property

    Public Property payTime As String
        Get
            Return payTimeValue
        End Get
        Set(value As String)
            payTimeValue = value
        End Set
    End Property

    Public Property mhtCharset As String
        Get
            Return mhtCharsetValue
        End Get
        Set(value As String)
            mhtCharsetValue = value
        End Set
    End Property

    Public Property nowPayOrderNo As String
        Get
            Return nowPayOrderNoValue
        End Get
        Set(value As String)
            nowPayOrderNoValue = value
        End Set
    End Property

    Public Property deviceType As String
        Get
            Return deviceTypeValue
        End Get
        Set(value As String)
            deviceTypeValue = value
        End Set
    End Property

    '	渠道类型 微信:13,支付宝:05
    Public Property payChannelType As String
        Get
            Return payChannelTypeValue
        End Get
        Set(value As String)
            ' Channel codes are strings such as "13" or "05". Keeping the leading zero depends on
            ' storing them as text rather than as numbers.
            payChannelTypeValue = value
        End Set
    End Property

    Public Property channelOrderNo As String
        Get
            Return channelOrderNoValue
        End Get
        Set(value As String)
            channelOrderNoValue = value
        End Set
    End Property

    Public Property payConsumerId As String
        Get
            Return payConsumerIdValue
        End Get
        Set(value As String)
            payConsumerIdValue = value
        End Set
    End Property

    Public Property mhtReserved As String
        Get
            Return mhtReservedValue
        End Get
        Set(value As String)
            mhtReservedValue = value
        End Set
    End Property

    Public Property signType As String
        Get
            Return signTypeValue
        End Get
        Set(value As String)
            ' The sign type is only stored; no code in this class uses it to produce or check a
            ' signature.
            signTypeValue = value
        End Set
    End Property

    Public Property signature As String
        Get
            Return signatureValue
        End Get
        Set(value As String)
            ' The signature is kept exactly as assigned. Changing any other property afterwards
            ' does not update or clear it.
            signatureValue = value
        End Set
    End Property
End Class
