' Tracks vehicles against configured start-to-end routes and reports when a vehicle leaves a start
' point or arrives at an end point. Route configurations are loaded from the database into
' gpsPointTcList and then grouped per terminal into tracking entries in gpsPointTcListForBatch.
' Each GPS message passed to BatchTc is matched to its terminal's entry, a route is chosen, and
' JudgeForCurrentTc advances the trip state, writing log rows and raising leaveGpsPoint or
' arrivalGpsPoint. A timer can reload the configuration under the same lock that BatchTc uses. The
' tracking state can be saved to a text file and restored, but only after the configuration has
' been loaded.
Imports System.Timers
Imports NetLibrary
Imports NetLibrary.Mapx
Imports CommonDll
Imports CommonDll.ClassMyLog

Public Class ClassGpsPointTcManager
    '内存里永远是最新的数据
    Private gpsPointTcList As New List(Of ClassGpsPointTC)
    '标定车辆的当前状态
    Private gpsPointTcListForBatch As New List(Of ClassGpsPointTcForBatch)
    '事件-到了指定的时间没有到达
    Public Event arrivalGpsPoint(ByVal O As Object, ByVal vno As String, ByVal cTime As Date, ByVal pointName As String, ByVal totalTime As Integer, ByVal isTimeOut As Boolean, ByVal tid As String)
    '事件-离开点
    Public Event leaveGpsPoint(ByVal o As Object, ByVal vno As String, tid As String, ByVal ctime As Date, pointName As String)

    ''' <summary>
    ''' Each tick runs recConfigTimer_Elapsed on a thread-pool thread, which is why that handler
    ''' takes listLock before reloading.
    ''' </summary>
    Private WithEvents recConfigTimer As New System.Timers.Timer
    ''' <summary>
    ''' Set by InitGpsPointTc(String) and reused by every timer tick, so that call must happen
    ''' before the timer's first reload can reach the database.
    ''' </summary>
    Private databaseConnectStr As String = String.Empty
    ''' <summary>
    ''' Serialises BatchTc, SaveCurrentStatus, ReadCurrentStatus and the timer reload so that a
    ''' message is never judged while the lists are being rebuilt.
    ''' </summary>
    Private ReadOnly listLock As New Object
    ''' <summary>
    ''' Returns the list object itself, not a snapshot, and InitGpsPointTc clears and refills that
    ''' same object in place.
    ''' </summary>
    Public Function GetGpsPointTcList() As List(Of ClassGpsPointTC)
        Return gpsPointTcList
    End Function
    ''' <summary>
    ''' With this constructor the timer is never started, so the configuration is reloaded only when
    ''' InitGpsPointTc is called.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' The interval is in milliseconds, as System.Timers.Timer uses. The timer starts right away,
    ''' before any connection string has been supplied.
    ''' </summary>
    Sub New(ByVal interval As Integer)
        With Me.recConfigTimer
            .Interval = interval
            .Start()
        End With

    End Sub
    ''' <summary>
    ''' Writes one ToString record per tracking entry, each followed by "*", so ReadCurrentStatus
    ''' can split the records again. A failure is logged, not thrown.
    ''' </summary>
    Sub SaveCurrentStatus(fileName As String)
        SyncLock listLock
            Try
                Dim sb As New System.Text.StringBuilder
                For Each tcb As ClassGpsPointTcForBatch In gpsPointTcListForBatch
                    sb.Append(tcb.ToString())
                    sb.Append("*")
                Next
                ' False means the file is overwritten, so it always holds only the latest
                ' snapshot.
                FileIO.FileSystem.WriteAllText(fileName, sb.ToString(), False)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "SaveCurrentStatus")
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Restores state only for terminals that already have a tracking entry, so the configuration
    ''' must be loaded first. A missing file leaves everything unchanged.
    ''' </summary>
    Sub ReadCurrentStatus(fileName As String)
        SyncLock listLock
            Try
                Dim fc = ""
                If FileIO.FileSystem.FileExists(fileName) = True Then
                    fc = FileIO.FileSystem.ReadAllText(fileName)
                Else
                    Exit Sub
                End If
                ' Splitting on "*" matches the separator used by SaveCurrentStatus. A trailing
                ' separator gives an empty last piece, which the length check skips.
                Dim myCustomArr As String() = fc.Split(New [Char]() {"*"c})
                For Each str As String In myCustomArr
                    If str.Length > 0 Then
                        Dim tcb As New ClassGpsPointTcForBatch
                        tcb.FromStr(str)
                        If tcb.Tid IsNot Nothing AndAlso tcb.Tid.Length > 0 Then
                            ' A saved record whose terminal is no longer configured is dropped.
                            ' For a match, only the status, current route and start and end
                            ' messages are copied, and the freshly loaded route list is kept.
                            Dim tmpi As Integer = IsGpsPointTcListForBatchContainsTid(tcb.Tid)
                            If tmpi <> -1 Then
                                With gpsPointTcListForBatch(tmpi)
                                    .CurrentStatus = tcb.CurrentStatus
                                    .CurrentTc = tcb.CurrentTc
                                    .EndSm = tcb.EndSm
                                    .StartSm = tcb.StartSm
                                End With
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "ReadCurrentStatus")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Opens a connection of its own for the query and disposes it afterwards. Returns Nothing if
    ''' opening the connection or the query fails.
    ''' </summary>
    Function GetGpsPointTcLogByDate(vno As String, ByVal st As Date, ByVal et As Date, ByVal dbstr As String) As List(Of ClassGpsPointTcLog)
        Try
            Using sqlc2 = ModuleSql.GetIDbConntion(dbstr)
                sqlc2.Open()
                Return GetGpsPointTcLogByDate(vno, st, et, sqlc2)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The range is split into month pieces by GetMonthStr, and the stored procedure runs once per
    ''' piece. The results are then joined in month order.
    ''' </summary>
    Function GetGpsPointTcLogByDate(vno As String, ByVal st As Date, ByVal et As Date, ByVal sqlCon As IDbConnection) As List(Of ClassGpsPointTcLog)
        Try
            Dim monthlist As New List(Of DateInMonth)
            GetMonthStr(st, et, monthlist, EnumTableStoreType.EveryMonth)
            Dim tmpList As New List(Of ClassGpsPointTcLog)
            For Each m As DateInMonth In monthlist
                ' A month whose query fails returns Nothing and is skipped, so the result may hold
                ' rows from the other months only.
                Dim tmp = GetGpsPointTCLogBySubDate(vno, m.StartDate, m.EndDate, sqlCon)
                If tmp IsNot Nothing Then
                    tmpList.AddRange(tmp)
                End If
            Next
            Return tmpList
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs the stored procedure for a single sub-range. Rows that cannot be mapped are left out
    ''' instead of ending the read.
    ''' </summary>
    Private Function GetGpsPointTCLogBySubDate(vno As String, ByVal st As Date, ByVal et As Date, ByVal sqlCon As IDbConnection) As List(Of ClassGpsPointTcLog)
        Try
            Using sqlCmd As IDbCommand = sqlCon.CreateCommand
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCmd.CommandText = "GetGpsPointTCLogByDate"
                AddIdbSQLParameter("@vehicleno", vno, sqlCmd)
                AddIdbSQLParameter("@st", st, sqlCmd)
                AddIdbSQLParameter("@et", et, sqlCmd)
                Using myreader = sqlCmd.ExecuteReader()
                    Dim tmpList As New List(Of ClassGpsPointTcLog)
                    While myreader.Read()
                        Dim tmpv = GetGpsPointTcLogFromReader(myreader)
                        If tmpv IsNot Nothing Then
                            tmpList.Add(tmpv)
                        End If
                    End While
                    Return tmpList
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTCLogByDate")
        End Try
        Return Nothing
    End Function
    Private Function GetGpsPointTCLogBySubDate(vno As String, ByVal st As Date, ByVal et As Date, ByVal dbStr As String) As List(Of ClassGpsPointTcLog)
        Try
            Using sqlc2 = ModuleSql.GetIDbConntion(dbStr)
                sqlc2.Open()
                Return GetGpsPointTCLogBySubDate(vno, st, et, sqlc2)
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTCLogByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one log row, trimming the point name and vehicle number. Any cast or missing-column
    ''' error returns Nothing, which both callers skip.
    ''' </summary>
    Function GetGpsPointTcLogFromReader(ByVal r As IDataReader) As ClassGpsPointTcLog
        Try
            Dim tmp As New ClassGpsPointTcLog
            With tmp
                .CurrentTime = r("CurrentTime")
                .InOrOut = r("InOrOut")
                .IsTimeOut = r("IsTimeOut")
                .LogSn = r("LogSn")
                .PointName = Trim(r("PointName"))
                .TotalTime = r("TotalTime")
                .VehicleNo = Trim(r("VehicleNo"))
            End With
            Return tmp
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTcLogFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Entry point for each incoming GPS message. Messages that are not flagged as valid are
    ''' ignored, and so are messages from terminals with no tracking entry.
    ''' </summary>
    Sub BatchTc(ByVal sm As ClassSendMsg, ByVal dbStr As String)
        SyncLock listLock
            Try
                '先判断数据是否是有效数据 过滤无效的gps消息
                If sm.IsValideGpsInfo <> EnumIsValideGps.IsValide Then
                    Exit Sub
                End If
                '第一步-判断这个消息的TID是否在缓存中
                Dim tmpi As Integer = IsGpsPointTcListForBatchContainsTid(sm.MyTerminalID)
                ' -1 means no route is configured for this terminal.
                If tmpi = -1 Then Exit Sub
                Dim tcb As ClassGpsPointTcForBatch = gpsPointTcListForBatch(tmpi)


                '判断TCB中的TC是否是这个消息的TC（是否一样）
                ' A terminal with several routes takes the route whose start circle holds the fix
                ' again, unless a trip is under way, so it can switch to another route.
                If tcb.CurrentTc.TerminalID <> sm.MyTerminalID OrElse (tcb.GpsPointTcList.Count > 1 AndAlso tcb.CurrentStatus <> EnumIsPointInRadius.从起点到终点 AndAlso GetCurrentTcInTcList(tcb, sm) <> -1) Then
                    '不一样
                    '如果只有一个 那么直接判断就行了
                    If tcb.GpsPointTcList.Count = 1 Then
                        '赋值
                        tcb.CurrentTc = tcb.GpsPointTcList(0)
                        '初始状态
                        tcb.CurrentStatus = EnumIsPointInRadius.无配置
                        ' A terminal with one route always uses it, and the status is reset so
                        ' that JudgeForCurrentTc starts from the initial state.
                        tcb.Tid = tcb.GpsPointTcList(0).TerminalID
                        JudgeForCurrentTc(gpsPointTcListForBatch(tmpi), sm, dbStr)
                    Else
                        '如果有多个 那么判断那个符合条件 则进行赋值
                        '选择是第几个是符合的 没有的话返回-1
                        tmpi = GetCurrentTcInTcList(gpsPointTcListForBatch(tmpi), sm)
                        ' A multi-route terminal stays unassigned until a fix falls inside the
                        ' start circle of one of its routes.
                        If tmpi = -1 Then Exit Sub
                        tcb.CurrentTc = tcb.GpsPointTcList(tmpi)
                        '初始状态
                        tcb.CurrentStatus = EnumIsPointInRadius.无配置
                        ' Every route in the list belongs to the same terminal, so the first
                        ' item's TerminalID matches the one chosen.
                        tcb.Tid = tcb.GpsPointTcList(0).TerminalID
                        JudgeForCurrentTc(tcb, sm, dbStr)
                    End If
                Else
                    '是当前的Tc|判断此Tc
                    JudgeForCurrentTc(gpsPointTcListForBatch(tmpi), sm, dbStr)
                End If
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "BatchTc")
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Advances a state machine: start circle → corridor (logs and raises leave) → end circle (logs
    ''' and raises arrival). Fixes classed as neither start, end nor corridor leave the state
    ''' unchanged.
    ''' </summary>
    Private Sub JudgeForCurrentTc(ByVal tcb As ClassGpsPointTcForBatch, ByVal sm As ClassSendMsg, ByVal dbstr As String)
        Try
            '判断日期 可能时间不连续 需要判断时间
            If DateDiff(DateInterval.Hour, tcb.CurrentTc.startTime, tcb.CurrentTc.endTime) <> 0 Then
                If DateDiff(DateInterval.Day, tcb.CurrentTc.startTime, Now) < 0 Then
                    Exit Sub
                End If
                If DateDiff(DateInterval.Day, tcb.CurrentTc.endTime, Now) > 0 Then
                    Exit Sub
                End If
            End If

            ' The fix is converted to Single before classifying. Classification returns the first
            ' match in the order start circle, end circle, corridor.
            Select Case IsLngLatInCurrentPointConfig(tcb.CurrentTc, Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))
                Case EnumIsPointInRadius.无配置
                    Exit Sub
                ' A leave is recorded only when coming straight from the start circle, so corridor
                ' fixes before any start visit do nothing. The log passes Nothing, which becomes 0
                ' and False for the integer and boolean parameters.
                Case EnumIsPointInRadius.从起点到终点
                    '肯定是要先出
                    If tcb.CurrentStatus = EnumIsPointInRadius.在起点范围内 Then
                        '说明是出来了
                        WriteGpsPointTcLog(dbstr, tcb.CurrentTc.VehicleNo, Now, EnumIsPointInRadius.在起点范围内,
                                           tcb.CurrentTc.StartPtName, Nothing, Nothing)
                        '事件需要传递过去 从起点离开点
                        RaiseEvent leaveGpsPoint(sm, tcb.CurrentTc.VehicleNo, sm.MyTerminalID, sm.MyRecDate, tcb.CurrentTc.StartPtName)
                        '修改当前状态
                        tcb.CurrentStatus = EnumIsPointInRadius.从起点到终点
                    End If
                ' StartSm is replaced on every fix inside the start circle, so trip time counts
                ' from the last fix there, not the first.
                Case EnumIsPointInRadius.在起点范围内
                    '正常情况 先在起点
                    '赋值
                    tcb.StartSm = sm
                    '改变自己的状态
                    tcb.CurrentStatus = EnumIsPointInRadius.在起点范围内
                ' An end-circle fix counts only after the corridor state. Arriving directly from
                ' the start circle, or arriving again, is ignored.
                Case EnumIsPointInRadius.在终点范围内
                    '正常情况 先在起点 再到终点
                    If tcb.CurrentStatus = EnumIsPointInRadius.从起点到终点 Then
                        '赋值
                        tcb.EndSm = sm
                        '改变自己的状态
                        tcb.CurrentStatus = EnumIsPointInRadius.在终点范围内
                        '说明是到达了目的地
                        Dim totalSS As Integer = DateDiff(DateInterval.Second, tcb.StartSm.MyRecDate, tcb.EndSm.MyRecDate)
                        ' Example: StartSm at 08:00:00 and EndSm at 08:12:05 give totalSS 725.
                        ' With TimeLimite 600 the trip is flagged as timed out.
                        Dim tmpb As Boolean = False
                        ' A limit of zero or less turns the timeout check off, so tmpb stays
                        ' False.
                        If tcb.CurrentTc.TimeLimite > 0 Then
                            If totalSS > tcb.CurrentTc.TimeLimite Then tmpb = True
                        End If
                        '到这里才写入daka数据
                        WriteGpsPointTcLog(dbstr, tcb.CurrentTc.VehicleNo, Now, EnumIsPointInRadius.在终点范围内,
                                           tcb.CurrentTc.EndPtName, totalSS, tmpb)
                        '事件需要传递过去
                        RaiseEvent arrivalGpsPoint(sm, tcb.CurrentTc.VehicleNo, sm.MyRecDate, tcb.CurrentTc.EndPtName, totalSS, tmpb, sm.MyTerminalID)
                        '把对象的起始状态转为初始状态 方便重新计算
                        tcb.StartSm = New ClassSendMsg
                        ' The status stays at the end circle, so the next trip has to enter the
                        ' start circle again before a new leave can be recorded.
                        tcb.EndSm = New ClassSendMsg
                    End If
            End Select
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "JudgeForCurrentTc")
        End Try
    End Sub
    ''' <summary>
    ''' Opens a short-lived connection for each write. Errors are logged and swallowed, so the event
    ''' is still raised even when the row was not stored.
    ''' </summary>
    Private Sub WriteGpsPointTcLog(dbStr As String, vno As String, cTime As Date, isInOrOut As EnumIsPointInRadius, pointName As String, totalTime As Integer, isTimeOut As Boolean)
        Try
            '写入das 入库
            Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
                sqlCon.Open()
                Using sqlcmd As IDbCommand = sqlCon.CreateCommand
                    sqlcmd.Connection = sqlCon
                    sqlcmd.CommandType = CommandType.StoredProcedure
                    sqlcmd.CommandText = "WriteGpsPointTCLog"
                    AddIdbSQLParameter("@vehicleno", vno, sqlcmd)
                    AddIdbSQLParameter("@currenttime", cTime, sqlcmd)
                    AddIdbSQLParameter("@inOrOut", isInOrOut, sqlcmd)
                    AddIdbSQLParameter("@PointName", pointName, sqlcmd)
                    AddIdbSQLParameter("@totalTime", totalTime, sqlcmd)
                    AddIdbSQLParameter("@isTimeOut", isTimeOut, sqlcmd)
                    sqlcmd.ExecuteNonQuery()
                End Using
            End Using


        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "WriteGpsPointTcLog")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first route, in configuration order, whose start circle holds the
    ''' fix, or -1. When start circles overlap, the earlier route wins.
    ''' </summary>
    Private Function GetCurrentTcInTcList(ByVal tcb As ClassGpsPointTcForBatch, ByVal sm As ClassSendMsg) As Integer
        Try
            Dim tmpi As Integer = 0
            For Each tc In tcb.GpsPointTcList
                If IsLngLatInCurrentPointConfig(tc, Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude)) = EnumIsPointInRadius.在起点范围内 Then
                    Return tmpi
                End If
                tmpi += 1
            Next
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetCurrentTcInTcList")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' A radius of zero or less means the route is treated as unconfigured. An exception leaves the
    ''' function without an explicit return, so it yields the enum's default value.
    ''' </summary>
    Private Function IsLngLatInCurrentPointConfig(ByVal tcb As ClassGpsPointTC, ByVal lng As Single, ByVal lat As Single) As EnumIsPointInRadius
        Try
            If tcb.radius <= 0 Then Return EnumIsPointInRadius.无配置
            ' GetDistance is scaled by 1000 and converted with CInt, which rounds, before it is
            ' compared with radius. For example, 0.1234 becomes 123, which is inside a radius of
            ' 150.
            If CInt(NetLibrary.Mapx.ModuleMapx.GetDistance(tcb.StartLng, tcb.StartLat, lng, lat) * 1000) <= tcb.radius Then
                Return EnumIsPointInRadius.在起点范围内
            End If
            If CInt(NetLibrary.Mapx.ModuleMapx.GetDistance(tcb.EndLng, tcb.EndLat, lng, lat) * 1000) <= tcb.radius Then
                Return EnumIsPointInRadius.在终点范围内
            End If
            ' Reached only when the fix is outside both circles. The corridor test is
            ' IsPointInRect with the start and end points as its two corners.
            If IsPointInRect(New MMapPoint(tcb.StartLng, tcb.StartLat), New MMapPoint(tcb.EndLng, tcb.EndLat), New MMapPoint(lng, lat)) Then
                Return EnumIsPointInRadius.从起点到终点
            End If
            Return EnumIsPointInRadius.不在起点也不在终点
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "IsLngLatInCurrentPointConfig")
        End Try
    End Function
    ''' <summary>
    ''' Collects every route for one terminal in load order, and that order sets the priority used
    ''' by GetCurrentTcInTcList.
    ''' </summary>
    Private Function GetTCConfigListByTid(ByVal tid As String) As List(Of ClassGpsPointTC)
        Try
            Dim tmpl As New List(Of ClassGpsPointTC)
            For Each tc In gpsPointTcList
                If tc.TerminalID = tid Then
                    tmpl.Add(tc)
                End If
            Next
            Return tmpl
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetTCConfigByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 内存里永远是最新的数据，所以要经常刷新内存里的数据
    ''' </summary>
    Sub InitGpsPointTcForBatch(ByVal isNeedClear As Boolean)
        ' When isNeedClear is False, existing entries keep their trip state, and entries for
        ' terminals no longer configured are left in place.
        Try
            If isNeedClear Then gpsPointTcListForBatch.Clear()

            ' A terminal with N routes is visited N times: the first visit creates its entry, and
            ' the later visits rebuild the same route list again.
            For Each tc In gpsPointTcList
                '判断这个 缓存里有没有这个tid的TCB 如果有只覆盖值如果没有则新建一个TCB
                Dim tmp As Integer = IsGpsPointTcListForBatchContainsTid(tc.TerminalID)
                If tmp = -1 Then
                    Dim tcb As New ClassGpsPointTcForBatch
                    tcb.Tid = tc.TerminalID

                    tcb.GpsPointTcList = GetTCConfigListByTid(tc.TerminalID)
                    gpsPointTcListForBatch.Add(tcb)
                Else
                    With gpsPointTcListForBatch(tmp)
                        .Tid = tc.TerminalID
                        .GpsPointTcList = GetTCConfigListByTid(tc.TerminalID)
                        ' The trip under way keeps its state but follows the reloaded config.
                        If .CurrentTc IsNot Nothing AndAlso .CurrentTc.TerminalID = tc.TerminalID AndAlso .CurrentTc.Sn = tc.Sn Then .CurrentTc = tc
                    End With
                End If
            Next
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "InitGpsPointTcForBatch")
        End Try

    End Sub
    ''' <summary>
    ''' Linear search returning the first entry with this terminal ID, or -1 if none matches.
    ''' </summary>
    Private Function IsGpsPointTcListForBatchContainsTid(ByVal tid As String) As Integer
        Try
            Dim tmpi As Integer = 0
            For Each tcb In gpsPointTcListForBatch
                If tcb.Tid = tid Then
                    Return tmpi
                End If
                tmpi += 1
            Next
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "IsGpsPointTcListForBatchContainsTid")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Has no Try block, so a connection failure reaches the caller. The connection string is
    ''' stored first, so later timer ticks can use it.
    ''' </summary>
    Public Sub InitGpsPointTc(ByVal dbStr As String)
        databaseConnectStr = dbStr
        Using sqlCon = ModuleSql.GetIDbConntion(dbStr)
            sqlCon.Open()
            InitGpsPointTc(sqlCon)
        End Using

    End Sub
    Private Sub InitGpsPointTc(ByVal sqlCon As IDbConnection)
        Try
            ' The list is emptied before reading. If the read fails partway, it holds only the
            ' rows read so far, and the tracking list is not refreshed.
            gpsPointTcList.Clear()
            Using sqlcmd As IDbCommand = sqlCon.CreateCommand
                sqlcmd.Connection = sqlCon
                sqlcmd.CommandType = CommandType.StoredProcedure
                sqlcmd.CommandText = "readGpsPointTc"
                Dim r = sqlcmd.ExecuteReader()
                Do While r.Read()
                    Dim tmp = GetGPSPointTcFromReader(r)
                    If tmp IsNot Nothing Then
                        gpsPointTcList.Add(tmp)
                    End If
                Loop
            End Using
            ' This updates the tracking list in place, so in-progress status is kept across
            ' reloads.
            InitGpsPointTcForBatch(False)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "readGpsPointTc_Init")
        End Try
    End Sub
    ''' <summary>
    ''' Reads routes for one csn straight from the database without touching the cached lists. Has
    ''' no Try block, so a connection failure propagates.
    ''' </summary>
    Function GetGpsPointTcByCentersn(ByVal dbstr As String, ByVal csn As Integer) As List(Of ClassGpsPointTC)
        Using sqlc = ModuleSql.GetIDbConntion(dbstr)
            sqlc.Open()
            Return GetGpsPointTcByCentersn(sqlc, csn)
        End Using
    End Function
    Function GetGpsPointTcByCentersn(ByVal sqlCon As IDbConnection, ByVal csn As Integer) As List(Of ClassGpsPointTC)
        Try
            Using sqlCmd As IDbCommand = sqlCon.CreateCommand
                sqlCmd.Connection = sqlCon
                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCmd.CommandText = "GetGpsPointTCByCentersn"
                AddIdbSQLParameter("@csn", csn, sqlCmd)
                Using myreader = sqlCmd.ExecuteReader()
                    Dim tmpList As New List(Of ClassGpsPointTC)
                    While myreader.Read()
                        Dim tmpv = GetGPSPointTcFromReader(myreader)
                        If tmpv IsNot Nothing Then
                            tmpList.Add(tmpv)
                        End If
                    End While
                    Return tmpList
                End Using
            End Using
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGpsPointTcByCentersn")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps one configuration row, trimming the names and vehicle number. Any error returns
    ''' Nothing, and callers skip it.
    ''' </summary>
    Private Function GetGPSPointTcFromReader(ByVal r As IDataReader) As ClassGpsPointTC
        Try
            Dim tmp As New ClassGpsPointTC
            With tmp
                .EndLat = r("EndLat")
                .EndLng = r("EndLng")
                .EndPtName = Trim(r("EndPtName"))
                .radius = r("radius")
                .Sn = r("Sn")
                .StartLat = r("StartLat")
                .StartLng = r("StartLng")
                .StartPtName = Trim(r("StartPtName"))
                .TerminalID = r("TerminalID")
                .TimeLimite = r("TimeLimite")
                .VehicleNo = Trim(r("VehicleNo"))
                .VehicleSN = r("VehicleSN")

                ' The time-window columns are read through isDateDbNull instead of the direct
                ' casts used for the other columns.
                .startTime = isDateDbNull(r, "startTime")
                .endTime = isDateDbNull(r, "endTime")
            End With
            Return tmp
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetGPSPointTcFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reloads under listLock so that BatchTc cannot run during the reload. InitGpsPointTc already
    ''' rebuilds the tracking list, and the following call rebuilds it again with the same data.
    ''' </summary>
    Private Sub recConfigTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles recConfigTimer.Elapsed
        SyncLock listLock
            InitGpsPointTc(databaseConnectStr)
            InitGpsPointTcForBatch(False)
        End SyncLock
    End Sub
End Class
