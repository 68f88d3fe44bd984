' Keeps an in-memory registry of connected terminals keyed by terminal id, plus a reverse map from
' socket handle to terminal id so a connection can be traced back to its terminal. The
' UpDateVehicle overloads insert or refresh entries, and they raise TerminalLoginInfo_newLogin
' only for an id not yet present. A System.Timers timer, started in either constructor,
' periodically evicts entries whose lastEventTime is older than the offline threshold. Each
' eviction raises LogOff, and each sweep ends with TotalReport. Every removal path here also drops
' the entry's handle from socketHash, so the two maps stay in step.
Imports System.Timers
Imports NetLibrary
Imports NetLibrary.Mapx.ModuleMapx
Imports CommonDll
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

<Serializable()> Public Class ClassTerminalLoginInfoManager
    ''' <summary>
    ''' Primary store: terminal id to its login/state record; every lookup, update and the timer
    ''' sweep work on this table.
    ''' </summary>
    Private terminalList As New ClassHashtableHelper(Of ClassTerminalLoginInfo)
    ''' <summary>
    ''' 计时器，用于检测定时删除车辆状态信息
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerialized()>
    Private WithEvents TimerVehicleIsOnline As New Timers.Timer
    ''' <summary>
    ''' 用户登录信息
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Event TerminalLoginInfo_newLogin(o As Object, t As ClassTerminalLoginInfo)
    ''' <summary>
    ''' 用户离线信息
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Event TerminalLoginInfo_LogOff(o As Object, t As ClassTerminalLoginInfo)
    ''' <summary>
    ''' 终端登录状况统计
    ''' </summary>
    ''' <param name="o"></param>
    ''' <param name="t"></param>
    ''' <remarks></remarks>
    Public Event TerminalLoginInfo_TotalReport(o As Object, t As Integer)
    ''' <summary>
    ''' Reverse index: socket handle to terminal id, filled by UpDateVehicle and cleared on removal,
    ''' letting GetTid(Integer) answer without scanning terminalList.
    ''' </summary>
    Private socketHash As New ClassHashtableHelper(Of String)

    ''' <summary>
    ''' 获取所有在线终端列表（acc开开：在线；acc关:离线）
    ''' </summary>
    ''' <param name="accState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTerminalListByAcc(ByVal accState As EnumIsPowerOn) As List(Of ClassTerminalLoginInfo)
        ' Linear scan over all entries comparing IsPowerOn; on any exception it logs and returns
        ' Nothing rather than an empty list, so callers must check for Nothing.
        Try
            Dim _listTerminal As New List(Of ClassTerminalLoginInfo)
            For Each _terminal As ClassTerminalLoginInfo In terminalList.GetList
                If _terminal.IsPowerOn = accState Then
                    _listTerminal.Add(_terminal)
                End If
            Next
            Return _listTerminal
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalListByAcc")
        End Try
        Return Nothing
    End Function

    Public Function GetTerminalList() As List(Of ClassTerminalLoginInfo)
        Dim tl = terminalList.GetList
        If tl Is Nothing Then
            Return Nothing
        End If
        ' Sorts the list returned by GetList in place by terminalID using String.CompareTo, a
        ' culture-aware text comparison, so "10" sorts before "9".
        tl.Sort(Function(t1, t2) t1.terminalID.CompareTo(t2.terminalID))
        Return tl
    End Function

    Public Function GetTerminalCount() As Integer
        Return terminalList.GetCount
    End Function

    ''' <summary>
    ''' Timer interval in milliseconds; the default 60000 gives one offline sweep per minute when
    ''' the optional-argument constructor is used.
    ''' </summary>
    Private checkInteral As Integer = 60000
    ''' <summary>
    ''' Field initializers run before this body, so both defaults are overwritten here; the timer
    ''' starts at once, and the first sweep runs chkInteral ms later whether or not event handlers
    ''' are attached yet.
    ''' </summary>
    Public Sub New(ByVal chkInteral As Integer, ByVal offlineMinute As Integer)
        checkInteral = chkInteral
        _terminalOfflineMinute = offlineMinute
        TimerVehicleIsOnline.Interval = checkInteral
        TimerVehicleIsOnline.Start()
    End Sub

    Private _terminalOfflineMinute As Integer = 10

    ''' <summary>
    ''' Keeps the 60000 ms default interval and only sets the offline threshold in minutes.
    ''' </summary>
    Public Sub New(Optional terminalOfflineMinute As Integer = 10)
        Try
            _terminalOfflineMinute = terminalOfflineMinute
            With TimerVehicleIsOnline
                .Interval = checkInteral
                .Start()
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTerminalLoginInfoManager_New")
        End Try
    End Sub
    ''' <summary>
    ''' 获取终端id
    ''' </summary>
    ''' <param name="itcp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTid(ByVal itcp As TITCP) As String
        ' Finds the terminal by comparing socket handles across every entry, skipping entries with
        ' no connection, and returns the first match's id; it is the scanning counterpart of
        ' GetTid(Integer).
        Try
            For Each t As ClassTerminalLoginInfo In terminalList.GetList
                If t.ITcp IsNot Nothing Then
                    If t.ITcp.socketHandle = itcp.socketHandle Then
                        Return t.terminalID
                    End If
                End If
                t = Nothing
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 通过socket句柄，获取socketid
    ''' </summary>
    ''' <param name="socketHandle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTid(ByVal socketHandle As Integer) As String
        ' Constant-time lookup through socketHash; it only resolves handles registered by
        ' UpDateVehicle and not yet removed.
        Try
            Return socketHash.GetValue(socketHandle)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 检测终端是否已存在
    ''' </summary>
    ''' <param name="tID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsTerminal(ByVal tID As String) As ClassTerminalLoginInfo
        ' Despite the name, this returns the stored record itself, or Nothing when the id is
        ' absent or the lookup throws; the update methods rely on it to choose between refreshing
        ' and creating.
        Try
            If terminalList.isContainsKey(tID) = True Then
                Return terminalList.GetValue(tID)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 删除终端在线状况，从队列里删除，终端没有断开
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub RemoveTerminal(ByVal tid As String)
        ' Drops the record from both maps but leaves the socket open and the record undisposed,
        ' and raises no LogOff event.
        Try
            Dim terminalInfo = terminalList.GetValue(tid)
            If terminalInfo IsNot Nothing Then
                terminalList.Remove(tid)
                If terminalInfo.ITcp IsNot Nothing Then
                    socketHash.Remove(terminalInfo.ITcp.socketHandle)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "terminalLoginInfoManager_RemoveTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' 删除终端在线状况，从队列里删除，终端断开链接
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub RemoveAndDisconnectTerminal(ByVal tid As String)
        ' Same removal as RemoveTerminal, then closes the socket and disposes the record; the
        ' handle is removed from socketHash before Close, so no lookup can resolve it afterwards.
        Try
            Dim terminalInfo = terminalList.GetValue(tid)
            If terminalInfo IsNot Nothing Then
                terminalList.Remove(tid)
                If terminalInfo.ITcp IsNot Nothing Then
                    socketHash.Remove(terminalInfo.ITcp.socketHandle)
                    terminalInfo.ITcp.Close()
                End If
                terminalInfo.Dispose()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "terminalLoginInfoManager_RemoveAndDisconnectTerminal")
        End Try
    End Sub
    ''' <summary>
    ''' 更新队列里的终端信息
    ''' </summary>
    ''' <param name="tid">终端id</param>
    ''' <param name="t">终端状态信息</param>
    ''' <remarks></remarks>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal t As ClassTerminalLoginInfo)
        ' Stores the caller's record as given and maps its socket handle to tid; unlike the other
        ' overloads it raises no newLogin event.
        terminalList.Add(tid, t, 0)
        If t.ITcp IsNot Nothing Then
            socketHash.Add(t.ITcp.socketHandle, tid, 0)
        End If
    End Sub
    ''' <summary>
    ''' 更新终端登录信息-用于心跳更新
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub UpdateLoginDate(ByVal tid As String)
        ' Heartbeat refresh: lastEventTime is the field the timer sweep compares, so calling this
        ' keeps a terminal from being evicted; unknown ids are silently ignored.
        Try
            Dim info = IsContainsTerminal(tid)
            If info IsNot Nothing Then
                info.loginTime = Now
                info.loginTime = Now
                info.lastEventTime = Now
                info.isOnline = True
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateLoginDate")
        End Try
    End Sub
    ''' <summary>
    ''' 获取指定的信息serial的在线terminal列表
    ''' </summary>
    ''' <param name="infoSeq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTerminalListByInfoSeq(ByVal infoSeq As String) As List(Of String)
        ' Matches on tInfoSeq equality and projects to ids; "online" here means still present in
        ' terminalList.
        Dim terminalListRet = (From tl In terminalList.GetList Where tl.tInfoSeq = infoSeq).ToList
        Return (From ti In terminalListRet Select ti.terminalID).ToList
    End Function

    ''' <summary>
    ''' 更新终端信息
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="rip"></param>
    ''' <param name="rport"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isvalide"></param>
    ''' <param name="loginMode"></param>
    ''' <remarks></remarks>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal rip As String, ByVal rport As Integer, ByVal itcp As TITCP, ByVal isvalide As EnumIsValideGps, ByVal loginMode As EnumTerminalLoginMode, Optional ByVal lng As Decimal = 0, Optional ByVal lat As Decimal = 0, Optional ByVal angle As Decimal = 0, Optional ByVal speed As Decimal = 0, Optional ByVal infoSeq As String = "")
        ' Position-aware overload: refreshes an existing record or creates one; angle and speed
        ' are accepted here.
        Try
            Dim info = IsContainsTerminal(tid)
            If info IsNot Nothing Then
                With info
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    ' An existing record keeps its first non-empty info sequence; later calls only
                    ' fill it in when it is still empty.
                    If .tInfoSeq.Length = 0 Then
                        .tInfoSeq = infoSeq
                    End If

                    .tIP = rip
                    .tPort = rport
                    .IsValide = isvalide
                    .LoginMode = loginMode
                    .Lng = lng
                    .Lat = lat
                End With
                If itcp IsNot Nothing Then
                    ' When the terminal reconnects on a new handle, the old handle is dropped only
                    ' if it still maps to this tid. Example: A moves from handle 5 to 9;
                    ' socketHash(5)="A" is removed, but if handle 5 now maps to "B", B's mapping
                    ' survives.
                    If info.ITcp IsNot Nothing AndAlso info.ITcp.socketHandle <> itcp.socketHandle AndAlso socketHash.GetValue(info.ITcp.socketHandle) = tid Then
                        socketHash.Remove(info.ITcp.socketHandle)
                    End If
                    info.ITcp = itcp
                End If
                ' Writes the refreshed record back under the same id.
                terminalList.Add(tid, info, 0)
            Else
                ' First sighting of this id: builds a fresh record, stores it, and raises newLogin
                ' with the record as both sender and argument.
                Dim t As New ClassTerminalLoginInfo
                t.terminalID = tid
                t.loginTime = Now
                t.lastEventTime = Now
                t.isOnline = True
                t.tInfoSeq = infoSeq
                t.tIP = rip
                t.tPort = rport
                t.IsValide = isvalide
                t.LoginMode = loginMode
                t.Lng = lng
                t.Lat = lat

                t.ITcp = itcp
                terminalList.Add(t.terminalID, t, 0)
                RaiseEvent TerminalLoginInfo_newLogin(t, t)
                info = t
            End If
            ' Registers the current handle for both the refreshed and the new record, so
            ' GetTid(Integer) resolves it afterwards.
            If info.ITcp IsNot Nothing Then
                socketHash.Add(info.ITcp.socketHandle, tid, 0)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateVehicle1" & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' 通过tid获取在线信息
    ''' </summary>
    ''' <param name="terminalid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPositionByTid(ByVal terminalid As String) As ClassTerminalLoginInfo
        ' Linear scan on exact terminalID equality instead of a keyed lookup.
        Try
            If terminalList Is Nothing Then
                Return Nothing
            End If

            Dim resultList As New List(Of ClassTerminalLoginInfo)

            For Each vi In terminalList.GetList
                ' This is an exact match on the terminal id.
                If vi.terminalID = terminalid Then
                    Return vi
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPositionByTid" & ex.StackTrace)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取附近车辆信息
    ''' </summary>
    ''' <param name="lng">经度</param>
    ''' <param name="lat">纬度</param>
    ''' <param name="distance"></param>
    ''' <param name="isJudgeInvalide"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLoginInfoListNearBy(ByVal lng As Decimal, ByVal lat As Decimal, ByVal distance As Decimal, ByVal isJudgeInvalide As Boolean) As List(Of ClassTerminalLoginInfo)
        ' Returns entries whose ModuleMapx.GetDistance result to (lng, lat) is at most distance,
        ' in whatever unit that function returns; the bound is inclusive.
        Try
            If terminalList Is Nothing Then
                Return Nothing
            End If

            Dim resultList As New List(Of ClassTerminalLoginInfo)

            For Each vi In terminalList.GetList
                ' With isJudgeInvalide set, only entries flagged 有效定位 are measured; otherwise
                ' every non-null entry is measured regardless of fix quality.
                If isJudgeInvalide Then
                    If vi IsNot Nothing Then
                        If vi.IsValide = EnumIsValideGps.有效定位 Then
                            If CDec(NetLibrary.Mapx.ModuleMapx.GetDistance(lng, lat, vi.Lng, vi.Lat)) <= distance Then
                                resultList.Add(vi)
                            End If
                        End If
                    End If
                Else
                    If vi IsNot Nothing Then
                        If CDec(NetLibrary.Mapx.ModuleMapx.GetDistance(lng, lat, vi.Lng, vi.Lat)) <= distance Then
                            resultList.Add(vi)
                        End If
                    End If
                End If
            Next
            Return resultList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetLoginInfoListNearBy" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 更新终端信息
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isvalide"></param>
    ''' <remarks></remarks>
    Public Sub UpDateVehicle(ByVal tid As String, ByVal itcp As TITCP, ByVal isvalide As EnumIsValideGps, ByVal loginMode As EnumTerminalLoginMode, ByVal lng As Decimal, ByVal lat As Decimal, ByVal angle As Decimal, ByVal speed As Decimal, Optional ByVal infoSeq As String = "0")
        ' Socket-driven overload: IP and port are read from itcp rather than passed in.
        Try
            Dim info = IsContainsTerminal(tid)
            If info IsNot Nothing Then
                With info
                    .terminalID = tid
                    .loginTime = Now
                    .lastEventTime = Now
                    .isOnline = True
                    ' Unlike the first overload, this overwrites tInfoSeq on every call, and its
                    ' default is "0" rather than an empty string.
                    .tInfoSeq = infoSeq
                    .tIP = itcp.RemoteIp
                    .tPort = itcp.RemotePort
                    .IsValide = isvalide
                    .LoginMode = loginMode
                End With
                If itcp IsNot Nothing Then
                    ' Same stale-handle cleanup as the first overload: only remove the old handle
                    ' when socketHash still points it at this tid.
                    If info.ITcp IsNot Nothing AndAlso info.ITcp.socketHandle <> itcp.socketHandle AndAlso socketHash.GetValue(info.ITcp.socketHandle) = tid Then
                        socketHash.Remove(info.ITcp.socketHandle)
                    End If
                    info.ITcp = itcp
                End If
                terminalList.Add(tid, info, 0)
            Else
                ' New terminal path; only the id, times, online flag, sequence, address, validity,
                ' login mode and socket are set.
                Dim t As New ClassTerminalLoginInfo
                t.terminalID = tid
                t.loginTime = Now
                t.lastEventTime = Now
                t.isOnline = True
                t.tInfoSeq = infoSeq
                t.tIP = itcp.RemoteIp
                t.tPort = itcp.RemotePort
                t.IsValide = isvalide
                t.LoginMode = loginMode
                t.ITcp = itcp
                terminalList.Add(t.terminalID, t, 0)
                RaiseEvent TerminalLoginInfo_newLogin(t, t)
                info = t
            End If
            ' Ensures the current handle maps to tid after either branch.
            If info.ITcp IsNot Nothing Then
                socketHash.Add(info.ITcp.socketHandle, tid, 0)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateVehicle2" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' 定时删除终端在线状况计时器
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerVehicleIsOnline_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles TimerVehicleIsOnline.Elapsed
        ' Runs on a thread-pool thread at each timer tick, so the events raised here reach
        ' handlers on that thread.
        Try
            Dim dropList = New List(Of ClassTerminalLoginInfo)
            For Each t In terminalList.GetList
                With t
                    ' Strict comparison: with a 10-minute threshold, a difference of 10 is kept
                    ' and 11 is marked for eviction.
                    If DateDiff(DateInterval.Minute, .lastEventTime, Now) > _terminalOfflineMinute Then
                        dropList.Add(t)
                    End If
                End With
            Next

            ' Eviction is done in a second pass. Each candidate's age is checked again because a
            ' heartbeat may have refreshed lastEventTime after it was collected.
            For Each tt In dropList
                If DateDiff(DateInterval.Minute, tt.lastEventTime, Now) <= _terminalOfflineMinute Then Continue For
                ' LogOff is raised before removal and Dispose, so handlers still see the record,
                ' and its socket, intact.
                RaiseEvent TerminalLoginInfo_LogOff(tt, tt)
                terminalList.Remove(tt.terminalID)
                If tt.ITcp IsNot Nothing Then
                    socketHash.Remove(tt.ITcp.socketHandle)
                End If
                ' The record is disposed but its socket is not closed here, unlike
                ' RemoveAndDisconnectTerminal.
                tt.Dispose()
            Next
            dropList = Nothing
            ' Reports the remaining terminal count after eviction, passing the count as both
            ' sender and argument.
            RaiseEvent TerminalLoginInfo_TotalReport(terminalList.GetCount, terminalList.GetCount)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TimerVehicleIsOnline_Elapsed")
        End Try
    End Sub
End Class
