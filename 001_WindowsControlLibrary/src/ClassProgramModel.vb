''' <summary>
''' Plain data holder for one program row. Each property wraps a private backing field with no
''' validation. The constructor fills defaults, so a fresh instance has empty strings, -1
''' identifiers and the current time instead of Nothing. ClassProgramModelManager fills these
''' properties from a data reader and reads them back to build INSERT and UPDATE text. In that
''' manager, only the temporary-table reader sets oprState.
''' </summary>
Public Class ClassProgramModel
    ''' <summary>
    ''' The constructor never assigns this, so it holds the enum's zero value until the caller or
    ''' GetClassFromReaderTmp sets it.
    ''' </summary>
    Private oprStateValue As EnumDatabaseOprState
    Private centersnValue As Integer
    Private snValue As Integer
    Private createDateValue As Date
    ''' <summary>
    ''' Dates and times are kept as free text, not Date values; the manager trims them and writes
    ''' them straight into quoted SQL literals.
    ''' </summary>
    Private beginDateValue As String
    Private endDateValue As String
    Private beginTimeValue As String
    Private endTimeValue As String
    Private displayContentValue As String
    Private stayTimeValue As Integer
    Private displayTypeValue As EnumProgramDisplayType
    Private msgNameValue As String
    Private msgTypeValue As EnumProgramMsgType
    Private PriorityValue As EnumProgramPriority
    ''' <summary>
    ''' The initializer is redundant with the constructor, which sets memo to "" again.
    ''' </summary>
    Private memoValue As String = ""

    Public Sub New()
        ' Empty strings rather than Nothing, so a new instance can be inserted as-is and every
        ' text column receives an empty quoted value.
        beginDate = ""
        beginTime = ""
        ' -1 marks both identifiers as not yet stored. Insert never sends sn, so a saved instance
        ' still carries -1 until it is read back from the table.
        centersn = -1
        ' Insert writes this Date as text in the current culture's format. Update ignores it and
        ' stamps the current time instead.
        createDate = Now
        displayContent = ""
        displayType = EnumProgramDisplayType.文本
        endDate = ""
        endTime = ""
        memo = ""
        msgName = ""
        msgType = EnumProgramMsgType.默认信息
        Priority = EnumProgramPriority.普通
        sn = -1
        stayTime = 0
    End Sub

    ''' <summary>
    ''' Only the temporary-table reader fills this. Insert and Update never write it to
    ''' programModel.
    ''' </summary>
    Public Property oprState As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    '项目代码
    Public Property centersn As Integer
        Get
            Return centersnValue
        End Get
        Set(ByVal value As Integer)
            centersnValue = value
        End Set
    End Property

    '信息代码
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

    '编辑日期
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    '起始日期
    Public Property beginDate As String
        Get
            Return beginDateValue
        End Get
        Set(ByVal value As String)
            beginDateValue = value
        End Set
    End Property

    '截止时间
    Public Property endDate As String
        Get
            Return endDateValue
        End Get
        Set(ByVal value As String)
            endDateValue = value
        End Set
    End Property

    '起始时间
    Public Property beginTime As String
        Get
            Return beginTimeValue
        End Get
        Set(ByVal value As String)
            beginTimeValue = value
        End Set
    End Property

    '截至时间
    Public Property endTime As String
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As String)
            endTimeValue = value
        End Set
    End Property

    '显示内容
    Public Property displayContent As String
        Get
            Return displayContentValue
        End Get
        Set(ByVal value As String)
            displayContentValue = value
        End Set
    End Property

    '停留时间(单位秒)
    Public Property stayTime As Integer
        Get
            Return stayTimeValue
        End Get
        Set(ByVal value As Integer)
            stayTimeValue = value
        End Set
    End Property

    '显示类型(A文本、B图片、C双行、D四行、G滚动图片、H交通灯,I道闸，按道闸上键开，按下键关K发卡器、L超速监测)
    Public Property displayType As EnumProgramDisplayType
        Get
            Return displayTypeValue
        End Get
        Set(ByVal value As EnumProgramDisplayType)
            displayTypeValue = value
        End Set
    End Property

    '信息名称
    Public Property msgName As String
        Get
            Return msgNameValue
        End Get
        Set(ByVal value As String)
            msgNameValue = value
        End Set
    End Property

    '信息类型 (A默认信息、B天气信息、C警示信息、D报警信息)
    Public Property msgType As EnumProgramMsgType
        Get
            Return msgTypeValue
        End Get
        Set(ByVal value As EnumProgramMsgType)
            msgTypeValue = value
        End Set
    End Property

    '优先级(高、中、低)
    Public Property Priority As EnumProgramPriority
        Get
            Return PriorityValue
        End Get
        Set(ByVal value As EnumProgramPriority)
            PriorityValue = value
        End Set
    End Property

    '说明
    Public Property memo As String
        Get
            Return memoValue
        End Get
        Set(ByVal value As String)
            memoValue = value
        End Set
    End Property

End Class
