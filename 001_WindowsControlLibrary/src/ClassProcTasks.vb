''' <summary>
''' Holds one planned task as a serializable set of properties: identity (taskNo, taskIndex,
''' taskName), the planned window from taskBeginDate to taskEndDate, actual begin and end times,
''' staffing, the owning organisation, two file names and a currentState of EnumHumanActFlowNode.
''' Every property is a plain get/set over its private backing field with no checks, so values stay
''' exactly as callers set them. The constructor gives each field an empty string, zero or the
''' current time. IsCorrectTime is the only other logic, testing a moment against the planned
''' window.
''' </summary>
<System.Serializable()>
Public Class ClassProcTasks
    ''' <summary>
    ''' Gives every field a defined value so a fresh object has no null strings. Each Now call reads
    ''' the clock separately, so the date fields can differ by a few ticks. Because begin and end
    ''' are both set to about the same instant, the planned window is nearly empty until callers
    ''' assign real dates.
    ''' </summary>
    Public Sub New()
        belongTo = ""
        createDate = Now
        createMan = ""
        orgCode = ""
        pc = 0
        pcDesc = ""
        resources = ""
        taskBeginDate = Now
        taskDesc = ""
        taskEndDate = Now
        taskName = ""
        ' Builds a default task number from the clock, to the second, as fourteen digits with the
        ' year first, so these numbers sort in creation order. Two objects created within the same
        ' second get the same taskNo unless the caller replaces it.
        taskNo = Now.ToString("yyyyMMddHHmmss")
        taskIndex = 0
        actBeginDate = Now
        actEndDate = Now
        manager = ""
        personCount = 0
        personList = ""
        ' Starts in the 未知 node until the flow assigns a real state.
        currentState = EnumHumanActFlowNode.未知
        beiMianFileName = ""
        zhengMianFileName = ""
    End Sub

    Private zhengMianFileNameValue As String
    Public Property zhengMianFileName() As String
        Get
            Return zhengMianFileNameValue
        End Get
        Set(ByVal value As String)
            zhengMianFileNameValue = value
        End Set
    End Property

    Private beiMianFileNameValue As String
    Public Property beiMianFileName() As String
        Get
            Return beiMianFileNameValue
        End Get
        Set(ByVal value As String)
            beiMianFileNameValue = value
        End Set
    End Property

    Private currentStateValue As EnumHumanActFlowNode
    Public Property currentState() As EnumHumanActFlowNode
        Get
            Return currentStateValue
        End Get
        Set(ByVal value As EnumHumanActFlowNode)
            currentStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' personList is free text and personCount is a separate integer; nothing in this class keeps
    ''' the count in step with the list.
    ''' </summary>
    Private personListValue As String
    Public Property personList() As String
        Get
            Return personListValue
        End Get
        Set(ByVal value As String)
            personListValue = value
        End Set
    End Property

    Private personCountValue As Integer
    Public Property personCount() As Integer
        Get
            Return personCountValue
        End Get
        Set(ByVal value As Integer)
            personCountValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when d lies inside the planned window, with both ends included. For example,
    ''' begin 08:00 and end 17:00 give True for 17:00 and False for 17:00:01. The actual begin and
    ''' end dates are not consulted, and if taskEndDate is earlier than taskBeginDate every d gives
    ''' False.
    ''' </summary>
    Function IsCorrectTime(ByVal d As Date) As Boolean
        If d >= taskBeginDate And d <= taskEndDate Then
            Return True
        Else
            Return False
        End If
    End Function

    Private managerValue As String
    Public Property manager() As String
        Get
            Return managerValue
        End Get
        Set(ByVal value As String)
            managerValue = value
        End Set
    End Property

    Private actEndDateValue As Date
    Public Property actEndDate() As Date
        Get
            Return actEndDateValue
        End Get
        Set(ByVal value As Date)
            actEndDateValue = value
        End Set
    End Property

    Private actBeginDateValue As Date
    Public Property actBeginDate() As Date
        Get
            Return actBeginDateValue
        End Get
        Set(ByVal value As Date)
            actBeginDateValue = value
        End Set
    End Property

    Private pcDescValue As String
    Public Property pcDesc() As String
        Get
            Return pcDescValue
        End Get
        Set(ByVal value As String)
            pcDescValue = value
        End Set
    End Property

    Private pcValue As Integer
    Public Property pc() As Integer
        Get
            Return pcValue
        End Get
        Set(ByVal value As Integer)
            pcValue = value
        End Set
    End Property

    Private orgCodeValue As String
    Public Property orgCode() As String
        Get
            Return orgCodeValue
        End Get
        Set(ByVal value As String)
            orgCodeValue = value
        End Set
    End Property

    Private belongToValue As String
    Public Property belongTo() As String
        Get
            Return belongToValue
        End Get
        Set(ByVal value As String)
            belongToValue = value
        End Set
    End Property

    Private resourcesValue As String
    Public Property resources() As String
        Get
            Return resourcesValue
        End Get
        Set(ByVal value As String)
            resourcesValue = value
        End Set
    End Property

    Private createManValue As String
    Public Property createMan() As String
        Get
            Return createManValue
        End Get
        Set(ByVal value As String)
            createManValue = value
        End Set
    End Property

    Private createDateValue As Date
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    Private taskEndDateValue As Date
    Public Property taskEndDate() As Date
        Get
            Return taskEndDateValue
        End Get
        Set(ByVal value As Date)
            taskEndDateValue = value
        End Set
    End Property

    Private taskBeginDateValue As Date
    Public Property taskBeginDate() As Date
        Get
            Return taskBeginDateValue
        End Get
        Set(ByVal value As Date)
            taskBeginDateValue = value
        End Set
    End Property

    Private taskDescValue As String
    Public Property taskDesc() As String
        Get
            Return taskDescValue
        End Get
        Set(ByVal value As String)
            taskDescValue = value
        End Set
    End Property

    Private taskNameValue As String
    Public Property taskName() As String
        Get
            Return taskNameValue
        End Get
        Set(ByVal value As String)
            taskNameValue = value
        End Set
    End Property

    Private taskNoValue As String
    Public Property taskNo() As String
        Get
            Return taskNoValue
        End Get
        Set(ByVal value As String)
            taskNoValue = value
        End Set
    End Property

    '计划中的序号,从1开始排列
    Private taskIndexValue As Integer
    ''' <summary>
    ''' The constructor leaves this at 0, so a task gets its place in the plan only when a caller
    ''' assigns it.
    ''' </summary>
    Public Property taskIndex() As Integer
        Get
            Return taskIndexValue
        End Get
        Set(ByVal value As Integer)
            taskIndexValue = value
        End Set
    End Property

End Class
