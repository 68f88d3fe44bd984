' Plain property containers for a sensor work-state report. A detail record describes one period
' in one work state. A total record inherits every detail field and also owns a list of detail
' records. No member computes anything except sTime, whose text is derived from iTime on each
' read.
Imports NetLibrary

''' <summary>
''' A total can be used wherever a detail is expected. Its list starts empty rather than Nothing,
''' and the setter stores the reference it is given.
''' </summary>
Public Class ClassSensorWorkStateReportTotal
    Inherits ClassSensorWorkStateReportDetail

    Private detailListValue As List(Of ClassSensorWorkStateReportDetail) = New List(Of ClassSensorWorkStateReportDetail)
    Property detailList() As List(Of ClassSensorWorkStateReportDetail)
        Set(ByVal value As List(Of ClassSensorWorkStateReportDetail))
            detailListValue = value
        End Set
        Get
            Return detailListValue
        End Get
    End Property
End Class

Public Class ClassSensorWorkStateReportDetail
    ''' <summary>
    ''' Both message fields start as new ClassSendMsg instances, so a freshly built record never
    ''' returns Nothing for them.
    ''' </summary>
    Private endSmValue As ClassSendMsg = New ClassSendMsg
    Property endSm() As ClassSendMsg
        Set(ByVal value As ClassSendMsg)
            endSmValue = value
        End Set
        Get
            Return endSmValue
        End Get
    End Property

    Private startSmValue As ClassSendMsg = New ClassSendMsg
    Property startSm() As ClassSendMsg
        Set(ByVal value As ClassSendMsg)
            startSmValue = value
        End Set
        Get
            Return startSmValue
        End Get
    End Property

    ''' <summary>
    ''' The address and vehicle strings start empty instead of Nothing.
    ''' </summary>
    Private endAddrValue As String = ""
    Property endAddr() As String
        Set(ByVal value As String)
            endAddrValue = value
        End Set
        Get
            Return endAddrValue
        End Get
    End Property

    Private addrValue As String = ""
    Property addr() As String
        Set(ByVal value As String)
            addrValue = value
        End Set
        Get
            Return addrValue
        End Get
    End Property

    Private vehicleNoValue As String = ""
    Property vehicleNo() As String
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
        Get
            Return vehicleNoValue
        End Get
    End Property

    ''' <summary>
    ''' The oil, oilAdd and distance figures start at 0 until they are assigned.
    ''' </summary>
    Private oilValue As Decimal
    Property oil() As Decimal
        Set(ByVal value As Decimal)
            oilValue = value
        End Set
        Get
            Return oilValue
        End Get
    End Property

    Private oilAddValue As Decimal
    Property oilAdd() As Decimal
        Set(ByVal value As Decimal)
            oilAddValue = value
        End Set
        Get
            Return oilAddValue
        End Get
    End Property

    Private distanceValue As Decimal
    Property distance() As Decimal
        Set(ByVal value As Decimal)
            distanceValue = value
        End Set
        Get
            Return distanceValue
        End Get
    End Property

    Private sTimeValue As String
    Public Property sTime() As String
        Set(ByVal value As String)
            sTimeValue = value
        End Set
        Get
            ' The getter formats iTime through ModuleDate.ConvertSecondToHourStrChinese each time,
            ' so the text always follows the current iTime.
            Return ModuleDate.ConvertSecondToHourStrChinese(iTime)
        End Get
    End Property

    ''' <summary>
    ''' This is the number that sTime formats for display.
    ''' </summary>
    Private iTimeValue As Integer
    Public Property iTime() As Integer
        Set(ByVal value As Integer)
            iTimeValue = value
        End Set
        Get
            Return iTimeValue
        End Get
    End Property

    ''' <summary>
    ''' workState and sensorType hold the enum member with value 0 until they are set.
    ''' </summary>
    Private workStateValue As EnumWorkState
    Public Property workState() As EnumWorkState
        Set(ByVal value As EnumWorkState)
            workStateValue = value
        End Set
        Get
            Return workStateValue
        End Get
    End Property


    ''' <summary>
    ''' Both dates start at Now when the record is constructed, so an unset range has begin and end
    ''' nearly equal rather than DateTime.MinValue.
    ''' </summary>
    Private endDateValue As DateTime = Now
    Public Property endDate() As DateTime
        Set(ByVal value As DateTime)
            endDateValue = value
        End Set
        Get
            Return endDateValue
        End Get
    End Property

    Private beginDateValue As DateTime = Now
    Public Property beginDate() As DateTime
        Set(ByVal value As DateTime)
            beginDateValue = value
        End Set
        Get
            Return beginDateValue
        End Get
    End Property

    Private sensorTypeValue As EnumWorkStateSensorType
    Public Property sensorType() As EnumWorkStateSensorType
        Set(ByVal value As EnumWorkStateSensorType)
            sensorTypeValue = value
        End Set
        Get
            Return sensorTypeValue
        End Get
    End Property
End Class
