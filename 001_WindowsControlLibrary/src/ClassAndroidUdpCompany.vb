' Keeps one company's live dispatch state: outstanding passenger calls keyed by a 16-bit call
' index, and the latest position report of each driver terminal keyed by terminal ID. Calls enter
' through AddCallHash, which also starts a 3-second check timer. SetStartDate and SetEndDate later
' update those calls by index. On each tick, calls older than 80 seconds that are still unanswered
' are marked timed out and reported through NeedSendTimeOut, calls in unlisted states are dropped,
' and the timer stops once the table is empty. Position reports feed the empty-car and distance
' queries used to pick drivers.
Imports CommonDll
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports NetLibrary.Mapx
Imports WindowsControlLibrary.Voice

<Serializable()>
Public Class ClassAndroidUdpCompany
    Implements ISerializable
    Private companyIDValue As String

    ''' <summary>
    ''' Restores the same five values GetObjectData writes, under identical keys, so the key strings
    ''' in both methods must stay in step. The check timer is not among them, so a restored instance
    ''' has a new, stopped timer until the next AddCallHash.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        If (info Is Nothing) Then
            Throw New ArgumentNullException("info")
        End If

        companyId = CType(info.GetValue("companyId", GetType(String)), String)
        _callIndex = CType(info.GetValue("_callIndex", GetType(UInt16)), UInt16)
        callIndexSync = info.GetValue("callIndexSync", GetType(Object))
        callIndexHash = CType(info.GetValue("callIndexHash", GetType(ClassHashtableHelper(Of ClassAndroidUdpClientCallMsg))), ClassHashtableHelper(Of ClassAndroidUdpClientCallMsg))
        driverClientHash = CType(info.GetValue("driverClientHash", GetType(ClassHashtableHelper(Of ClassSendMsg))), ClassHashtableHelper(Of ClassSendMsg))
    End Sub

    ''' <summary>
    ''' Writes the state that the protected constructor reads back. companyId is stored through its
    ''' property, and the timer and event handlers are left out.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.SerializationFormatter)> _
    Public Overridable Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData

        If (info Is Nothing) Then
            Throw New ArgumentNullException("info")
        End If

        info.AddValue("companyId", companyId)
        info.AddValue("_callIndex", _callIndex)
        info.AddValue("callIndexSync", callIndexSync)
        info.AddValue("callIndexHash", callIndexHash)
        info.AddValue("driverClientHash", driverClientHash)
    End Sub

    Public Property companyId() As String
        Get
            Return companyIDValue
        End Get
        Set(value As String)
            companyIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Polls the call table every 3 seconds while calls are held. AddCallHash starts it, and
    ''' checkTimer_Elapsed stops it once the table is empty.
    ''' </summary>
    <NonSerialized()>
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' Raised on a thread-pool thread when an unanswered call passes 80 seconds. The call is
    ''' already marked 超时无应答 and stored back when handlers run.
    ''' </summary>
    Public Event NeedSendTimeOut(sender As Object, cm As ClassAndroidUdpClientCallMsg, companyID As String)


    ''' <summary>
    ''' 需要赋值，与车辆信息中的相同
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        companyId = ""
    End Sub

    ''' <summary>
    ''' Looks the call up by index and records its end time. An unknown index is only logged, so an
    ''' end report for a call the timer has already removed is dropped.
    ''' </summary>
    Public Sub SetEndDate(endDate As DateTime, callIndex As UInt16)
        Dim ccm As ClassAndroidUdpClientCallMsg = GetCallHash(callIndex)
        If (ccm IsNot Nothing) Then
            ccm.endTime = endDate
        Else
            ClassMyLog.WriteEntry(String.Format("SetEndDate: ccm is nothing, callIndex:{0}, companyId:{1}", callIndex, companyId))
        End If
    End Sub

    ''' <summary>
    ''' Records the start time and marks the call 已应答_成功确认. An unknown index is ignored without
    ''' logging.
    ''' </summary>
    Public Sub SetStartDate(startDate As DateTime, callIndex As UInt16)
        Dim ccm As ClassAndroidUdpClientCallMsg = GetCallHash(callIndex)
        If (ccm IsNot Nothing) Then
            ccm.startTime = startDate
            ' This lock on the call object pairs with the one in checkTimer_Elapsed, so an answer
            ' and a timeout cannot both take effect. Whichever sets isAcked first wins, and the
            ' timer raises NeedSendTimeOut only if it still finds 未知_失败.
            SyncLock ccm
                ccm.isAcked = EnumTaxiCallAckResult.已应答_成功确认
            End SyncLock
        End If
    End Sub
    ''' <summary>
    ''' 获取下一个呼叫号码
    ''' </summary>
    ''' <remarks></remarks>
    Private _callIndex As UInt16 = 0
    Private callIndexSync = New Object()

    ''' <summary>
    ''' Increments under callIndexSync so concurrent callers get distinct values. Once the counter
    ''' exceeds 65530 it restarts, so returned indexes run from 1 to 65531. For example, after 65530
    ''' the next call returns 65531, and the one after resets to 0 and returns 1. After a wrap an
    ''' index is reused, and AddCallHash then refills any call still stored under it.
    ''' </summary>
    Public Function GetNextCallIndex() As UInt16
        SyncLock callIndexSync
            If (_callIndex > 65530) Then
                _callIndex = 0
            End If
            _callIndex += 1
            Return _callIndex
        End SyncLock
    End Function

    ''' <summary>
    ''' Holds outstanding calls keyed by call index. AddCallHash and UpdateCallHash store entries,
    ''' and only the timer removes them.
    ''' </summary>
    Private callIndexHash As New ClassHashtableHelper(Of ClassAndroidUdpClientCallMsg)()
    ''' <summary>
    ''' Holds the latest position report per driver terminal ID, written by DriversPositionUpdate.
    ''' Nothing in this class removes entries.
    ''' </summary>
    Private driverClientHash As New ClassHashtableHelper(Of ClassSendMsg)()

    ''' <summary>
    ''' A report whose terminal ID has five characters or fewer is rejected and logged. A valid
    ''' report is stored under its terminal ID.
    ''' </summary>
    Public Sub DriversPositionUpdate(sm As ClassSendMsg)
        If (sm IsNot Nothing AndAlso sm.MyTerminalID.Length > 5) Then
            driverClientHash.Add(sm.MyTerminalID, sm, 0)
        Else
            ClassMyLog.WriteEntry("定位信息为空或终端号长度过短")
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty list when the table is missing and Nothing when reading it throws, so
    ''' callers must handle both results.
    ''' </summary>
    Public Function GetCompanyPositionList() As List(Of ClassSendMsg)
        Try
            If (driverClientHash Is Nothing) Then
                Return New List(Of ClassSendMsg)()

            End If
            Return driverClientHash.GetList()

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ GetCompanyPositionList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps only drivers whose IsLoadOn is 空车. Error handling works as in GetCompanyPositionList.
    ''' </summary>
    Public Function GetCompanyLoadOffPositionList() As List(Of ClassSendMsg)
        Try
            If (driverClientHash Is Nothing) Then
                ClassMyLog.WriteEntry("Me.driverClientHash Is Nothing")
                Return New List(Of ClassSendMsg)()

            End If
            Return driverClientHash.GetList().[Select](Function(sm) sm).Where(Function(sm) sm.IsLoadOn = EnumLoadOnState.空车).ToList()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ GetCompanyLoadOffPositionList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps the empty cars reported less than 10 whole minutes ago and within distance of the
    ''' given point, inclusive, in whatever unit ModuleMapx.GetDistance returns. The driver's
    ''' longitude and latitude are passed first, then lng and lat.
    ''' </summary>
    Public Function GetSmListByDistance(lng As Double, lat As Double, distance As Double) As List(Of ClassSendMsg)
        Dim result = GetCompanyLoadOffPositionList().[Select](Function(sm) sm).Where(Function(sm) DateDiff(DateInterval.Minute, sm.MyRecDate, Now) < 10 AndAlso NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), lng, lat) <= distance).ToList()
        If (result IsNot Nothing) Then
            ClassMyLog.WriteEntry(String.Format("net 查询到{0}个,{1}", result.Count, distance))
            Return result
        Else
            ClassMyLog.WriteEntry(String.Format("net 查询到0个，{0}", distance))
            Return New List(Of ClassSendMsg)()
        End If
    End Function

    ''' <summary>
    ''' Performs a band search: it keeps empty cars reported less than interval minutes ago whose
    ''' distance d satisfies minDistance &lt;= d &lt; maxDistance. With bands 0–1000 and 1000–2000,
    ''' a driver at exactly 1000 falls only in the second band, so successive rings neither overlap
    ''' nor skip anyone.
    ''' </summary>
    Public Function GetSmListByDistance(lng As Double, lat As Double, minDistance As Double, maxDistance As Double, interval As Integer) As List(Of ClassSendMsg)
        Dim result = GetCompanyLoadOffPositionList().[Select](Function(sm) sm).Where(Function(sm) DateDiff(DateInterval.Minute, sm.MyRecDate, Now) < interval AndAlso NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), lng, lat) < maxDistance AndAlso NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), lng, lat) >= minDistance).ToList()
        If (result IsNot Nothing) Then
            ClassMyLog.WriteEntry(String.Format("net 查询到{0}个,{1}--{2}", result.Count, minDistance, maxDistance))
            Return result
        Else
            ClassMyLog.WriteEntry(String.Format("net 查询到0个,{0}--{1}", minDistance, maxDistance))
            Return New List(Of ClassSendMsg)()
        End If
    End Function

    Public Function GetCallHash(callID As UInt16) As ClassAndroidUdpClientCallMsg
        Return callIndexHash.GetValue(callID)
    End Function

    Public Sub UpdateCallHash(callID As UInt16, auccm As ClassAndroidUdpClientCallMsg)
        callIndexHash.Add(callID, auccm, 0)
    End Sub
    ''' <summary>
    ''' Creates the call stored under callID, or refills an existing one, from tcm. passengerTid and
    ''' callID are set after the copy, so they override anything copied. Starting the timer here
    ''' resumes timeout checks after the table has emptied.
    ''' </summary>
    Public Sub AddCallHash(callID As UInt16, tcm As ClassTaxiCallMsg, passengerTid As String)
        Try
            Dim ccm = callIndexHash.GetValue(callID)
            If ccm Is Nothing Then
                ccm = New ClassAndroidUdpClientCallMsg()
                ModuleMem.CopyDataByPropertyName(tcm, ccm)
                ccm.passengerTid = passengerTid
                ccm.callID = callID
            Else
                ModuleMem.CopyDataByPropertyName(tcm, ccm)
                ccm.passengerTid = passengerTid
                ccm.callID = callID
            End If
            callIndexHash.Add(callID, ccm, 0)
            ClassMyLog.WriteEntry("添加到HASH:" & callID)

            checkTimer.Interval = 3000
            checkTimer.Start()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ AddCallHash")
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes. It first classifies calls without changing the table, then applies
    ''' timeouts and removals, so the table is not changed while its list is being walked. Only
    ''' calls whose callDate is more than 80 seconds old are examined.
    ''' </summary>
    Private Sub checkTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            Dim needSendTimeOutCall As New List(Of UInt16)()
            Dim needRemoveKeyList As New List(Of UInt16)()
            For Each cm As ClassAndroidUdpClientCallMsg In callIndexHash.GetList()
                If (DateDiff(DateInterval.Second, cm.callDate, Now) > 80) Then

                    ' A call in 未知_失败 becomes a timeout candidate, and the three listed answered
                    ' or failed states are kept. Every other state is removed, including 超时无应答 set
                    ' on an earlier tick. So a call placed at 0 s is marked and reported on the
                    ' first tick past 80 s, then dropped on the next tick about 3 s later.
                    Select Case cm.isAcked
                        Case EnumTaxiCallAckResult.未知_失败
                            needSendTimeOutCall.Add(cm.callID)
                            ClassMyLog.WriteEntry(String.Format("检查超时：{0}", cm.ToString()))
                            Exit Select
                        Case EnumTaxiCallAckResult.已应答_成功确认
                            Exit Select
                        Case EnumTaxiCallAckResult.失败_正在接乘客途中
                            Exit Select
                        Case EnumTaxiCallAckResult.失败_订单已结束
                            Exit Select
                        Case Else
                            needRemoveKeyList.Add(cm.callID)
                            Exit Select
                    End Select
                End If
            Next

            For Each key As UInt16 In needSendTimeOutCall
                Dim cm = callIndexHash.GetValue(key)
                If cm IsNot Nothing Then
                    Dim timedOut As Boolean = False
                    SyncLock cm
                        ' Rechecks the state under the call's lock, because SetStartDate may have
                        ' answered the call since the first pass. Only a call still in 未知_失败 is
                        ' switched and reported.
                        If cm.isAcked = EnumTaxiCallAckResult.未知_失败 Then
                            cm.isAcked = EnumTaxiCallAckResult.超时无应答
                            timedOut = True
                        End If
                    End SyncLock
                    ' The event is raised outside the lock, after the updated call has been stored
                    ' back.
                    If timedOut Then
                        callIndexHash.Add(key, cm, 0)
                        RaiseEvent NeedSendTimeOut(sender, cm, companyId)
                    End If
                End If
            Next

            For Each key As UInt16 In needRemoveKeyList
                callIndexHash.Remove(key)
            Next

            ' Calls in the kept states stay in the table, so the timer keeps running while any of
            ' them remain.
            If callIndexHash.GetCount() = 0 Then
                checkTimer.Stop()
                ClassMyLog.WriteEntry("checkTimer stop")
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ checkTimer_Elapsed" & ex.StackTrace)
        End Try
    End Sub

    Public Function GetCallInfoByDriverTid(driverTid As String) As ClassAndroidUdpClientCallMsg
        Try
            ' Matches calls on ackTid and returns the one with the newest createDate. It returns
            ' Nothing when none matches or when the query throws.
            Dim ccmList As List(Of ClassAndroidUdpClientCallMsg) = callIndexHash.GetList().[Select](Function(cm) cm).Where(Function(cm) cm.ackTid = driverTid).OrderByDescending(Function(cm) cm.createDate).ToList()

            If ccmList IsNot Nothing AndAlso ccmList.Count > 0 Then
                Return ccmList(0)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCallInfoByDriverTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The argument named driverTid is compared with passengerTid. Otherwise this works like
    ''' GetCallInfoByDriverTid.
    ''' </summary>
    Public Function GetCallInfoByPassengerTid(driverTid As String) As ClassAndroidUdpClientCallMsg
        Try
            Dim ccmList As List(Of ClassAndroidUdpClientCallMsg) = callIndexHash.GetList().[Select](Function(cm) cm).Where(Function(cm) cm.passengerTid = driverTid).OrderByDescending(Function(cm) cm.createDate).ToList()

            If ccmList IsNot Nothing AndAlso ccmList.Count > 0 Then
                Return ccmList(0)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCallInfoByPassengerTid")
        End Try
        Return Nothing
    End Function
End Class
