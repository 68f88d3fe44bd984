' Holds one transport task as it moves through request, approval, dispatch, driver acknowledgement
' and the driver's trip report. Every stage's fields sit on the same object. The constructor fills
' each property with a neutral value so that none of them starts as Nothing. IsCanUpdate and
' IsCanUpdateStr decide whether a change made for a given work status is still allowed, by
' comparing that status with the task's current workStatus.
Imports System
Imports NetLibrary.ModuleSql

Public Class ClassTransTask

    ''' <summary>
    ''' Strings start empty, numbers zero, flags False and every date Now. sn and the requisitioner,
    ''' approver, dispatcher, driver and vehicle ids start at -1, so they are not mistaken for a
    ''' real id of 0.
    ''' </summary>
    Public Sub New()
        requisitionerName = ""
        requestDate = Now
        requestMemo = ""
        taskNo = ""
        contactHuman = ""
        contactPhone = ""
        departAddr = ""
        arriveToCustomer = False
        departToCustomer = False
        dstAddr = ""
        expectedDepartDate = Now
        expectedOnlineHour = 0
        humanCount = 0
        materialCount = 0
        mustArrDate = Now
        ' A new task starts at 未派车 and not yet approved (未审批).
        workStatus = EnumTransTaskWorkStatus.未派车
        approverName = ""
        departLat = 0
        departLng = 0
        dstLat = 0
        dstLng = 0
        requisitioner = -1
        approver = -1
        approveDate = Now
        approveMemo = ""
        approveStatus = EnumApproveStatus.未审批
        dispatchDate = Now
        dispatcherName = ""
        dispatchMemo = ""
        driverName = ""
        vehicleNo = ""
        smsToDriver = False
        driverSn = -1
        dispatcher = -1
        driverAckDate = Now
        actArriveDate = Now
        actDepartDate = Now
        distanceAf = 0
        distanceBef = 0
        oilAdd = 0
        oilAf = 0
        oilBef = 0
        parkAddr = ""
        arriveDateReport = Now
        departDateReport = Now
        distanceReport = 0
        oilReport = 0
        oilReportPer = 0
        returnDate = Now
        parkLat = 0
        parkLng = 0
        vehicleSn = -1
        sn = -1
        createDate = Now
        updateDate = Now
        taskCancelMan = ""
        requesterOrgCode = ""
        driverPhone = ""
        dispatcherPhone = ""
        contractNo = ""
        taskName = ""
    End Sub

    ''' <summary>
    ''' Compares the underlying enum values. Returns True when the current status is the same as ws
    ''' or comes earlier. For example, if workStatus equals ws the result is True; if workStatus has
    ''' a larger value than ws the result is False.
    ''' </summary>
    Public Overloads Function IsCanUpdate(ws As EnumTransTaskWorkStatus) As Boolean
        If workStatus <= ws Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string when the update is allowed; otherwise a message naming the current
    ''' status through Enum.GetName. If workStatus is not a defined member, GetName returns Nothing
    ''' and the name in the message is left blank.
    ''' </summary>
    Public Overloads Function IsCanUpdateStr(ws As EnumTransTaskWorkStatus) As String
        If IsCanUpdate(ws) = False Then
            Return String.Format("已在{0}状态，不能更新", [Enum].GetName(GetType(EnumTransTaskWorkStatus), workStatus))
        Else
            Return ""
        End If
    End Function

    Public Property requesterOrgCode As String
    Public Property dispatcherPhone As String
    Public Property driverPhone As String
    Public Property updateDate As Date
    Public Property taskCancelMan As String
    Public Property actDepartDate As Date

    '20180718 派遣单， 外出任务结束后，需要司机上报
    '总里程distanceReport，用油量oilReport 驾驶员填写
    '计算得到 百公里用油量oilReportPer = oilReport*100/distanceReport]
    '计算得到 出发时间 departDateReport，到达时间arriveDateReport，返厂时间 returnDate
    Public Property smsToDriver As Boolean
    Public Property sn As Integer
    Public Property contractNo As String
    Public Property taskName As String
    Public Property taskNo As String
    Public Property departAddr As String
    Public Property dstAddr As String
    Public Property humanCount As Integer
    Public Property materialCount As Integer
    Public Property expectedDepartDate As Date
    Public Property expectedOnlineHour As Integer
    Public Property mustArrDate As Date
    Public Property contactHuman As String
    Public Property contactPhone As String
    Public Property departLng As Decimal
    Public Property departLat As Decimal
    Public Property dstLng As Decimal
    Public Property dstLat As Decimal
    Public Property departToCustomer As Boolean

    Public Property arriveToCustomer As Boolean

    ''' <summary>
    ''' Drives IsCanUpdate, so changing it moves which updates are still permitted.
    ''' </summary>
    Public Property workStatus As EnumTransTaskWorkStatus
    Public Property approver As Integer
    Public Property approverName As String
    Public Property requisitioner As Integer
    Public Property requisitionerName As String
    Public Property requestDate As Date
    Public Property requestMemo As String
    Public Property approveDate As Date
    Public Property approveMemo As String
    Public Property approveStatus As EnumApproveStatus
    Public Property dispatcher As Integer
    Public Property dispatcherName As String
    Public Property vehicleSn As Integer
    Public Property vehicleNo As String
    Public Property dispatchDate As Date
    Public Property dispatchMemo As String
    Public Property driverSn As Integer
    Public Property driverName As String
    Public Property driverAckDate As Date
    Public Property distanceBef As Decimal
    Public Property distanceAf As Decimal
    Public Property actArriveDate As Date
    Public Property departDateReport As Date
    Public Property arriveDateReport As Date
    Public Property oilBef As Decimal
    Public Property oilAf As Decimal
    Public Property oilAdd As Decimal
    Public Property distanceReport As Decimal
    Public Property oilReport As Decimal
    ''' <summary>
    ''' Nothing in this class calculates this value; the constructor only sets it to zero.
    ''' </summary>
    Public Property oilReportPer As Decimal
    Public Property returnDate As Date
    Public Property parkAddr As String
    Public Property parkLng As Decimal
    Public Property parkLat As Decimal
    Public Property createDate As Date

End Class
