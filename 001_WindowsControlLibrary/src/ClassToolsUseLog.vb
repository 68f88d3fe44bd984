''' <summary>
''' Holds one tool-usage log record as a plain data object: each property simply reads or writes its
''' own private backing field, with no validation and no link between properties. The only logic is
''' in the constructor, which sets known starting values. Integer ids start at -1, strings start
''' empty, both dates start at the current time, enum fields start at their 未知 member, and flags and
''' counters start at false or zero. Code that fills a record from storage or from user input
''' overwrites these defaults through the public properties.
''' </summary>
Public Class ClassToolsUseLog

    ''' <summary>
    ''' Backing fields are only reached through their matching properties below, so any future check
    ''' or conversion belongs in the setters.
    ''' </summary>
    Private frequencyValue As Integer
    Private isPickMoreValue As Boolean
    Private toolsSnValue As Integer
    Private toolsNameValue As String
    Private flowIndexValue As Integer
    Private flowNodeValue As EnumHumanActFlowNode
    Private logTypeValue As EnumToolsUseLogType
    Private actAmountValue As Decimal
    Private snValue As Integer
    Private cardIdValue As String
    Private actDateValue As Date
    Private actDirectionValue As EnumToolsActDirection
    Private usePersonValue As String
    Private purposeValue As String
    Private createDateValue As Date
    Private doorNameValue As String
    Private ddsSnValue As Integer
    Private isOverDateValue As Boolean

    ''' <summary>
    ''' Assigns through the properties, not the fields, so any logic later added to a setter also
    ''' runs for these defaults.
    ''' </summary>
    Public Sub New()
        ' Strings start as "" rather than Nothing, so callers can call string methods on a new
        ' record without null checks.
        cardId = ""
        ' createDate and actDate each read Now separately, so on a fresh record they can differ by
        ' a few ticks.
        createDate = Now
        ' -1 marks ids that were never assigned (ddsSn, sn, toolsSn), which keeps them apart from
        ' any real id of zero or more.
        ddsSn = -1
        doorName = ""
        actDate = Now
        ' logType is the only enum property not set here, so it keeps the value of its enum's zero
        ' member.
        actDirection = EnumToolsActDirection.未知
        purpose = ""
        sn = -1
        usePerson = ""
        ' actAmount, flowIndex and frequency start at zero, not at the -1 marker used for the id
        ' fields.
        actAmount = 0
        flowIndex = 0
        flowNode = EnumHumanActFlowNode.未知
        toolsName = ""
        toolsSn = -1
        isOverDate = False
        isPickMore = False
        frequency = 0
    End Sub

#Region "attribute"
    ''' <summary>
    ''' Plain stored counter; nothing in this class increments it or checks its range.
    ''' </summary>
    Public Property frequency As Integer
        Get
            Return frequencyValue
        End Get
        Set(value As Integer)
            frequencyValue = value
        End Set
    End Property

    Public Property isPickMore As Boolean
        Get
            Return isPickMoreValue
        End Get
        Set(value As Boolean)
            isPickMoreValue = value
        End Set
    End Property
#End Region

#Region "Logic Attributes"

    ' 工具设备编号（Tool ID）
    Public Property toolsSn As Integer
        Get
            Return toolsSnValue
        End Get
        Set(value As Integer)
            toolsSnValue = value
        End Set
    End Property

    ' 工具设备名称（Tool Name）
    Public Property toolsName As String
        Get
            Return toolsNameValue
        End Get
        Set(value As String)
            toolsNameValue = value
        End Set
    End Property

    ' 流程序号（Process Sequence Number）
    Public Property flowIndex As Integer
        Get
            Return flowIndexValue
        End Get
        Set(value As Integer)
            flowIndexValue = value
        End Set
    End Property

    ' 流程设备节点（Process Node）
    Public Property flowNode As EnumHumanActFlowNode
        Get
            Return flowNodeValue
        End Get
        Set(value As EnumHumanActFlowNode)
            flowNodeValue = value
        End Set
    End Property

    ' 日志类型（Log Type）
    Public Property logType As EnumToolsUseLogType
        Get
            Return logTypeValue
        End Get
        Set(value As EnumToolsUseLogType)
            logTypeValue = value
        End Set
    End Property

    ' 金额（Amount）
    Public Property actAmount As Decimal
        Get
            Return actAmountValue
        End Get
        Set(value As Decimal)
            actAmountValue = value
        End Set
    End Property

    ' 唯一序号（Unique ID）
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    Public Property cardId As String
        Get
            Return cardIdValue
        End Get
        Set(value As String)
            cardIdValue = value
        End Set
    End Property

    ' 打卡时间（Action Time）
    Public Property actDate As Date
        Get
            Return actDateValue
        End Get
        Set(value As Date)
            actDateValue = value
        End Set
    End Property

    ' 打卡方向（Action Direction）
    Public Property actDirection As EnumToolsActDirection
        Get
            Return actDirectionValue
        End Get
        Set(value As EnumToolsActDirection)
            actDirectionValue = value
        End Set
    End Property

    ' 使用人员（Tool User）
    Public Property usePerson As String
        Get
            Return usePersonValue
        End Get
        Set(value As String)
            usePersonValue = value
        End Set
    End Property

    ' 使用目的（Usage Purpose）
    Public Property purpose As String
        Get
            Return purposeValue
        End Get
        Set(value As String)
            purposeValue = value
        End Set
    End Property

    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    Public Property doorName As String
        Get
            Return doorNameValue
        End Get
        Set(value As String)
            doorNameValue = value
        End Set
    End Property

    Public Property ddsSn As Integer
        Get
            Return ddsSnValue
        End Get
        Set(value As Integer)
            ddsSnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Plain stored flag; nothing here compares any date to set it, so whoever fills the record
    ''' must set it.
    ''' </summary>
    Public Property isOverDate As Boolean
        Get
            Return isOverDateValue
        End Get
        Set(value As Boolean)
            isOverDateValue = value
        End Set
    End Property
#End Region

End Class
