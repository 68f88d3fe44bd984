' Holds one taxi company's settings, contact details and validity dates, and converts the record
' to and from a comma-separated line. ToString writes 15 fields in a fixed order. FromStr reads
' them back by position in that same order, so the two methods must change together. Date fields
' are written through ConvertDateToUtcMs and read back through GetDateFromUtcMs. The two booleans
' go through ConvertBooleanToByte and ConvertByteToBoolean. callCount, the three accept/reverse
' flags, taxiCallMode, payMode, microMsgLink and aliPayLink are not part of that line, so they
' keep whatever value the object already had when a line is read.
Imports NetLibrary
Imports CommonDll

Namespace Voice
Public Class ClassTaxiCompanyInfo
    Private _callCount As Integer
    ''' <summary>
    ''' 调用顺序
    ''' </summary>
    Public Property callCount() As Integer
        Get
            Return _callCount
        End Get
        Set(value As Integer)
            _callCount = value
        End Set
    End Property
    ''' <summary>
    ''' This flag and the next two are plain stored values. They are not written by ToString or read
    ''' by FromStr, so a string round trip does not carry them.
    ''' </summary>
    Private isEnableLoadOffAcceptValue As Boolean
    Public Property isEnableLoadOffAccept() As Boolean
        Get
            Return isEnableLoadOffAcceptValue
        End Get
        Set(ByVal value As Boolean)
            isEnableLoadOffAcceptValue = value
        End Set
    End Property

    Private isLoadOnReverseValue As Boolean
    Public Property isLoadOnReverse() As Boolean
        Get
            Return isLoadOnReverseValue
        End Get
        Set(ByVal value As Boolean)
            isLoadOnReverseValue = value
        End Set
    End Property

    Private isEnableDisplayAcceptValue As Boolean
    Public Property isEnableDisplayAccept() As Boolean
        Get
            Return isEnableDisplayAcceptValue
        End Get
        Set(ByVal value As Boolean)
            isEnableDisplayAcceptValue = value
        End Set
    End Property

    Private companyNameValue As String
    ''' <summary>
    ''' 企业名称
    ''' </summary>
    Public Property companyName() As String
        Get
            Return companyNameValue
        End Get
        Set(ByVal value As String)
            companyNameValue = value
        End Set
    End Property

    Private shortNameValue As String
    ''' <summary>
    ''' 企业简称，一般是公司首字母的缩写
    ''' </summary>
    Public Property shortName() As String
        Get
            Return shortNameValue
        End Get
        Set(ByVal value As String)
            shortNameValue = value
        End Set
    End Property

    Private companyIDValue As String
    ''' <summary>
    ''' 公司编号
    ''' </summary>
    Public Property companyID() As String
        Get
            Return companyIDValue
        End Get
        Set(ByVal value As String)
            companyIDValue = value
        End Set
    End Property

    Private servicePhoneValue As String
    ''' <summary>
    ''' 企业调度员的热线电话
    ''' </summary>
    Public Property servicePhone() As String
        Get
            Return servicePhoneValue
        End Get
        Set(ByVal value As String)
            servicePhoneValue = value
        End Set
    End Property

    Private servicePhone2Value As String
    ''' <summary>
    ''' 服务电话2
    ''' </summary>
    Public Property servicePhone2() As String
        Get
            Return servicePhone2Value
        End Get
        Set(ByVal value As String)
            servicePhone2Value = value
        End Set
    End Property

    Private addrValue As String
    ''' <summary>
    ''' 地址
    ''' </summary>
    Public Property addr() As String
        Get
            Return addrValue
        End Get
        Set(ByVal value As String)
            addrValue = value
        End Set
    End Property

    Private contactManValue As String
    ''' <summary>
    ''' 联系人
    ''' </summary>
    Public Property contactMan() As String
        Get
            Return contactManValue
        End Get
        Set(ByVal value As String)
            contactManValue = value
        End Set
    End Property

    Private contactManPhoneValue As String
    ''' <summary>
    ''' 联系人电话
    ''' </summary>
    Public Property contactManPhone() As String
        Get
            Return contactManPhoneValue
        End Get
        Set(ByVal value As String)
            contactManPhoneValue = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to -1, not 0. It is the only numeric field in the comma-separated
    ''' line and sits at position 8 (zero-based).
    ''' </summary>
    Private feiValue As Double
    ''' <summary>
    ''' 费
    ''' </summary>
    Public Property fei() As Double
        Get
            Return feiValue
        End Get
        Set(ByVal value As Double)
            feiValue = value
        End Set
    End Property

    Private isSendSmsValue As Boolean
    ''' <summary>
    ''' 是否发送短信
    ''' </summary>
    Public Property isSendSms() As Boolean
        Get
            Return isSendSmsValue
        End Get
        Set(ByVal value As Boolean)
            isSendSmsValue = value
        End Set
    End Property

    ''' <summary>
    ''' The initializer and the constructor both assign Now, so a new record starts with its four
    ''' dates at roughly its creation time.
    ''' </summary>
    Private beginDateValue As DateTime = Now
    ''' <summary>
    ''' 开始日期
    ''' </summary>
    Public Property beginDate() As DateTime
        Get
            Return beginDateValue
        End Get
        Set(ByVal value As DateTime)
            beginDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the DateTime to a string in the current culture's format. In the setter,
    ''' beginDate is passed ByRef to TryParse, so VB writes the parsed value back to the property.
    ''' On failure that is DateTime.MinValue, which the Else branch then replaces with Now. For
    ''' example, "abc" sets beginDate to the current time rather than raising an error.
    ''' </summary>
    Public Property beginDateStr() As String
        Get
            Return beginDate
        End Get
        Set(ByVal value As String)
            Dim success As Boolean = DateTime.TryParse(value, beginDate)
            If success Then
                beginDate = CDate(value)
            Else
                beginDate = Now
            End If
        End Set
    End Property

    Private endDateValue As DateTime = Now
    ''' <summary>
    ''' 结束日期
    ''' </summary>
    Public Property endDate() As DateTime
        Get
            Return endDateValue
        End Get
        Set(ByVal value As DateTime)
            endDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Same parse-or-Now pattern as beginDateStr, applied to endDate.
    ''' </summary>
    Public Property endDateStr() As String
        Get
            Return endDate
        End Get
        Set(ByVal value As String)
            Dim success As Boolean = DateTime.TryParse(value, endDate)
            If success Then
                endDate = CDate(value)
            Else
                endDate = Now
            End If
        End Set
    End Property

    Private createDateValue As DateTime = Now
    ''' <summary>
    ''' 创建日期
    ''' </summary>
    Public Property createDate() As DateTime
        Get
            Return createDateValue
        End Get
        Set(ByVal value As DateTime)
            createDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Same parse-or-Now pattern as beginDateStr, applied to createDate.
    ''' </summary>
    Public Property createDateStr() As String
        Get
            Return createDate
        End Get
        Set(ByVal value As String)
            Dim success As Boolean = DateTime.TryParse(value, createDate)
            If success Then
                createDate = CDate(value)
            Else
                createDate = Now
            End If
        End Set
    End Property

    Private updateDateValue As DateTime = Now
    ''' <summary>
    ''' 修改日期
    ''' </summary>
    Public Property updateDate() As DateTime
        Get
            Return updateDateValue
        End Get
        Set(ByVal value As DateTime)
            updateDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Same parse-or-Now pattern as beginDateStr, applied to updateDate.
    ''' </summary>
    Public Property updateDateStr() As String
        Get
            Return updateDate
        End Get
        Set(ByVal value As String)
            Dim success As Boolean = DateTime.TryParse(value, updateDate)
            If success Then
                updateDate = CDate(value)
            Else
                updateDate = Now
            End If
        End Set
    End Property

    Private isEnableValue As Boolean
    ''' <summary>
    ''' 是否有效
    ''' </summary>
    Public Property isEnable() As Boolean
        Get
            Return isEnableValue
        End Get
        Set(ByVal value As Boolean)
            isEnableValue = value
        End Set
    End Property

    ''' <summary>
    ''' 呼叫方式
    ''' </summary>
    Private taxiCallModeValue As EnumTaxiCompanyCallMode
    ''' <summary>
    ''' The constructor does not assign this, so it starts at the enum's zero value. It is not
    ''' carried by ToString/FromStr.
    ''' </summary>
    Public Property taxiCallMode() As EnumTaxiCompanyCallMode
        Get
            Return taxiCallModeValue
        End Get
        Set(ByVal value As EnumTaxiCompanyCallMode)
            taxiCallModeValue = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to 现金交易. Like taxiCallMode, it is excluded from the string form.
    ''' </summary>
    Private payModeValue As EnumTaxiPayMode
    ''' <summary>
    ''' 付款方式
    ''' </summary>
    Public Property payMode() As EnumTaxiPayMode
        Get
            Return payModeValue
        End Get
        Set(ByVal value As EnumTaxiPayMode)
            payModeValue = value
        End Set
    End Property

    Private microMsgLinkValue As String
    ''' <summary>
    ''' 微信关注标识
    ''' </summary>
    Public Property microMsgLink() As String
        Get
            Return microMsgLinkValue
        End Get
        Set(ByVal value As String)
            microMsgLinkValue = value
        End Set
    End Property

    Private aliPayLinkValue As String
    ''' <summary>
    ''' 支付宝通道标识
    ''' </summary>
    Public Property aliPayLink() As String
        Get
            Return aliPayLinkValue
        End Get
        Set(ByVal value As String)
            aliPayLinkValue = value
        End Set
    End Property

    ''' <summary>
    ''' Field order, zero-based: addr 0, beginDate 1, companyID 2, companyName 3, contactMan 4,
    ''' contactManPhone 5, createDate 6, endDate 7, fei 8, isEnable 9, servicePhone 10,
    ''' servicePhone2 11, shortName 12, updateDate 13, isSendSms 14. Text fields must not contain
    ''' commas, because FromStr splits on every comma and any extra comma moves the later fields to
    ''' wrong positions. A Nothing string, such as servicePhone2 after construction, concatenates as
    ''' an empty field.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return addr & "," & ConvertDateToUtcMs(beginDate) & "," & companyID & "," & companyName & "," & contactMan & "," & contactManPhone & "," & ConvertDateToUtcMs(createDate) & "," & ConvertDateToUtcMs(endDate) & "," & fei & "," & ConvertBooleanToByte(isEnable) & "," & servicePhone & "," & servicePhone2 & "," & shortName & "," & ConvertDateToUtcMs(updateDate) & "," & ConvertBooleanToByte(isSendSms)
    End Function

    ''' <summary>
    ''' Split always returns an array of at least one element, so the Nothing check in the array
    ''' overload matters only for callers that pass an array directly. A Nothing recStr raises
    ''' NullReferenceException here.
    ''' </summary>
    Public Function FromStr(ByVal recStr As String) As Boolean
        Dim recArr() As String = recStr.Split(","c)
        Return FromStr(recArr)
    End Function

    ''' <summary>
    ''' Returns False without touching any property when the array is Nothing or has fewer than 15
    ''' elements. Elements beyond index 14 are ignored. Properties are assigned one by one, so if a
    ''' conversion throws part-way, the fields assigned before it keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal recArr() As String) As Boolean
        If recArr Is Nothing Then
            Return False
        End If
        If recArr.Length < 15 Then
            Return False
        End If
        ' posOffset rises by one per field, so each read's index matches that field's position in
        ' ToString.
        Dim posOffset As Integer = 0
        addr = recArr(posOffset) : posOffset += 1
        beginDate = GetDateFromUtcMs(recArr(posOffset)) : posOffset += 1
        companyID = recArr(posOffset) : posOffset += 1
        companyName = recArr(posOffset) : posOffset += 1
        contactMan = recArr(posOffset) : posOffset += 1
        contactManPhone = recArr(posOffset) : posOffset += 1
        createDate = GetDateFromUtcMs(recArr(posOffset)) : posOffset += 1
        endDate = GetDateFromUtcMs(recArr(posOffset)) : posOffset += 1
        ' Assigning a string to a Double relies on VB's implicit conversion in the current
        ' culture. A non-numeric field raises InvalidCastException and stops the read at this
        ' point.
        fei = recArr(posOffset) : posOffset += 1
        isEnable = ConvertByteToBoolean(recArr(posOffset)) : posOffset += 1
        servicePhone = recArr(posOffset) : posOffset += 1
        servicePhone2 = recArr(posOffset) : posOffset += 1
        shortName = recArr(posOffset) : posOffset += 1
        updateDate = GetDateFromUtcMs(recArr(posOffset)) : posOffset += 1
        isSendSms = ConvertByteToBoolean(recArr(posOffset)) : posOffset += 1
        Return True
    End Function

    ''' <summary>
    ''' Gives every serialized text field except servicePhone2 an empty string, so ToString does not
    ''' emit Nothing for them. servicePhone2, callCount, the three accept/reverse flags and
    ''' taxiCallMode keep their type defaults.
    ''' </summary>
    Sub New()
        addr = ""
        beginDate = Now
        companyID = ""
        companyName = ""
        contactMan = ""
        contactManPhone = ""
        createDate = Now
        endDate = Now
        fei = -1
        isEnable = False
        isSendSms = False
        servicePhone = ""
        shortName = ""
        updateDate = Now
        microMsgLink = ""
        aliPayLink = ""
        payMode = EnumTaxiPayMode.现金交易
    End Sub
End Class
End Namespace
