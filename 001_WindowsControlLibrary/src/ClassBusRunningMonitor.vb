' Tracks buses from their GPS reports. init reads from the database every bus bound to a road,
' with its stations, keyed by terminal ID. BatchRec is then fed each position report. For each
' report it fires the station alerts registered through SetArrivalAlert and keeps a short,
' time-sorted trail of positions. It then picks the nearest station and its two neighbours, infers
' approaching or leaving and the travel direction, and raises busRunningState with a progress
' ratio. The query methods read the same shared tables. Save and Load persist only the alert,
' trail and direction tables, so init must still run before BatchRec can act.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.ServiceProcess
Imports System.Management
Imports System.Web.Script.Services
Imports System.Linq
Imports System.Xml.Serialization
Imports NetLibrary
Imports CommonDll
Imports NetLibrary.mapx.ModuleMapx
Imports System.IO
Public Class ClassBusRunningMonitor

    ''' <summary>
    ''' Minimum trail length BatchRec needs before judging state; the trail itself can reach
    ''' pointsCount + 1 entries, because the oldest point is dropped only when Count already exceeds
    ''' this.
    ''' </summary>
    Private pointsCount As Integer = 3
    ''' <summary>
    ''' Declared but not used by any method here; station lists come from busStationManager instead.
    ''' </summary>
    Private busRoadStationManager As New ClassBusRoadStationManager
    Private busRoadVehicleManager As New ClassBusRoadVehicleManager
    Private busRoadManager As New ClassBusRoadManager
    Private busStationManager As New ClassBusStationManager
    ''' <summary>
    ''' Per terminal ID, the recent accepted positions, kept sorted by MyRecDate. BatchRec feeds it,
    ''' the direction judge reads it, and the road and station queries take its last entry as the
    ''' current location.
    ''' </summary>
    Private runningHash As New ClassHashtableHelper(Of List(Of ClassSendMsg))
    ''' <summary>
    ''' Per terminal ID, the vehicle info loaded by init; BatchRec ignores any report whose terminal
    ''' is not in here.
    ''' </summary>
    Private runningVehicleList As New ClassHashtableHelper(Of ClassVehicleInfo)
    ''' <summary>
    ''' 公交运行状态列表
    ''' </summary>
    ''' <remarks></remarks>
    Private runningState As New ClassHashtableHelper(Of ClassBusRoadExt)
    ''' <summary>
    ''' Used only in init to turn a road-vehicle binding's vehicleSn into vehicle info.
    ''' </summary>
    Private viManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' Raised once per accepted report that reaches the end of BatchRec. roadExt.current holds the
    ''' station's stationNo during the event and an index afterwards, and stationIndex is the
    ''' nearest-station index.
    ''' </summary>
    Public Event busRunningState(sender As Object, state As EnumBusRunningState, vi As ClassVehicleInfo, sm As ClassSendMsg, roadExt As ClassBusRoadExt, station As ClassBusStation, stationIndex As Integer)
    ''' <summary>
    ''' 公交站点到站报警信息
    ''' </summary>
    ''' <remarks></remarks>
    Private arrivalAlertList As New ClassHashtableHelper(Of ClassBusStationGuid)
    ''' <summary>
    ''' busStationID对应的busStation，用来寻找站点的名称
    ''' </summary>
    ''' <remarks></remarks>
    Private busStationSortedList As New SortedList(Of Integer, ClassBusStation)
    ''' <summary>
    ''' Raised per watching guid when the bus is within the alert distance of a watched station; dis
    ''' is the GetDistance result rounded to a whole number, not the scaled value used in the
    ''' comparison.
    ''' </summary>
    Public Event busStationArriveAlert(sender As Object, terminalId As String, vno As String, station As ClassBusStation, guid As String, dis As Integer)

    ''' <summary>
    ''' Raised per watching guid on every report while the bus is still outside the alert distance
    ''' of a watched station, carrying the report's speed.
    ''' </summary>
    Public Event busStationRunning(sender As Object, terminalId As String, vno As String, station As ClassBusStation, guid As String, dis As Integer, speed As Integer)

    ''' <summary>
    ''' The three .mem files sit in the running directory; Save overwrites them and Load reads them
    ''' back.
    ''' </summary>
    Private arrivalAlertFile As String = getCurrentRunningDir() & "arrivalAlertSet.mem"
    Private runningHashFile As String = getCurrentRunningDir() & "runningHash.mem"
    ''' <summary>
    ''' Per terminal ID, a direction forced when the nearest station is the first (forward) or last
    ''' (reverse) on the road; once present it overrides the angle-based judgement in BatchRec.
    ''' </summary>
    Private runningDirectionHash As New ClassHashtableHelper(Of EnumBusDir)
    Private runningDirectionFile As String = getCurrentRunningDir() & "runningDirection.mem"
    ''' <summary>
    ''' Persists the alert registrations, position trails and forced directions, but not
    ''' runningState or runningVehicleList, which only init rebuilds.
    ''' </summary>
    Public Sub Save()
        ModuleMem.SaveMemFileFromT(arrivalAlertFile, arrivalAlertList, "", FileMode.Create)
        runningHash.Save(runningHashFile)
        runningDirectionHash.Save(runningDirectionFile)
    End Sub
    ''' <summary>
    ''' Replaces the alert table only when the file yields a non-null table, so a missing or
    ''' unreadable file keeps whatever alerts are already registered.
    ''' </summary>
    Public Sub Load()
        Dim tmp As ClassHashtableHelper(Of ClassBusStationGuid) = ModuleMem.ReadMemFile2T(Of ClassHashtableHelper(Of ClassBusStationGuid))(arrivalAlertFile)
        If tmp IsNot Nothing Then
            Me.arrivalAlertList = tmp
            ClassMyLog.WriteEntry($"tmp is not nothing,keys:{String.Join(",", tmp.GetKeys)}")
        Else
            ClassMyLog.WriteEntry("tmp is nothing")

        End If
        runningHash.Load(runningHashFile)
        runningDirectionHash.Load(runningDirectionFile)

    End Sub

    ''' <summary>
    ''' Registers guid to be alerted when terminalID's bus nears station stationSn. Calling
    ''' RemoveGuid before Add re-files a guid that was already watching another station on this
    ''' terminal. BatchArrivalAlert consumes the entry once the bus comes within range.
    ''' </summary>
    Public Sub SetArrivalAlert(ByVal terminalID As String, ByVal guid As String, ByVal stationSn As Integer)
        Dim tmp As ClassBusStationGuid
        tmp = arrivalAlertList.GetValue(terminalID)
        If tmp Is Nothing Then
            tmp = New ClassBusStationGuid
        End If
        tmp.RemoveGuid(guid)
        tmp.Add(stationSn, guid)
        arrivalAlertList.Add(terminalID, tmp, 0)
    End Sub
    Dim _dbStr As String
    Dim _alertDis As Integer
    ''' <summary>
    ''' Only stores the settings; nothing is loaded until init is called.
    ''' </summary>
    Sub New(ByVal dbStr As String, ByVal alertDis As Integer)
        Try
            _dbStr = dbStr
            ' Compared in BatchArrivalAlert against the GetDistance result multiplied by 1000.
            _alertDis = alertDis
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the running tables from the database. A bus is added to runningVehicleList before its
    ''' road and stations are checked, so a bus whose road or station list is missing still passes
    ''' BatchRec's first lookup but stops at the runningState check. Station lists are merged by sn
    ''' into the shared busStationSortedList, where a later road's copy of a station replaces an
    ''' earlier one.
    ''' </summary>
    Sub init()
        Try
            Using conn As IDbConnection = ModuleSql.GetIDbConntion(_dbStr)
                conn.Open()
                ' The -1 argument is passed as-is to GetListBy; a Nothing result aborts the whole
                ' load.
                Dim brvList = busRoadVehicleManager.GetListBy(conn, -1)
                If brvList Is Nothing Then
                    ClassMyLog.WriteEntry("公交 brvList Is Nothing")
                    Exit Sub
                End If

                For Each brv As ClassBusRoadVehicle In brvList
                    Dim vi As ClassVehicleInfo = viManager.GetVehicleInfoByVsn(brv.vehicleSn, conn, False, False, -1)
                    If vi Is Nothing Then
                        ClassMyLog.WriteEntry($"公交 vi Is Nothing，{brv.vehicleSn}")
                        Continue For
                    End If
                    ' Keyed by terminal ID because position reports identify buses by
                    ' MyTerminalID, not by vehicle serial number.
                    runningVehicleList.Add(vi.TerminalID, vi, 0)
                    ClassMyLog.WriteEntry($"添加公交运行,线路{brv.roadSn}的 {vi.TerminalID}")
                    Dim br = busRoadManager.GetClassById(conn, brv.roadSn)
                    If br Is Nothing Then
                        ClassMyLog.WriteEntry($"公交 road Is Nothing，{brv.roadSn},{vi.TerminalID}")
                        Continue For
                    End If
                    Dim busStationList As List(Of ClassBusStation) = busStationManager.GetListByFlag(conn, brv.roadSn)
                    If busStationList Is Nothing Then
                        ClassMyLog.WriteEntry($"公交 stationList Is Nothing，{brv.roadSn},{vi.TerminalID}")
                        Continue For
                    End If
                    ' The lookup is shared across all roads so BatchArrivalAlert can resolve any
                    ' station sn, whichever road the bus runs.
                    For Each bs In busStationList
                        If busStationSortedList.ContainsKey(bs.sn) = False Then
                            busStationSortedList.Add(bs.sn, bs)
                        Else
                            busStationSortedList(bs.sn) = bs
                        End If
                    Next
                    ClassMyLog.WriteEntry($"公交 {brv.roadSn},{vi.TerminalID},站点数:{busStationList.Count}")
                    Dim one As New ClassBusRoadExt
                    With one
                        ' Road properties are copied by name into the extended record, then the
                        ' station list and vehicle identity are attached; this record is what
                        ' BatchRec updates and the queries deep-copy.
                        ModuleMem.CopyDataByPropertyName(br, one)
                        .stationList = busStationList
                        .vno = vi.VehicleNO
                        .tid = vi.TerminalID
                    End With
                    runningState.Add(vi.TerminalID, one, 0)

                Next
                ClassMyLog.WriteEntry($"共添加,公交 运行车辆{runningVehicleList.GetCount}个")
            End Using

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ New" & ex.StackTrace)
        End Try



    End Sub


    ''' <summary>
    ''' Checks each registered station for this terminal against the new position. Within range,
    ''' every watching guid gets busStationArriveAlert and the station is queued for removal, so
    ''' each registration fires once. Otherwise each guid gets a busStationRunning progress event.
    ''' For example, with _alertDis 200 and a station 0.15 away, 0.15 * 1000 = 150 &lt; 200 triggers
    ''' the alert.
    ''' </summary>
    Private Sub BatchArrivalAlert(ByVal sm As ClassSendMsg, vi As ClassVehicleInfo)
        Try

            Dim tmp As ClassBusStationGuid = arrivalAlertList.GetValue(sm.MyTerminalID)
            If tmp Is Nothing Then
                Exit Sub
            End If
            Dim removeStationSnList As New List(Of String)
            For Each one In tmp.GetKeys

                Dim bs As ClassBusStation = Nothing
                ' A station sn that no loaded road contains is skipped, leaving its registration
                ' in place.
                busStationSortedList.TryGetValue(one, bs)
                If bs Is Nothing Then
                    ClassMyLog.WriteEntry($"{vi.VehicleNO}属于公交，busStationSortedList中的{one}为空")
                    Continue For
                End If
                Dim guidList As List(Of String) = tmp.GetValue(one)

                Dim dis As Double
                dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude))

                If dis * 1000 < _alertDis Then

                    For Each curGuid In guidList
                        RaiseEvent busStationArriveAlert(Me, sm.MyTerminalID, sm.Vno, bs, curGuid, Math.Round(dis))
                        ClassMyLog.WriteEntry($"{vi.VehicleNO}属于公交，站点列表:{String.Join(",", tmp.GetKeys)},判断距离{bs.name}有{dis * 1000}，小于{_alertDis},发送报警,{curGuid}")
                    Next
                    ' Removal is deferred until after the loop so the key collection being
                    ' enumerated is not changed mid-iteration.
                    removeStationSnList.Add(one)
                Else
                    For Each curGuid In guidList
                        RaiseEvent busStationRunning(Me, sm.MyTerminalID, sm.Vno, bs, curGuid, Math.Round(dis), sm.MyRecSpeed)
                        ClassMyLog.WriteEntry($"{vi.VehicleNO}属于公交，站点列表:{String.Join(",", tmp.GetKeys)},判断距离{bs.name}有{dis * 1000}，大于{_alertDis},{curGuid}")
                    Next
                End If

            Next
            For Each one In removeStationSnList
                tmp.Remove(one)
            Next

            ' Stores the trimmed set back even when nothing was removed.
            arrivalAlertList.Update(sm.MyTerminalID, tmp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "BatchArrivalAlert")
        End Try


    End Sub
    ''' <summary>
    ''' Classifies the bus relative to the current, previous and next stations from each station's
    ''' distance trend over the trail. It then picks a direction from a decision table that, in
    ''' ambiguous cases, compares the distances to the previous and next stations or how closely the
    ''' heading points at each. Results come back only through the ByRef parameters. state simply
    ''' mirrors curState when that is approaching or leaving, and isReverse is left unchanged for
    ''' any combination the table does not cover.
    ''' </summary>
    Private Function JudgeDirectionByAngle(ByVal curStation As ClassBusStation, ByVal preStation As ClassBusStation, ByVal nextStation As ClassBusStation, ByVal sm As ClassSendMsg, PosList As List(Of ClassSendMsg), ByRef curState As EnumBusRunningState, ByRef preState As EnumBusRunningState, ByRef nextState As EnumBusRunningState, ByRef state As EnumBusRunningState, ByRef isReverse As EnumBusDir)
        ' Current distances, rounded to two decimals by GetDis, for the tie-break cases.
        Dim preDis As Double = GetDis(sm, preStation)
        Dim curDis As Double = GetDis(sm, curStation)
        Dim nextDis As Double = GetDis(sm, nextStation)

        ' Distance series over the whole trail, oldest first because the trail is sorted by date.
        Dim preList = GetDisList(PosList, preStation)
        Dim nextList = GetDisList(PosList, nextStation)
        Dim curList = GetDisList(PosList, curStation)

        Dim curStationAngle = GetStationToCarAngle(curStation, sm)
        Dim preStationAngle = GetStationToCarAngle(preStation, sm)
        Dim nextStationAngle = GetStationToCarAngle(nextStation, sm)

        ' Gap between the bearing to each station and the reported heading; a smaller gap means
        ' the bus points more nearly at that station.
        Dim dis1 = Math.Abs(preStationAngle - sm.MyRecAngel)
        Dim dis2 = Math.Abs(curStationAngle - sm.MyRecAngel)
        Dim dis3 = Math.Abs(nextStationAngle - sm.MyRecAngel)

        preState = GetBusRunningState(preList, "公交上一站", sm, preStation)
        nextState = GetBusRunningState(nextList, "公交下一站", sm, nextStation)
        curState = GetBusRunningState(curList, "公交本站", sm, curStation)
        Try
            Select Case curState
                Case EnumBusRunningState.离站
                    state = EnumBusRunningState.离站
                    Select Case preState
                        Case EnumBusRunningState.进站
                            Select Case nextState
                                Case EnumBusRunningState.进站
                                    ' Leaving the current stop while approaching both neighbours:
                                    ' if the heading lines up better with the previous station,
                                    ' the bus is taken to be running backwards.
                                    If dis1 < dis3 Then
                                        isReverse = EnumBusDir.反向
                                    Else
                                        isReverse = EnumBusDir.同向_正向
                                    End If
                                Case EnumBusRunningState.离站
                                    isReverse = EnumBusDir.反向
                            End Select
                        Case EnumBusRunningState.离站
                            Select Case nextState
                                Case EnumBusRunningState.进站
                                    isReverse = EnumBusDir.同向_正向
                                Case EnumBusRunningState.离站
                                    ' Leaving all three stations: being nearer the previous
                                    ' station is read as having come from the next one, so
                                    ' reverse.
                                    If preDis < nextDis Then
                                        isReverse = EnumBusDir.反向
                                    Else
                                        isReverse = EnumBusDir.同向_正向
                                    End If
                            End Select
                    End Select
                Case EnumBusRunningState.进站
                    state = EnumBusRunningState.进站
                    Select Case preState
                        Case EnumBusRunningState.进站
                            Select Case nextState
                                Case EnumBusRunningState.进站
                                    ' Approaching all three stations: being nearer the previous
                                    ' station means the bus is still coming up the line in order,
                                    ' so forward.
                                    If preDis < nextDis Then
                                        isReverse = EnumBusDir.同向_正向
                                    Else
                                        isReverse = EnumBusDir.反向
                                    End If
                                Case EnumBusRunningState.离站
                                    isReverse = EnumBusDir.反向
                            End Select
                        Case EnumBusRunningState.离站
                            Select Case nextState
                                Case EnumBusRunningState.进站
                                    isReverse = EnumBusDir.同向_正向
                                Case EnumBusRunningState.离站
                                    If preDis < nextDis Then
                                        isReverse = EnumBusDir.同向_正向
                                    Else
                                        isReverse = EnumBusDir.反向
                                    End If
                            End Select
                    End Select
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ BatchRec2 " & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Linear scan for the station nearest the report. On ties the earliest index wins, an empty
    ''' list yields 0, and -1 is returned only when an exception is caught.
    ''' </summary>
    Private Function GetMinDisStation(ByVal road As ClassBusRoadExt, ByVal sm As ClassSendMsg) As Integer
        Dim tmpDis As Double = -1
        Dim index As Integer = 0
        Try

            For i As Integer = 0 To road.stationList.Count - 1
                Dim bs = road.stationList(i)
                Dim dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude))
                ' -1 marks "no distance yet", so the first station always seeds the minimum.
                If tmpDis = -1 Then
                    tmpDis = dis
                    index = i
                Else
                    If dis < tmpDis Then
                        tmpDis = dis
                        index = i
                    End If
                End If
            Next
            Return index

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ BatchRec3 " & ex.StackTrace)
            GoTo err
        End Try
        Exit Function
err:
        ClassMyLog.WriteEntry($"GetMinDisStation,{road.stationList.Count}")
        Return -1
    End Function

    ''' <summary>
    ''' Main entry for each GPS report, and the order of steps matters. Alerts are checked before
    ''' the trail filter, so even duplicate or standing-still reports can fire them. The report is
    ''' added to the trail, and no judgement is made until the trail holds pointsCount points. Then
    ''' the nearest station and its neighbours drive the direction and progress calculation, and the
    ''' updated state is stored back.
    ''' </summary>
    Public Sub BatchRec(ByVal sm As ClassSendMsg)
        Try

            Dim vi = runningVehicleList.GetValue(sm.MyTerminalID)
            If vi Is Nothing Then
                Exit Sub
            End If
            ' Vno is filled here so alert events and logs downstream can name the vehicle.
            sm.Vno = vi.VehicleNO
            If sm.IsValideGpsInfo <> EnumIsValideGps.有效 Then
                ClassMyLog.WriteEntry($"公交 {sm.MyTerminalID}的定位不好")
                Exit Sub
            End If
            BatchArrivalAlert(sm, vi)
            Dim tmpList As List(Of ClassSendMsg) = Me.runningHash.GetValue(sm.MyTerminalID)
            If tmpList Is Nothing Then
                tmpList = New List(Of ClassSendMsg)
                ' A deep copy is stored so later changes to the caller's message object do not
                ' alter the history.
                tmpList.Add(DeepCopyByReflect(sm, ""))
            Else


                Dim node = tmpList(tmpList.Count - 1)
                ' A report at exactly the same coordinates as the last one adds no movement
                ' information and is dropped.
                If node.MyRecLongtitude = sm.MyRecLongtitude AndAlso node.MyRecLatitude = sm.MyRecLatitude Then
                    Exit Sub
                End If
                ' Two consecutive zero-speed reports are dropped so a parked bus does not flood
                ' the trail.
                If node.MyRecSpeed = 0 AndAlso sm.MyRecSpeed = 0 Then
                    Exit Sub
                End If


                ' Trim before adding: with 4 points, one is removed and the new one added (4
                ' again); with 3, nothing is removed, giving 4. So the trail holds at most
                ' pointsCount + 1 points.
                If tmpList.Count > Me.pointsCount Then
                    tmpList.RemoveAt(0)
                End If
                tmpList.Add(DeepCopyByReflect(sm, ""))
                If tmpList.Count >= 2 Then
                    ' Sorting by report time keeps the distance series in chronological order even
                    ' if reports arrive out of order.
                    tmpList.Sort(Function(a As ClassSendMsg, b As ClassSendMsg)

                                     Return a.MyRecDate.CompareTo(b.MyRecDate)

                                 End Function)
                End If

            End If
            If runningHash.Add(sm.MyTerminalID, tmpList, 0) = False Then
                ClassMyLog.WriteEntry($"err:{sm.MyTerminalID},添加出错,{ClassJSONHelper.JsSerializeShared(sm)}")
            End If
            ' Fewer points than pointsCount are too few to see a distance trend, so judgement
            ' waits for more reports.
            If tmpList.Count < Me.pointsCount Then
                ClassMyLog.WriteEntry($"{vi.VehicleNO}属于公交，点数太小{tmpList.Count}，退出")
                Exit Sub
            End If
            '以上代码加入队列，包含到站预报
            '以下代码判断是否在线路上，如果在，则判断到站出站预报
            Dim brs As ClassBusRoadExt = runningState.GetValue(sm.MyTerminalID)
            If brs Is Nothing Then
                ClassMyLog.WriteEntry($"{vi.VehicleNO}属于公交，但{sm.MyTerminalID}不在runningState中，退出")
                Exit Sub
            End If
            If brs.stationList.Count = 0 Then

                Exit Sub
            End If
            ' GetMinDisStation returns -1 only when it caught an exception.
            Dim minDisIndex As Integer = GetMinDisStation(brs, sm)
            If minDisIndex = -1 Then
                ClassMyLog.WriteEntry($"{minDisIndex}为-1,{brs.stationList.Count}")
                Exit Sub
            End If
            Dim curBs As ClassBusStation = brs.stationList(minDisIndex)
            Dim preBs As ClassBusStation
            Dim nextBs As ClassBusStation
            Try


                ' At the first station there is no previous stop, so preBs repeats the current one
                ' and the bus is recorded as heading forward, since it can only leave toward the
                ' rest of the line.
                If minDisIndex <= 0 Then
                    preBs = brs.stationList(0)
                    brs.isReverse = False
                    Dim reverseFlag As EnumBusDir = EnumBusDir.同向_正向
                    If runningDirectionHash.Add(sm.MyTerminalID, reverseFlag, 0) = False Then
                        ClassMyLog.WriteEntry($"err:{sm.MyTerminalID}")
                    End If
                Else
                    preBs = brs.stationList(minDisIndex - 1)
                End If
                ' At the last station there is no next stop, so nextBs repeats the current one and
                ' the direction is recorded as reverse. A one-station road hits both branches and
                ' ends up reverse.
                If minDisIndex >= brs.stationList.Count - 1 Then

                    brs.isReverse = True
                    Dim reverseFlag As EnumBusDir = EnumBusDir.反向
                    If runningDirectionHash.Add(sm.MyTerminalID, reverseFlag, 0) = False Then
                        ClassMyLog.WriteEntry($"err:{sm.MyTerminalID}")
                    End If
                    nextBs = brs.stationList(brs.stationList.Count - 1)
                Else
                    nextBs = brs.stationList(minDisIndex + 1)
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, $"batchrec1111,{minDisIndex}")
            End Try


            Dim curState As EnumBusRunningState
            Dim preState As EnumBusRunningState
            Dim nextState As EnumBusRunningState
            Dim state As EnumBusRunningState = EnumBusRunningState.未知
            Dim ReverseState As EnumBusDir

            JudgeDirectionByAngle(curBs, preBs, nextBs, sm, tmpList, curState, preState, nextState, state, ReverseState)
            ' A direction forced at a terminal station takes precedence over the per-report angle
            ' judgement, which is used only for buses never seen at either end.
            If runningDirectionHash.isContainsKey(sm.MyTerminalID) Then
                Select Case runningDirectionHash.GetValue(sm.MyTerminalID)
                    Case EnumBusDir.同向_正向
                        brs.isReverse = False
                    Case EnumBusDir.反向
                        brs.isReverse = True
                End Select

            Else
                Select Case ReverseState
                    Case EnumBusDir.同向_正向
                        brs.isReverse = False
                    Case EnumBusDir.反向
                        brs.isReverse = True
                End Select
            End If
            Dim bakMinDisIndex As Integer = minDisIndex
            Try


                ' current is set to the stationNo only for the event; the index is restored before
                ' storing, because the road and station queries compare current with list indexes.
                brs.current = minDisIndex

                If minDisIndex <> -1 Then
                    brs.current = brs.stationList(minDisIndex).stationNo
                End If


                Dim disBase = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), Convert.ToDouble(preBs.lng), Convert.ToDouble(preBs.lat))
                Dim distemp = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), Convert.ToDouble(curBs.lng), Convert.ToDouble(curBs.lat))
                Dim distance As Double = distemp
                Dim disNext = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(sm.MyRecLongtitude), Convert.ToDouble(sm.MyRecLatitude), Convert.ToDouble(nextBs.lng), Convert.ToDouble(nextBs.lat))
                brs.dis = distance
                Dim arrivalFlag As Boolean = False
                ' Counts as arrived when the GetDistance result to the nearest station is below
                ' 0.1.
                If brs.dis < 0.1 Then
                    arrivalFlag = True
                End If

                Dim stationDis As Double
                ' percent is the distance to the current station divided by the gap to the
                ' neighbour on the relevant side. Approaching gives a positive ratio and leaving a
                ' negative one, because stationDis is negated. In reverse the neighbours swap
                ' roles, so nextBs is the stop behind the bus.
                If brs.isReverse Then
                    If curState = EnumBusRunningState.进站 Then
                        stationDis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(nextBs.lng), Convert.ToDouble(nextBs.lat), Convert.ToDouble(curBs.lng), Convert.ToDouble(curBs.lat))
                        If stationDis = 0 Then
                            brs.percent = 0
                        Else
                            ' For example, 0.3 from the current station with a 1.2 gap gives 0.25.
                            ' FormatNumber rounds to two decimals and yields a string that is
                            ' converted back on assignment.
                            brs.percent = FormatNumber(brs.dis / stationDis, 2)

                        End If
                        ClassMyLog.WriteEntry($"{sm.Vno},公交反向，上一站{nextBs.name}状态:{nextState}距离:{disNext}-----当前站{curBs.name}状态:{curState},到站:{arrivalFlag}距离:{distemp}-----下一站{preBs.name}状态:{preState},距离:{disBase},{stationDis},{brs.percent}")
                    Else
                        ' Leaving while reversing: the gap is measured toward preBs, the stop
                        ' ahead in reverse order. The minus sign makes percent negative, e.g. 0.3
                        ' / -1.2 = -0.25.
                        stationDis = -NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(preBs.lng), Convert.ToDouble(preBs.lat), Convert.ToDouble(curBs.lng), Convert.ToDouble(curBs.lat))
                        If stationDis = 0 Then
                            brs.percent = 0
                        Else
                            brs.percent = FormatNumber(brs.dis / stationDis, 2)
                        End If
                        ClassMyLog.WriteEntry($"{sm.Vno},公交反向，上一站{nextBs.name}状态:{nextState}距离:{disNext}-----当前站{curBs.name}状态:{curState},到站:{arrivalFlag}距离:{distemp}-----下一站{preBs.name}状态:{preState},距离:{disBase},{stationDis},{brs.percent}")

                    End If

                Else
                    If curState = EnumBusRunningState.进站 Then
                        stationDis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(preBs.lng), Convert.ToDouble(preBs.lat), Convert.ToDouble(curBs.lng), Convert.ToDouble(curBs.lat))
                        If stationDis = 0 Then
                            brs.percent = 0
                        Else
                            brs.percent = FormatNumber(brs.dis / stationDis, 2)
                        End If
                        ClassMyLog.WriteEntry($"{sm.Vno},公交正向，上一站{preBs.name}状态:{preState},距离:{disBase}-----当前站{curBs.name}状态:{curState},到站:{arrivalFlag},距离:{distemp}-----下一站{nextBs.name}状态:{nextState},距离:{disNext},{stationDis},{brs.percent}")

                    Else
                        stationDis = -NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(nextBs.lng), Convert.ToDouble(nextBs.lat), Convert.ToDouble(curBs.lng), Convert.ToDouble(curBs.lat))
                        If stationDis = 0 Then
                            brs.percent = 0
                        Else
                            brs.percent = FormatNumber(brs.dis / stationDis, 2)
                        End If
                        ClassMyLog.WriteEntry($"{sm.Vno},公交正向，上一站{preBs.name}状态:{preState},距离:{disBase}-----当前站{curBs.name}状态:{curState},到站:{arrivalFlag},距离:{distemp}-----下一站{nextBs.name}状态:{nextState},,距离:{disNext},{stationDis},{brs.percent}")

                    End If
                End If
                ' A ratio beyond ±1 means the bus is farther than a full station gap away, so the
                ' progress display is reset to 0.
                If brs.percent > 1 OrElse brs.percent < -1 Then
                    brs.percent = 0

                End If

                RaiseEvent busRunningState(Me, state, vi, sm, brs, curBs, minDisIndex)
                brs.current = bakMinDisIndex

                ' The record is a reference held in runningState; Update stores it back under the
                ' terminal key.
                runningState.Update(sm.MyTerminalID, brs)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ BatchRec1 " & ex.StackTrace)
            End Try
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ BatchRec" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Bearing from the report position to the station in degrees, from Atan2 of the longitude
    ''' difference over the latitude difference. 0 points along increasing latitude and 90 along
    ''' increasing longitude, with results in -180..180. A zero latitude difference is handled
    ''' explicitly, and identical points give 0.
    ''' </summary>
    Private Function GetStationToCarAngle(ByVal station As ClassBusStation, sm As ClassSendMsg) As Double
        Dim angel As Double
        If station.lat - sm.MyRecLatitude = 0 Then
            Select Case station.lng - sm.MyRecLongtitude
                Case Is > 0
                    angel = 90
                    Return angel
                Case Is = 0
                    angel = 0
                    Return angel
                Case Is < 0
                    angel = -90
                    Return angel
            End Select
        End If

        angel = Math.Atan2((station.lng - sm.MyRecLongtitude), (station.lat - sm.MyRecLatitude)) * 180 / Math.PI
        Return angel
    End Function

    ''' <summary>
    ''' True when the distances never increase from one point to the next, i.e. the bus is closing
    ''' in or standing still; it walks newPos, the array filled by BatchSamplingDouble from Pos.
    ''' </summary>
    Private Function isInPort(ByVal Pos As Double()) As Boolean
        Dim i As Integer = 0
        Dim newPos(Pos.Count - 1) As Double
        BatchSamplingDouble(newPos, Pos)
        While i < newPos.Length - 1
            If newPos(i) < newPos(i + 1) Then
                Return False
            End If
            i += 1
        End While
        Return True
    End Function
    ''' <summary>
    ''' Returns False as soon as a raw distance in prePos decreases between consecutive points, so
    ''' True means the bus never got closer.
    ''' </summary>
    Private Function isOutPort(ByVal prePos As Double()) As Boolean
        Dim i As Integer = 0
        Dim newPrePos(prePos.Count - 1) As Double
        BatchSamplingDouble(newPrePos, prePos)
        While i < newPrePos.Length - 1
            If prePos(i) > prePos(i + 1) Then
                Return False
            End If
            i += 1
        End While
        Return True
    End Function
    ''' <summary>
    ''' Decides approaching or leaving from the distance series. It tries the in test first, so a
    ''' constant series counts as approaching. A mixed series falls back to the station bearing
    ''' times (heading - 180), and a non-negative product means approaching. For example, bearing 45
    ''' and heading 90 give 45 * -90 &lt; 0, so leaving.
    ''' </summary>
    Private Function GetBusRunningState(ByVal prePos As Double(), ByVal tag As String, ByVal sm As ClassSendMsg, station As ClassBusStation) As EnumBusRunningState
        Try
            If isInPort(prePos) Then
                Return EnumBusRunningState.进站

            End If
            If isOutPort(prePos) Then
                Return EnumBusRunningState.离站

            End If
            Dim stationAngle = GetStationToCarAngle(station, sm)
            If stationAngle * (sm.MyRecAngel - 180) >= 0 Then
                Return EnumBusRunningState.进站
            Else
                Return EnumBusRunningState.离站
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"GetBusRunningState,{prePos.Length},{tag},{ex.StackTrace}")
        End Try

    End Function
    ''' <summary>
    ''' Distance rounded to two decimals. CLng rounds the value times 100, e.g. 0.4567 → 45.67 → 46
    ''' → 0.46; the \ 1 leaves the already whole number unchanged.
    ''' </summary>
    Private Function GetDis(ByVal pos As ClassSendMsg, station As ClassBusStation) As Double
        Return (CLng(NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(station.lng), Convert.ToDouble(station.lat), Convert.ToDouble(pos.MyRecLongtitude), Convert.ToDouble(pos.MyRecLatitude)) * 100) \ 1) / 100
    End Function
    ''' <summary>
    ''' Same rounding as GetDis for every trail point, in trail order. On an exception, the
    ''' remaining entries stay 0.
    ''' </summary>
    Private Function GetDisList(ByVal posList As List(Of ClassSendMsg), station As ClassBusStation) As Double()
        Dim result(posList.Count - 1) As Double
        Try

            For i = 0 To posList.Count - 1
                result(i) = (CLng(NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(station.lng), Convert.ToDouble(station.lat), Convert.ToDouble(posList(i).MyRecLongtitude), Convert.ToDouble(posList(i).MyRecLatitude)) * 100) \ 1) / 100
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "GetDisList")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the live record, not a copy, so callers' changes reach runningState; Nothing is
    ''' returned (and logged) for unknown terminals.
    ''' </summary>
    Public Function GetRunningRoadByTerminalID(ByVal tid As String) As ClassBusRoadExt
        If runningState.GetValue(tid) Is Nothing Then
            ClassMyLog.WriteEntry($"{tid}对应 的是nothing")

        End If
        Return runningState.GetValue(tid)
    End Function
    ''' <summary>
    ''' Two passes. The first keeps terminals on road roadSn that have a trail point less than 3
    ''' hours old. The second deep-copies each record so dis can be set without touching live state.
    ''' stationSn -1 returns every such bus unchanged; otherwise only buses whose road has that
    ''' station are returned, with dis = distance from the latest point, or -1 once the bus has
    ''' passed it.
    ''' </summary>
    Public Function GetRunningRoadByRoadSn(ByVal roadSn As Integer, ByVal stationSn As Integer) As List(Of ClassBusRoadExt)
        Try
            Dim DevVsnList As New List(Of String)
            '获取线路内所有终端
            Dim vsnList As List(Of String) = runningState.GetKeys
            '与线路相应的终端id列表
            If vsnList Is Nothing Then
                ClassMyLog.WriteEntry($"公交 {roadSn}对应的终端列表为空")
                Dim emptyList As New List(Of ClassBusRoadExt)
                Return emptyList
            End If

            Try
                For Each vsn In vsnList
                    Try
                        Dim PointList As List(Of ClassSendMsg) = runningHash.GetValue(vsn)
                        If PointList Is Nothing OrElse PointList.Count = 0 Then
                            Continue For
                        End If
                        ' DateDiff counts whole hour boundaries crossed, so the cut-off follows
                        ' clock hours rather than exact elapsed time.
                        Dim tmpPosList As List(Of ClassSendMsg) = (From sm As ClassSendMsg In PointList
                                                                   Where DateDiff(DateInterval.Hour, sm.MyRecDate, Now) < 3
                                                                   Select sm).ToList

                        If tmpPosList Is Nothing OrElse tmpPosList.Count = 0 Then
                            Continue For
                        End If

                        Dim one As ClassBusRoadExt = runningState.GetValue(vsn)
                        If one Is Nothing Then

                            Continue For
                        End If
                        If one.sn = roadSn Then
                            '针对所有在线路上的进行遍历
                            DevVsnList.Add(vsn)

                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation112 " & ex.StackTrace)
                    End Try
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation1 " & ex.StackTrace)
            End Try

            Dim result As New List(Of ClassBusRoadExt)
            Try
                For Each vsn In DevVsnList
                    Try


                        Dim one As ClassBusRoadExt = runningState.GetValue(vsn)
                        If one Is Nothing Then
                            ClassMyLog.WriteEntry($"公交 {roadSn}对应的终端{vsn}线路状态为空")
                            Continue For
                        End If
                        Dim tmp As ClassBusRoadExt = DeepCopyByReflect(one, "")
                        If stationSn = -1 Then
                            result.Add(tmp)
                            Continue For
                        End If
                        Dim stationIndex = GetStationIndexByStationSn(tmp.stationList, stationSn)
                        If stationIndex = -1 Then
                            Continue For
                        End If


                        Dim bs As ClassBusStation = tmp.stationList(stationIndex)

                        If tmp.isReverse Then
                            ' In reverse the station indexes count down, so the station is still
                            ' ahead while current (the stored index) is at or above it.
                            If tmp.current >= stationIndex Then

                                Dim PointList As List(Of ClassSendMsg) = runningHash.GetValue(vsn)
                                If PointList IsNot Nothing AndAlso PointList.Count > 0 Then
                                    Dim curNode = PointList(PointList.Count - 1)
                                    tmp.dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(curNode.MyRecLongtitude), Convert.ToDouble(curNode.MyRecLatitude))
                                    ' Rounds to one decimal, e.g. 1.26 → 12.6 → 13 → 1.3.
                                    tmp.dis = CLng(tmp.dis * 10) \ 1 / 10
                                    result.Add(tmp)
                                Else
                                    ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端{vsn}定位为空1")
                                End If

                            Else
                                tmp.dis = -1
                                tmp.dis = -1
                                result.Add(tmp)
                            End If
                        Else
                            ' Forward direction: the station is ahead while current is at or below
                            ' its index, e.g. current 2 and station 5 gets a distance, while
                            ' current 6 gets -1.
                            If tmp.current <= stationIndex Then

                                Dim PointList As List(Of ClassSendMsg) = runningHash.GetValue(vsn)
                                If PointList IsNot Nothing AndAlso PointList.Count > 0 Then
                                    Dim curNode = PointList(PointList.Count - 1)
                                    tmp.dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(curNode.MyRecLongtitude), Convert.ToDouble(curNode.MyRecLatitude))
                                    tmp.dis = CLng(tmp.dis * 10) \ 1 / 10
                                    result.Add(tmp)
                                Else
                                    ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端{vsn}定位为空")
                                End If
                            Else
                                tmp.dis = -1
                                tmp.dis = -1
                                result.Add(tmp)
                            End If

                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation211 " & ex.StackTrace)
                    End Try
                Next
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation2" & ex.StackTrace)
            End Try

            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation" & ex.StackTrace)
        End Try
        Return New List(Of ClassBusRoadExt)
    End Function
    ''' <summary>
    ''' Same ahead-or-passed logic as GetRunningRoadByRoadSn, but over every tracked terminal whose
    ''' road contains the station, with no road filter and no check on how old the last position is.
    ''' </summary>
    Public Function GetRunningRoadByStation(ByVal stationSn As Integer) As List(Of ClassBusRoadExt)
        Try

            Dim result As New List(Of ClassBusRoadExt)
            Dim vsnList As List(Of String) = runningState.GetKeys
            '与线路相应的终端id列表
            If vsnList Is Nothing Then
                ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端列表为空")
                Dim emptyList As New List(Of ClassBusRoadExt)
                Return emptyList
            End If

            For Each vsn In vsnList
                Dim one As ClassBusRoadExt = runningState.GetValue(vsn)
                If one Is Nothing Then
                    ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端{vsn}线路状态为空")
                    Continue For
                End If

                Dim tmp As ClassBusRoadExt = DeepCopyByReflect(one, "")

                Dim stationIndex = GetStationIndexByStationSn(tmp.stationList, stationSn)
                If stationIndex = -1 Then
                    Continue For
                End If


                Dim bs As ClassBusStation = tmp.stationList(stationIndex)

                If tmp.isReverse Then
                    ' current is the index restored at the end of BatchRec, so it is directly
                    ' comparable with stationIndex.
                    If tmp.current >= stationIndex Then

                        Dim PointList As List(Of ClassSendMsg) = runningHash.GetValue(vsn)
                        If PointList IsNot Nothing AndAlso PointList.Count > 0 Then
                            Dim curNode = PointList(PointList.Count - 1)
                            tmp.dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(curNode.MyRecLongtitude), Convert.ToDouble(curNode.MyRecLatitude))
                            tmp.dis = CLng(tmp.dis * 10) \ 1 / 10
                            result.Add(tmp)
                        Else
                            ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端{vsn}定位为空1")
                        End If

                    Else
                        tmp.dis = -1
                        tmp.dis = -1
                        result.Add(tmp)
                    End If
                Else
                    If tmp.current <= stationIndex Then

                        Dim PointList As List(Of ClassSendMsg) = runningHash.GetValue(vsn)
                        If PointList IsNot Nothing AndAlso PointList.Count > 0 Then
                            Dim curNode = PointList(PointList.Count - 1)
                            tmp.dis = NetLibrary.Mapx.ModuleMapx.GetDistance(Convert.ToDouble(bs.lng), Convert.ToDouble(bs.lat), Convert.ToDouble(curNode.MyRecLongtitude), Convert.ToDouble(curNode.MyRecLatitude))
                            tmp.dis = CLng(tmp.dis * 10) \ 1 / 10
                            result.Add(tmp)
                        Else
                            ClassMyLog.WriteEntry($"公交 {stationSn}对应的终端{vsn}定位为空")
                        End If
                    Else
                        tmp.dis = -1
                        tmp.dis = -1
                        result.Add(tmp)
                    End If

                End If
            Next

            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "ClassBusRunningMonitor_ GetRunningRoadByStation" & ex.StackTrace)
        End Try
        Return New List(Of ClassBusRoadExt)
    End Function
    ''' <summary>
    ''' First index whose sn matches, or -1 when the road does not serve that station; callers skip
    ''' the bus in that case.
    ''' </summary>
    Private Function GetStationIndexByStationSn(ByVal stationList As List(Of ClassBusStation), ByVal stationSn As Integer) As Integer
        For i = 0 To stationList.Count - 1
            If stationList(i).sn = stationSn Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
