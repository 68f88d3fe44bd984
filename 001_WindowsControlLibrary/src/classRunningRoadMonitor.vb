' Tracks vehicles against a planned route. Each position message passed to BatchRec is tested
' against the departure zone, the destination zone, the work zones and then the route lines, and
' the first area that contains the point decides the vehicle's new running status. Per-terminal
' status is kept in terminalRunStatusHash, which the vehicleInfoList setter seeds. roadTaskHash
' caches each terminal's task, along with a log loaded from the database on first use. Status
' changes are reported through vehicleRunningEvent before the stored status is overwritten, and
' speeding, overtime and off-route cases go through vehicleRunningAlertEvent. AddRoadTask and
' RemoveRoadTask keep roadTaskList and that cache in step.
Imports NetLibrary
Imports CommonDll.ModuleMem
Imports CommonDll.ClassMyLog
Imports NetLibrary.Mapx

Public Class ClassRunningRoadMonitor
  Inherits ClassRunningRoad
  Implements IDisposable
  ''' <summary>
  ''' Database string handed to the log manager when BatchRec first loads a terminal's task log.
  ''' </summary>
  Private _dbStr As String

#Region "运行轨迹管理"
  Private taskLogManager As New ClassRunningRoadLogManager
#End Region


  Public Sub New(dbStr As String)
    _dbStr = dbStr

  End Sub
  ''' <summary>
  ''' Current running status per terminal id. BatchRec ignores any terminal absent from this table,
  ''' so only terminals registered through the vehicleInfoList setter are monitored.
  ''' </summary>
  Private terminalRunStatusHash As Hashtable = Hashtable.Synchronized(New Hashtable)


  ''' <summary>
  ''' The last argument is the status before the change, because every raise happens before
  ''' terminalRunStatusHash is overwritten.
  ''' </summary>
  Public Event vehicleRunningEvent(sender As Object, sm As ClassSendMsg, runningStatus As EnumRunningRoadStatus, mml As Mapx.MMLine, roadTsk As ClassRunningRoadTask, preRunningStatus As EnumRunningRoadStatus)
  ''' <summary>
  ''' maxSpeed carries the route's speed limit; for speeding alerts it has already been raised to at
  ''' least 10.
  ''' </summary>
  Public Event vehicleRunningAlertEvent(sender As Object, sm As ClassSendMsg, alertType As EnumGBAlarm, mml As Mapx.MMLine, roadTsk As ClassRunningRoadTask, maxSpeed As Decimal)

  ''' <summary>
  ''' Returns the first task in roadTaskList whose terminalId matches, or Nothing.
  ''' </summary>
  Private Function GetTaskFromTaskListByTerminalid(tid As String) As ClassRunningRoadTask
    For Each tsk As ClassRunningRoadTask In roadTaskList
      If tsk.terminalId = tid Then
        Return tsk
      End If
    Next
    Return Nothing
  End Function
  ''' <summary>
  ''' Terminal id to task cache, filled lazily by BatchRec. AddRoadTask and RemoveRoadTask evict
  ''' entries so the next message reloads the task and its log.
  ''' </summary>
  Private roadTaskHash As Hashtable = Hashtable.Synchronized(New Hashtable)
  ''' <summary>
  ''' Read back as the zone argument when the vehicle later leaves that work zone onto a route line.
  ''' </summary>
  Private terminalZoneHash As Hashtable = Hashtable.Synchronized(New Hashtable) '终端最近进入的作业区域
  ''' <summary>
  ''' Handles one position report and causes at most one status transition. Any exception is logged
  ''' as Critical and swallowed, so callers never see it.
  ''' </summary>
  Public Sub BatchRec(sm As ClassSendMsg)
    Dim ct As ClassRunningRoadTask
    Dim b As Boolean
    Dim pt As MMapPoint
    Dim v As Mapx.MMLine

    Try
      If isOver Then Exit Sub


      If Not terminalRunStatusHash.ContainsKey(sm.MyTerminalID) Then Exit Sub
      Dim tsk As ClassRunningRoadTask = ct
      ct = roadTaskHash(sm.MyTerminalID)
      ' On a cache miss, a terminal without any task in roadTaskList has its message dropped.
      If ct Is Nothing Then

        tsk = GetTaskFromTaskListByTerminalid(sm.MyTerminalID)
        If tsk Is Nothing Then
          Exit Sub
        End If
        Dim tl As New ClassRunningRoadLog

        tl = taskLogManager.GetClassByTaskNo(_dbStr, tsk.taskNo)
        ' When no stored log exists, the task keeps whatever taskLog it already carried.
        If tl Is Nothing Then
        Else
          tsk.taskLog = tl
        End If
        If roadTaskHash.ContainsKey(sm.MyTerminalID) = False Then
          roadTaskHash.Add(sm.MyTerminalID, tsk)
        Else
          roadTaskHash(sm.MyTerminalID) = tsk
        End If
        ct = roadTaskHash(sm.MyTerminalID)

      End If

      '判断是否在目的地
      b = False

      ' Longitude becomes X and latitude Y, both narrowed to Single for the polygon and line
      ' tests.
      pt = New MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))
      Dim b18 As Boolean = False
      ' Areas are tested in a fixed order: departure, destination, work zones, route lines. Each
      ' match exits, so a point inside overlapping areas is handled only by the first.
      If Me.departZone <> -1 AndAlso Me.departZoneInfo IsNot Nothing Then
        b18 = Me.departZoneInfo.IsPointInPolyGon(pt)
        If b18 = True Then
          ' Inside the departure zone, any status other than 未出发 is reset to 未出发. A change from 未知
          ' is reported as 未出发; changes from the other statuses are reported as 回到出发区域.
          Dim departStatus As EnumRunningRoadStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
          If departStatus <> EnumRunningRoadStatus.未出发 Then
            Select Case departStatus
              Case EnumRunningRoadStatus.已到达
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.回到出发区域, Me.departZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.在途
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.回到出发区域, Me.departZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.在作业区域
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.回到出发区域, Me.departZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.未知
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.未出发, Me.departZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.未出发
            End Select
            terminalRunStatusHash(sm.MyTerminalID) = EnumRunningRoadStatus.未出发
            ct.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)

            ct.taskLog.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
            roadTaskHash(sm.MyTerminalID) = ct
          End If
          ' Exits even when nothing changed, so a point in the departure zone never reaches the
          ' line or deviation checks.
          Exit Sub
        End If
      End If
      Dim b17 As Boolean
      If Me.dstZone <> -1 AndAlso Me.dstZoneInfo IsNot Nothing Then
        b17 = Me.dstZoneInfo.IsPointInPolyGon(pt)
        If b17 = True Then
          '已到达目的地
          Dim dstStatus As EnumRunningRoadStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
          ' Entering the destination from any other status reports 已到达 and stamps arriveTime.
          ' Later reports inside the zone do not restamp it.
          If dstStatus <> EnumRunningRoadStatus.已到达 Then
            Select Case dstStatus
              Case EnumRunningRoadStatus.未知
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.已到达, Me.dstZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.未出发
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.已到达, Me.dstZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.在途
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.已到达, Me.dstZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
              Case EnumRunningRoadStatus.在作业区域
                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.已到达, Me.dstZoneInfo, ct, terminalRunStatusHash(sm.MyTerminalID))
            End Select
            terminalRunStatusHash(sm.MyTerminalID) = EnumRunningRoadStatus.已到达
            ct.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)

            ct.taskLog.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
            ct.taskLog.arriveTime = Now
            roadTaskHash(sm.MyTerminalID) = ct
          End If
          Exit Sub
        End If
      End If
      If Me.workZonesList IsNot Nothing Then
        For Each v In Me.workZonesList
          ' The first work zone containing the point wins. Entering it also overwrites
          ' taskLog.arriveTime.
          If v.IsPointInPolyGon(pt) = True Then
            Dim workStatus As EnumRunningRoadStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
            If workStatus <> EnumRunningRoadStatus.在作业区域 Then
              Select Case workStatus
                Case EnumRunningRoadStatus.未知
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在作业区域, v, ct, terminalRunStatusHash(sm.MyTerminalID))
                Case EnumRunningRoadStatus.未出发
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在作业区域, v, ct, terminalRunStatusHash(sm.MyTerminalID))
                Case EnumRunningRoadStatus.在途
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在作业区域, v, ct, terminalRunStatusHash(sm.MyTerminalID))
                Case EnumRunningRoadStatus.在作业区域
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在作业区域, v, ct, terminalRunStatusHash(sm.MyTerminalID))
              End Select
              terminalRunStatusHash(sm.MyTerminalID) = EnumRunningRoadStatus.在作业区域
              terminalZoneHash(sm.MyTerminalID) = v
              ct.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
              ct.taskLog.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
              ct.taskLog.arriveTime = Now
              roadTaskHash(sm.MyTerminalID) = ct
            End If
            Exit Sub
          End If
        Next
      End If

      b = False
      If lineList IsNot Nothing Then
        For Each v In lineList
          ' plDistance is floored at 50 and stored back. IsContainsPoint receives plDistance /
          ' 1000, so for example 50 gives 0.05.
          If Me.plDistance < 50 Then Me.plDistance = 50
          b = v.IsContainsPoint(pt, plDistance / 1000)
          If b = True Then

            Dim t2 As EnumRunningRoadStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
            ' Joining a line from another status sets 在途 and reports the area left: the
            ' destination for 已到达, the departure zone for 未出发 or 未知, and the remembered work zone
            ' for 在作业区域. departTime is stamped only when coming from 未出发.
            If t2 <> EnumRunningRoadStatus.在途 Then

              Select Case t2
                Case EnumRunningRoadStatus.已到达
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开到达区域, Me.dstZoneInfo, ct, CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus))
                Case EnumRunningRoadStatus.未出发
                  ct.taskLog.departTime = Now
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开出发区域, Me.departZoneInfo, ct, CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus))
                Case EnumRunningRoadStatus.未知
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开出发区域, Me.departZoneInfo, ct, CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus))
                Case EnumRunningRoadStatus.在作业区域
                  RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开作业区域, CType(terminalZoneHash(sm.MyTerminalID), Mapx.MMLine), ct, CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus))
              End Select

              terminalRunStatusHash(sm.MyTerminalID) = EnumRunningRoadStatus.在途

              ct.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)

              ct.taskLog.runningStatus = CType(terminalRunStatusHash(sm.MyTerminalID), EnumRunningRoadStatus)
              roadTaskHash(sm.MyTerminalID) = ct

            End If
            ' Runs on every on-line message, even without a status change. A Decimal compared with
            ' Nothing is compared with 0, so a zero limit disables the check. A limit below 10 is
            ' raised to 10; for example, 8 becomes 10, so a speed of 9 does not alert.
            If maxSpeed <> Nothing Then
              If maxSpeed < 10 Then maxSpeed = 10
              If sm.MyRecSpeed > maxSpeed Then
                RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.超速报警, v, ct, maxSpeed)
              End If
            End If

            ' DateDiff counts minutes, so maxRunTime is in minutes and must exceed 5. Resetting
            ' lastOverDateTime limits repeats to one alert per maxRunTime minutes; for example,
            ' with 30 the next alert comes at least 30 minutes later.
            If maxRunTime > 5 AndAlso ct.runningStatus = EnumRunningRoadStatus.在途 Then

              If DateDiff(DateInterval.Minute, ct.taskLog.lastOverDateTime, Now) > maxRunTime Then
                RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.超时报警, v, ct, maxSpeed)
                ct.taskLog.lastOverDateTime = Now

                roadTaskHash(sm.MyTerminalID) = ct
              End If

            End If
            Exit Sub
          End If
        Next
      End If

      ' Reached only when the point lies in no zone and on no line, because every match above
      ' exits. With no route lines, no deviation alert is raised.
      If b = False AndAlso b17 = False AndAlso b18 = False Then
        Dim ti As Integer = 0

        If lineList IsNot Nothing AndAlso lineList.Count > 0 Then

          ' With exactly one line, the alert names that line.
          If lineList.Count < 2 Then
            RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.偏离路线报警, lineList(0), ct, maxSpeed)
          Else

            '有多个线路时，取离车辆最近的一个线路，如果车辆不在该线路中，将产生报警信息
            Dim disList As New List(Of Decimal)
            Dim minDis As Decimal
            Dim curLine As Mapx.MMLine
            Dim dis As Decimal
            While ti < lineList.Count
              curLine = lineList(ti)
              dis = curLine.GetPointToLineDistance(pt)
              disList.Add(dis)
              ti += 1
            End While
            ' With several lines, the alert names the nearest one. IndexOf returns the first of
            ' equal minima; for example, distances 3, 1, 1 give index 1.
            minDis = (From l In disList Select l).Min
            ti = disList.IndexOf(minDis)
            RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.偏离路线报警, lineList(ti), ct, maxSpeed)
          End If
        End If

      End If
    Catch ex As Exception
      WriteException(ex, TraceEventType.Critical, "ClassRunningRoadMonitor_ BatchRec")
    End Try


  End Sub

  ''' <summary>
  ''' Fills this monitor from a route definition via CopyDataByPropertyName.
  ''' </summary>
  Public Sub FromRunningRoad(r As ClassRunningRoad)
    CopyDataByPropertyName(r, Me)

  End Sub

  ''' <summary>
  ''' A task with the same taskNo is replaced, and the new one is appended at the end. The old
  ''' task's terminal is evicted from roadTaskHash, so the next BatchRec reloads the task and its
  ''' log.
  ''' </summary>
  Public Sub AddRoadTask(tsk As ClassRunningRoadTask)
    Dim r As ClassRunningRoadTask = GetRoadTaskByTaskNo(tsk.taskNo)
    If r Is Nothing Then
      roadTaskList.Add(tsk)
    Else
      roadTaskList.Remove(r)
      roadTaskList.Add(tsk)
      roadTaskHash.Remove(r.terminalId)
    End If

  End Sub

  Private Function GetRoadTaskByTaskNo(tskNo As String) As ClassRunningRoadTask
    For Each tsk As ClassRunningRoadTask In roadTaskList
      If tsk.taskNo = tskNo Then
        Return tsk
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Removes the task with matching taskNo and evicts its terminal from the cache. An unknown
  ''' taskNo changes nothing.
  ''' </summary>
  Public Sub RemoveRoadTask(tsk As ClassRunningRoadTask)
    Dim r As ClassRunningRoadTask = GetRoadTaskByTaskNo(tsk.taskNo)
    If r IsNot Nothing Then
      roadTaskList.Remove(r)
      roadTaskHash.Remove(r.terminalId)
    End If
  End Sub


  ''' <summary>
  ''' These Shadows members hide the base class members of the same name, and BatchRec reads these
  ''' derived copies.
  ''' </summary>
  Public Shadows Property roadTaskList As New List(Of ClassRunningRoadTask)
  Public Shadows Property lineSnList As New List(Of Integer)
  Public Shadows Property lineList As New List(Of Mapx.MMLine)
  Public Shadows Property vehicleSnList As New List(Of Integer)
  Private _vehicleInfoList As New List(Of ClassVehicleInfo)
  Public Shadows Property vehicleInfoList As List(Of ClassVehicleInfo)
    Get
      Return _vehicleInfoList
    End Get
    Set(value As List(Of ClassVehicleInfo))
      _vehicleInfoList = value
      If value IsNot Nothing Then
        For Each vi In value
          ' New terminals start at 未知, and existing statuses are kept. Terminals missing from a
          ' newly assigned list stay in the table and are still tracked.
          If terminalRunStatusHash.ContainsKey(vi.TerminalID) = False Then terminalRunStatusHash.Add(vi.TerminalID, EnumRunningRoadStatus.未知)
        Next
      End If
    End Set
  End Property
  Private _lineSnListStr As String
  Public Shadows Property lineSnListStr As String
    Get
      Return _lineSnListStr
    End Get
    Set(value As String)
      _lineSnListStr = value
      ' Each set re-parses the string into lineSnList with
      ' ConvertStringSplitWithDouHao2ListOfInteger, dropping empty entries. lineList is left
      ' untouched.
      lineSnList = ConvertStringSplitWithDouHao2ListOfInteger(value, StringSplitOptions.RemoveEmptyEntries)

    End Set
  End Property
  Public Shadows Property departZoneInfo As New Mapx.MMLine
  Public Shadows Property dstZoneInfo As New Mapx.MMLine
  Public Shadows Property workZonesList As New List(Of Mapx.MMLine)
  Public Shadows Property groupList As New List(Of ClassGroup)


#Region "IDisposable Support"
  Private disposedValue As Boolean ' 要检测冗余调用

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' disposedValue makes the clearing run only once; the disposing flag is not consulted.
    If Not Me.disposedValue Then
      terminalRunStatusHash = Nothing

      vehicleInfoList = Nothing
      vehicleSnList = Nothing
      roadTaskList = Nothing
      roadTaskHash = Nothing
      lineSnListStr = Nothing
      lineList = Nothing
      vehicleInfoList = Nothing
    End If
    Me.disposedValue = True
  End Sub


  ' 添加此代码是为了正确实现可处置模式。
  Public Sub Dispose() Implements IDisposable.Dispose
    ' 请勿更改此代码。将清理代码放入以上 Dispose(disposing As Boolean) 中。
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
