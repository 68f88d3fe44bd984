' Watches vehicles registered from running-road caches and turns each position message into
' status-change and alarm events for this road's zones and lines. BatchCacheInit loads a cache,
' its order and its vehicles from the database into terminalRunningCache, vehicleInfoList and
' terminalRunStatusHash. It must run before BatchRec, because BatchRec ignores terminals that are
' not registered there. For each message BatchRec finds or creates the terminal's task, then tests
' the depart zone, destination zone, work zones, attendance zones and route lines in that order,
' and stops at the first match. Zones, lines and the other road settings must be filled through
' the properties, AddLine or FromRunningRoad before messages arrive.
Imports NetLibrary
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Collections
Imports System.Collections.Generic

Imports Microsoft
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Math
Imports System.Web
Imports CommonDll

Imports System.Diagnostics.Process
Public Class ClassRunningRoadMonitorWithCache
    Inherits ClassRunningRoad
    Implements IDisposable

    Private runningRoadCacheManager As New ClassRunningRoadCacheManager  '运力池
    Private runningRoadSubCacheManager As New ClassRunningRoadSubCacheManager  '运力池子表，车辆
    Private vehicleInfoManager As New ClassVehicleInfoManager '车辆信息
    ''' <summary>
    ''' Keyed by terminal ID and filled by BatchCacheInit; BatchRec reads it to find the terminal's
    ''' cache, order, vehicle and carrier center serial.
    ''' </summary>
    Private terminalRunningCache As New ClassHashtableHelper(Of ClassRunningCacheTmp) '监视终端Cache
    Private runningRoadOrderManager As New ClassRunningRoadOrderManager '运行商
    Private runningRoadTaskManager As New ClassRunningRoadTaskManager '运行任务
    Private userinfoManager As New ClassUserInfoManager '用户信息

    Private _dbStr As String  '数据库连接字符串
    Private taskLogManager As New ClassRunningRoadLogManager  '任务日志
    ''' <summary>
    ''' Keyed by terminal ID and seeded with 未知 for each registered vehicle. BatchRec rejects any
    ''' terminal missing here, and all zone and line transitions are decided by comparing against
    ''' the value stored here.
    ''' </summary>
    Private terminalRunStatusHash As New ClassHashtableHelper(Of EnumRunningRoadStatus) '终端运行状态

    ''' <summary>
    ''' Bundles everything BatchRec needs about one registered terminal. Every vehicle from the same
    ''' BatchCacheInit call shares the same cache and order objects.
    ''' </summary>
    Private Class ClassRunningCacheTmp
        ''' <summary>
        ''' Holds the Integer from GetCsnFromKVList converted to text, so a vehicle with no carrier
        ''' pair gets "-1".
        ''' </summary>
        Public Property carrierCentersn As String = ""
        Public Property vehicleInfo As New ClassVehicleInfo
        Public Property cache As New ClassRunningRoadCache
        Public Property order As New ClassRunningRoadOrder
    End Class
    ''' <summary>
    ''' Pairs a route line with its sub-lines. BatchRec reads each sub-line's tag as a
    ''' ClassRoadSpeedSetting to apply per-segment speed limits before the route-wide limit.
    ''' </summary>
    Private Class ClassLineWithSubLine
        Public Property subLines As New List(Of Mapx.MMLine)
        Public Property mml As New Mapx.MMLine
    End Class
    ''' <summary>
    ''' The connection string is kept for the BatchCacheInit overloads that open their own
    ''' connection and for the task and log manager calls inside BatchRec.
    ''' </summary>
    Public Sub New(dbStr As String)
        _dbStr = dbStr
    End Sub
    ''' <summary>
    ''' 车辆运行状态变高事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="runningStatus"></param>
    ''' <remarks></remarks>
    Public Event vehicleRunningEvent(ByVal sender As Object, ByVal sm As ClassSendMsg, ByVal runningStatus As EnumRunningRoadStatus, ByVal mml As Mapx.MMLine, ByVal roadTsk As ClassRunningRoadTask, ByVal preRunningStatus As EnumRunningRoadStatus)
    ''' <summary>
    ''' 车辆运行报警状态变高事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="alertType"></param>
    ''' <remarks></remarks>
    Public Event vehicleRunningAlertEvent(ByVal sender As Object, ByVal sm As ClassSendMsg, ByVal alertType As EnumGBAlarm,
                                          ByVal mml As Mapx.MMLine, ByVal roadTsk As ClassRunningRoadTask, ByVal maxSpeed As Decimal)

    ''' <summary>
    ''' 保存终端与任务关系
    ''' </summary>
    ''' <remarks></remarks>
    Private roadTaskHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Records the work or attendance zone a terminal last entered, so the move to 在途 can name that
    ''' zone in its leave event.
    ''' </summary>
    Private terminalZoneHash As Hashtable = Hashtable.Synchronized(New Hashtable) '终端最近进入的作业/考勤区域
    ''' <summary>
    ''' The synchronized Hashtable returns Nothing for an unknown key, so callers get Nothing when
    ''' the terminal has no cached task.
    ''' </summary>
    Public Function GetRoadTask(ByVal terminalId As String) As ClassRunningRoadTask
        Return roadTaskHash.Item(terminalId)
    End Function
    ''' <summary>
    ''' Inserts or replaces the terminal's task in roadTaskHash, the same map BatchRec reads first
    ''' for each message.
    ''' </summary>
    Public Sub UpdateRoadTask(ByVal terminalID As String, ByVal tsk As ClassRunningRoadTask)
        If roadTaskHash.Item(terminalID) Is Nothing Then
            roadTaskHash.Add(terminalID, tsk)
        Else
            roadTaskHash.Item(terminalID) = tsk
        End If
    End Sub
    ''' <summary>
    ''' roadTaskList is keyed by task number, not terminal, so this does a linear scan and returns
    ''' the first task whose terminalId matches, or Nothing. The lock is taken on the helper object
    ''' itself, so it only excludes other code that locks that same object.
    ''' </summary>
    Public Function GetTaskFromTaskListByTerminalid(ByVal tid As String) As ClassRunningRoadTask
        SyncLock roadTaskList
            Dim l = roadTaskList.GetKeys
            For Each tskno In l
                Dim t = roadTaskList.GetValue(tskno)
                If t.terminalId = tid Then
                    Return t
                End If
            Next
        End SyncLock

        Return Nothing
    End Function
    ''' <summary>
    ''' Core initializer shared by the other overloads. A cache that is Nothing or already 结束 is
    ''' skipped. The order, the vehicle-number/carrier pairs and the vehicle details are then looked
    ''' up in turn, and each missing step logs and returns before anything is registered.
    ''' </summary>
    Public Sub BatchCacheInit(sqlconn As IDbConnection, ByVal rrCache As ClassRunningRoadCache, ByVal status As EnumRunningRoadCacheStatus)

        Try

            If rrCache Is Nothing Then
                ClassMyLog.WriteEntry("运力池初始化,运力池为空")
                Return
            End If
            Dim id As Integer = rrCache.sn

            If rrCache.status = EnumRunningRoadCacheStatus.结束 Then
                ClassMyLog.WriteEntry(String.Format("运力池初始化,序号为{0}的运力池已结束，不用初始化", id))
                Return
            End If

            ''找到对应运行商
            Dim order As New ClassRunningRoadOrder
            ' The order is found by the cache's logisticsCode. The new instance created on the
            ' line above is replaced here.
            order = runningRoadOrderManager.GetClassByFlag(sqlconn, rrCache.logisticsCode)
            If order Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("运力池初始化,序号为{0}的运力池的运行订单{1}未找到", id, rrCache.logisticsCode))
                Return
            End If
            '''找到对应车辆列表
            Dim kvlist = runningRoadSubCacheManager.GetVehicleNoListByLogisticsCode(sqlconn, rrCache.logisticsCode)
            If kvlist Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("运力池初始化,序号为{0}的运力池,logisticsCode:{1}未找到车辆列表", id, rrCache.logisticsCode))
                Return
            End If
            Dim l = kvlist.Select(Function(kv) kv.Key).Distinct.ToList

            '''找到对应车辆列表信息
            Dim vehInfoList = vehicleInfoManager.GetListByVnoList(sqlconn, l, False, -1)
            If vehInfoList Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("运力池初始化,序号为{0}的运力池,logisticsCode:{1}未找到车辆列表信息", id, rrCache.logisticsCode))
                Return
            End If

            ' Each vehicle is registered under its terminal ID in the pool cache and, through
            ' AddVehicle, in vehicleInfoList and terminalRunStatusHash. An exception partway
            ' leaves the earlier vehicles registered.
            For Each v In vehInfoList
                ' When a vehicle number appears in several pairs, the carrier serial comes from
                ' the first one.
                Dim csn = GetCsnFromKVList(v.VehicleNO, kvlist)
                terminalRunningCache.Add(v.TerminalID, New ClassRunningCacheTmp With {.cache = rrCache, .order = order, .vehicleInfo = v, .carrierCentersn = csn}, 0)

                AddVehicle(v)
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, "BatchCacheInit" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' 获取车辆对应的承运商序号
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="kvList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCsnFromKVList(ByVal vno As String, ByVal kvList As List(Of KeyValuePair(Of String, String))) As Integer
        For Each kv In kvList
            If kv.Key = vno Then
                Return kv.Value
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Registers the vehicle by serial in vehicleInfoList and gives its terminal the starting
    ''' status 未知. That starting status is what lets the first message in the depart zone raise 未出发.
    ''' </summary>
    Private Sub AddVehicle(ByVal v As ClassVehicleInfo)
        vehicleInfoList.Add(CStr(v.vehiclesn), v, 0)
        terminalRunStatusHash.Add(v.TerminalID, EnumRunningRoadStatus.未知, 0)
    End Sub
    ''' <summary>
    ''' 初始化运力池内终端实时数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchCacheInit(ByVal cacheSn As Integer, ByVal status As EnumRunningRoadCacheStatus)


        Try
            Using sqlconn = GetIDbConntion(_dbStr)
                sqlconn.Open()
                '找到运力池
                Dim rrCache = runningRoadCacheManager.GetClassById(sqlconn, cacheSn)

                If rrCache Is Nothing Then
                    ClassMyLog.WriteEntry(String.Format("运力池初始化,序号为{0}的运力池未找到", cacheSn))
                    Return
                End If
                BatchCacheInit(sqlconn, rrCache, status)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "BatchCacheInit" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' 初始化运力池内终端实时数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BatchCacheInit(ByVal logisticsCode As String, ByVal status As EnumRunningRoadCacheStatus)

        Try
            If logisticsCode.Length = 0 Then
                Return
            End If

            Using sqlconn = GetIDbConntion(_dbStr)
                sqlconn.Open()

                '找到运力池
                Dim rrCache = runningRoadCacheManager.GetClassByFlag(sqlconn, logisticsCode)
                If rrCache Is Nothing Then
                    ClassMyLog.WriteEntry(String.Format("运力池初始化,logisticsCode为{0}的运力池未找到", logisticsCode))
                    Return
                End If
                BatchCacheInit(sqlconn, rrCache, status)
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "BatchCacheInit" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the caller's open connection and neither opens nor disposes it. Otherwise this works
    ''' like the overload above.
    ''' </summary>
    Public Sub BatchCacheInit(ByVal sqlConn As IDbConnection, ByVal logisticsCode As String, ByVal status As EnumRunningRoadCacheStatus)
        Try
            If logisticsCode.Length = 0 Then
                Return
            End If

            '找到运力池
            Dim rrCache = runningRoadCacheManager.GetClassByFlag(sqlConn, logisticsCode)
            If rrCache Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("运力池初始化,logisticsCode为{0}的运力池未找到1", logisticsCode))
                Return
            End If
            BatchCacheInit(sqlConn, rrCache, status)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, "BatchCacheInit" + ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' 从运力池移除
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <remarks></remarks>
    Public Sub RemoveFromCache(ByVal terminalID As String)
        terminalRunningCache.Remove(terminalID)
        ClassMyLog.WriteEntry(String.Format("RemoveFromCache移去{0}", terminalID))
    End Sub
    ''' <summary>
    ''' Processes one position message for a registered terminal. It first checks that the road and
    ''' the cache are active, then makes sure a task exists, then applies zone and line rules. Each
    ''' handled case raises vehicleRunningEvent or vehicleRunningAlertEvent and returns. Each stage
    ''' has its own Catch, so a failure in one stage is logged and the later stages still run.
    ''' </summary>
    Public Sub BatchRec(ByVal sm As ClassSendMsg)

        Try
            If Me.isOver Then '运力池中，运行商，线路已结束，不再做任何播报识别
                ClassMyLog.WriteEntry(String.Format("运力池，线路：{0},从{1}到{2}已结束", Me.roadName, Me.departZoneInfo.infoName, Me.dstZoneInfo.infoName))
                Return
            End If

            ' Membership in terminalRunStatusHash comes only from AddVehicle, so terminals never
            ' loaded by BatchCacheInit stop here.
            If Not terminalRunStatusHash.isContainsKey(sm.MyTerminalID) Then '运力池中，运行商，线路，运行状态中不包含任务中的终端号
                ClassMyLog.WriteEntry(String.Format("运力池，线路：{0},从{1}到{2}不包含车辆{3}", Me.roadName, Me.departZoneInfo.infoName, Me.dstZoneInfo.infoName, sm.Vno))
                Return
            End If
            '验证终端在运力池中
            Dim cache As ClassRunningCacheTmp = terminalRunningCache.GetValue(sm.MyTerminalID)
            If cache Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("终端{0}-{1}不在运力池中", sm.Vno, sm.MyTerminalID))
                Return
            End If
            If cache.cache Is Nothing Then
                ClassMyLog.WriteEntry(String.Format("终端{0}-{1}在运力池中,cache为nothing", sm.Vno, sm.MyTerminalID))
                Return
            End If
            ' Only 暂停 and 结束 stop processing. For 结束 the terminal is also dropped from the pool
            ' cache, so its later messages stop at the pool check. 未知 and 未结束 are logged and
            ' processing continues.
            Select Case cache.cache.status
                Case EnumRunningRoadCacheStatus.暂停
                    ClassMyLog.WriteEntry(String.Format("终端{0}-{1}在运力池{2}中,运力池状态为暂停", sm.Vno, sm.MyTerminalID, cache.cache.logisticsCode))
                    Return
                Case EnumRunningRoadCacheStatus.未知
                    ClassMyLog.WriteEntry(String.Format("终端{0}-{1}在运力池{2}中,运力池状态为未知", sm.Vno, sm.MyTerminalID, cache.cache.logisticsCode))
                Case EnumRunningRoadCacheStatus.未结束
                    ClassMyLog.WriteEntry(String.Format("终端{0}-{1}在运力池{2}中,运力池状态为未结束", sm.Vno, sm.MyTerminalID, cache.cache.logisticsCode))
                Case EnumRunningRoadCacheStatus.结束
                    ClassMyLog.WriteEntry(String.Format("终端{0}-{1}在运力池{2}中,运力池状态为结束", sm.Vno, sm.MyTerminalID, cache.cache.logisticsCode))
                    RemoveFromCache(sm.MyTerminalID)
                    Return
            End Select


            ' A cached task that has ended is discarded, and the block below then looks up or
            ' creates a fresh one.
            Dim roadTask As ClassRunningRoadTask = roadTaskHash.Item(sm.MyTerminalID)
            If roadTask IsNot Nothing Then
                If roadTask.isOver Then
                    roadTaskHash.Remove(sm.MyTerminalID)
                    ClassMyLog.WriteEntry(String.Format("运力池{0},终端{1}-{2}在任务缓存{3}中,判断为结束，移去，重新创建", cache.cache.logisticsCode, sm.Vno, sm.MyTerminalID, roadTask.logisticsCode))
                    roadTask = Nothing
                End If
            End If
            '找到运行的任务
            If roadTask Is Nothing Then

                Try
                    ' With no cached task, the database is asked for the terminal's task. A new
                    ' task is created only when this returns Nothing.
                    Dim tsk = runningRoadTaskManager.GetClassByTerminalId(_dbStr, sm.MyTerminalID, False)
                    If tsk Is Nothing Then
                        '终端创建一个任务

                        Dim cacheTmp = terminalRunningCache.GetValue(sm.MyTerminalID)
                        If cacheTmp Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("{0}-{1}不在运力池terminalRunningCache中，运力池长度:{2},退出", sm.Vno, sm.MyTerminalID, terminalRunningCache.GetCount))
                            Return
                        End If
                        Using sqlconn = GetIDbConntion(_dbStr)
                            sqlconn.Open()
                            ' The carrier organisation is found by the serial stored at
                            ' registration. If none is found, the task is created with an empty
                            ' carrierOrgCode.
                            Dim org = userinfoManager.GetClassByCentersn(sqlconn, cacheTmp.carrierCentersn)
                            Dim orgCode As String = ""
                            If org IsNot Nothing Then
                                orgCode = org.OrgCode
                            End If
                            ' taskNo is the creation time to the second followed by the terminal ID,
                            ' so terminals starting in the same second get numbers of their own.
                            ' It is the key used to read the row back below and to store the task
                            ' in roadTaskList.
                            tsk = New ClassRunningRoadTask With {.createDate = DateAndTime.Now,
                                           .createSrc = EnumUserLoginMode.后台,
                                           .goodsName = cacheTmp.order.goodsName,
                                               .isOver = False,
                                               .loadingGoodsWeightUnit = cacheTmp.order.goodsWeightUnit,
                                               .loadWeight = 0,
                                               .logisticsCode = cacheTmp.order.logisticsCode,
                                               .ownerOrgCode = cacheTmp.order.ownerOrgCode,
                                               .ownerOrgName = cacheTmp.order.ownerOrgName,
                                               .roadName = cacheTmp.order.routeName,
                                               .roadSn = cacheTmp.order.runningRoadSn,
                                               .runningStatus = EnumRunningRoadStatus.未知,
                                               .taskNo = Now.ToString("yyyyMMddHHmmss") & cacheTmp.vehicleInfo.TerminalID,
                                               .terminalId = cacheTmp.vehicleInfo.TerminalID,
                                               .vehicleNo = cacheTmp.vehicleInfo.VehicleNO,
                                               .vehicleSn = cacheTmp.vehicleInfo.vehiclesn,
                                               .tag = "运力池产生",
                                 .carrierOrgCode = orgCode
                                               }

                            ' The task is read back by its task number after insert so the cached
                            ' copy carries the stored row's values. A failed insert or read-back
                            ' ends processing for this message.
                            If runningRoadTaskManager.Insert(sqlconn, tsk) > 0 Then
                                Dim tskClass = runningRoadTaskManager.GetClassByFlag(sqlconn, tsk.taskNo)
                                If tskClass Is Nothing Then
                                    ClassMyLog.WriteEntry(String.Format("运力池,为{0}-{1}新建立任务{2}插入获取失败，退出", sm.Vno, sm.MyTerminalID, tsk.taskNo))
                                    Return
                                Else
                                    tsk = tskClass
                                End If
                                If Not roadTaskHash.ContainsKey(sm.MyTerminalID) Then
                                    roadTaskHash.Add(sm.MyTerminalID, tsk)
                                Else
                                    roadTaskHash.Item(sm.MyTerminalID) = tsk
                                End If
                                ClassMyLog.WriteEntry(String.Format("运力池,为{0}-{1}新建立任务{2}插入成功", sm.Vno, sm.MyTerminalID, tsk.taskNo))
                                ''建立log
                                Dim tskLog As New ClassRunningRoadLog
                                tskLog.vehicleNo = tsk.vehicleNo
                                tskLog.roadName = tsk.roadName
                                tskLog.roadSn = tsk.roadSn
                                tskLog.taskNo = tsk.taskNo
                                tskLog.driver = tsk.driver
                                tskLog.inDepartTime = Now
                                tskLog.dstZone = Me.dstZoneInfo.infoName
                                tskLog.departZone = Me.departZoneInfo.infoName
                                tskLog.runningStatus = EnumRunningRoadStatus.未出发
                                taskLogManager.Insert(_dbStr, tskLog)
                                ClassMyLog.WriteEntry(String.Format("运力池,车辆运行事件3,终端{0}车牌号:{1}，任务:{2}，已添加log", sm.MyTerminalID, tsk.vehicleNo, tsk.taskNo))
                                AddRoadTask(tsk)
                            Else
                                ClassMyLog.WriteEntry(String.Format("运力池,为{0}-{1}新建立任务{2}插入失败，退出", sm.Vno, sm.MyTerminalID, tsk.taskNo))
                                Return
                            End If
                        End Using
                    End If
                    ' Runs for both existing and newly created tasks. The stored log is attached
                    ' when one exists, because every later status change writes into
                    ' roadTask.taskLog.
                    Dim log As New ClassRunningRoadLog
                    log = taskLogManager.GetClassByTaskNo(_dbStr, tsk.taskNo)
                    If log IsNot Nothing Then
                        tsk.taskLog = log
                    End If
                    ' Exceptions in this block are only logged, so roadTask may still be Nothing.
                    ' That case is caught right after the block.
                    If Not roadTaskHash.ContainsKey(sm.MyTerminalID) Then
                        roadTaskHash.Add(sm.MyTerminalID, tsk)

                    Else
                        roadTaskHash.Item(sm.MyTerminalID) = tsk
                    End If
                    roadTask = roadTaskHash.Item(sm.MyTerminalID)
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, "Withcache:" + ex.StackTrace)
                End Try
            End If
            If roadTask Is Nothing Then
                ClassMyLog.WriteEntry("roadTask is nothing")
                Return
            End If
            ' MMapPoint takes longitude first. Both coordinates are narrowed to Single.
            Dim location As New NetLibrary.Mapx.MMapPoint(Convert.ToSingle(sm.MyRecLongtitude), Convert.ToSingle(sm.MyRecLatitude))
            Dim runStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
            Dim s1 As String = String.Format("{0}-{1} roadName:{2},taskno:{3}", sm.Vno, sm.MyTerminalID, roadTask.roadName, roadTask.taskNo)
            ' A departZone of -1 means no depart zone is configured, and this check is skipped.
            If Me.departZone <> -1 AndAlso departZoneInfo IsNot Nothing Then

                Try
                    If departZoneInfo.IsPointInPolyGon(location) Then '在出发区域
                        If runStatus <> EnumRunningRoadStatus.未出发 Then '状态变为未出发
                            ' The event is raised before the new status is stored, and handlers
                            ' receive the previous status as the last argument. If a handler
                            ' throws, the status is left unchanged and the same transition is
                            ' tried again on the next message.
                            RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.未出发, Me.departZoneInfo, roadTask, runStatus)
                            terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.未出发)
                            roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                            roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                            roadTask.taskLog.inDepartTime = Now
                            roadTask.taskLog.departTime = Now
                            roadTaskHash.Item(sm.MyTerminalID) = roadTask
                            ' This is the only transition that writes task status and log to the
                            ' database here. All the other transitions change only the in-memory
                            ' task and log.
                            runningRoadTaskManager.UpdateStatus(_dbStr, roadTask.taskNo, EnumRunningRoadStatus.未出发)
                            taskLogManager.Update(_dbStr, roadTask.taskLog)

                            ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在出发区域:{1},修改为未出发，退出", s1, departZoneInfo.infoName))
                        Else
                            ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在出发区域:{1},退出", s1, departZoneInfo.infoName))
                        End If
                        ' Any message inside the depart zone ends processing, whether or not the
                        ' status changed.
                        Return
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, "Withcache1:" + ex.StackTrace)
                End Try
            End If
            ' Reached only when the point is outside the depart zone or no depart zone is set. A
            ' stored 未出发 therefore means the vehicle has just left. There is no Return here, so
            ' the same message goes on to the destination, zone and line checks.
            Try
                runStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                If runStatus = EnumRunningRoadStatus.未出发 Then '从未出发状态至离开出发区域
                    RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开出发区域, Me.departZoneInfo, roadTask, runStatus)
                    terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.离开出发区域)
                    roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                    roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                    roadTask.taskLog.departTime = Now
                    roadTaskHash.Item(sm.MyTerminalID) = roadTask

                    ClassMyLog.WriteEntry(String.Format("运力池,{0},判断离开出发区域:{1},修改为离开出发区域", s1, departZoneInfo.infoName))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, "Withcache2:" + ex.StackTrace)
            End Try

            ' The status is re-read because the block above may have changed it to 离开出发区域.
            runStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
            If Me.dstZone <> -1 AndAlso dstZoneInfo IsNot Nothing Then
                Try
                    If dstZoneInfo.IsPointInPolyGon(location) Then '在到达区域
                        ' Entering the destination sets 已到达 and keeps the task open by setting
                        ' isOver to False. Every message inside the destination returns here.
                        If runStatus <> EnumRunningRoadStatus.已到达 Then
                            RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.已到达, dstZoneInfo, roadTask, runStatus)
                            terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.已到达)
                            roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                            roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                            roadTask.taskLog.arriveTime = Now
                            roadTask.taskLog.inDstZoneTime = Now
                            roadTask.isOver = False
                            roadTaskHash.Item(sm.MyTerminalID) = roadTask

                            ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在到达区域:{1},修改为已到达，退出", s1, Me.dstZoneInfo.infoName))
                        Else
                            ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在到达区域:{1},退出", s1, dstZoneInfo.infoName))
                        End If
                        Return
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, "Withcache3:" + ex.StackTrace)
                End Try
            End If


            ' Reaching this point with 已到达 means the vehicle is no longer inside the destination
            ' zone, so it is moved to 离开到达区域 and processing stops.
            If runStatus = EnumRunningRoadStatus.已到达 Then
                Try
                    RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开到达区域, dstZoneInfo, roadTask, runStatus)
                    terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.离开到达区域)
                    roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                    roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                    roadTask.taskLog.outDstZoneTime = Now
                    roadTaskHash.Item(sm.MyTerminalID) = roadTask

                    ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在离开到达区域:{1},修改为离开到达区域，退出", s1, dstZoneInfo.infoName))

                    Return
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, "Withcache4:" + ex.StackTrace)
                End Try
            End If

            ' The first work zone containing the point wins. The zone is saved in
            ' terminalZoneHash, and processing returns whether or not the status changed.
            Try
                If Me.workZonesList IsNot Nothing Then
                    For Each z In workZonesList
                        If z.IsPointInPolyGon(location) Then '在作业区域
                            If runStatus <> EnumRunningRoadStatus.在作业区域 Then
                                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在作业区域, z, roadTask, runStatus)
                                terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.在作业区域)
                                terminalZoneHash.Item(sm.MyTerminalID) = z
                                roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTask.taskLog.arriveTime = Now
                                roadTaskHash.Item(sm.MyTerminalID) = roadTask

                                ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在作业区域:{1},修改为在作业区域，退出", s1, z.infoName))
                            Else
                                ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在作业区域:{1}，退出", s1, z.infoName))
                            End If
                            Return
                        End If
                    Next
                End If


                ' Attendance zones are checked only when no work zone matched, and follow the same
                ' first-match rule.
                If Me.attendanceZonesList IsNot Nothing Then
                    For Each z In Me.attendanceZonesList
                        If z.IsPointInPolyGon(location) Then '在考勤区域
                            If runStatus <> EnumRunningRoadStatus.在考勤区域 Then
                                RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.在考勤区域, z, roadTask, runStatus)
                                terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.在考勤区域)
                                terminalZoneHash.Item(sm.MyTerminalID) = z
                                roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTask.taskLog.arriveTime = Now
                                roadTaskHash.Item(sm.MyTerminalID) = roadTask
                                ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在考勤区域:{1},修改为在考勤区域，退出", s1, z.infoName))
                            Else
                                ClassMyLog.WriteEntry(String.Format("运力池,{0},判断在考勤区域:{1}，退出", s1, z.infoName))
                            End If
                            Return
                        End If
                    Next
                End If

                '都不在，在线路上？
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadMonitorWithCache_ BatchRec2 " + ex.StackTrace)
            End Try

            ' The first route line that contains the point within tolerance decides the outcome,
            ' and the Return below skips the off-route check.
            Try
                If Me.lineList IsNot Nothing Then
                    For Each ml In Me.lineList
                        ' The field itself is raised to at least 50, and that minimum then
                        ' persists for later messages.
                        If plDistance < 50 Then
                            plDistance = 50
                        End If
                        ' The tolerance passed is plDistance divided by 1000, so the minimum of 50
                        ' becomes 0.05.
                        If ml.mml.IsContainsPoint(location, plDistance / 1000) Then
                            If runStatus <> EnumRunningRoadStatus.在途 Then '开始变更在途
                                ' The leave event depends on the previous status. A previous 未知 is
                                ' reported as leaving the depart zone. The work and attendance
                                ' cases pass the zone saved in terminalZoneHash.
                                Select Case runStatus
                                    Case EnumRunningRoadStatus.已到达 '如果任务是已到达，发出离开到达区域的事件
                                        RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开到达区域, dstZoneInfo, roadTask, runStatus)

                                    Case EnumRunningRoadStatus.未出发
                                        roadTask.taskLog.departTime = Now
                                        RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开出发区域, departZoneInfo, roadTask, runStatus)
                                    Case EnumRunningRoadStatus.未知
                                        RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开出发区域, departZoneInfo, roadTask, runStatus)
                                    Case EnumRunningRoadStatus.在作业区域
                                        RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开作业区域, CType(terminalZoneHash.Item(sm.MyTerminalID), Mapx.MMLine), roadTask, runStatus)
                                    Case EnumRunningRoadStatus.在考勤区域
                                        RaiseEvent vehicleRunningEvent(Me, sm, EnumRunningRoadStatus.离开考勤区域, CType(terminalZoneHash.Item(sm.MyTerminalID), Mapx.MMLine), roadTask, runStatus)
                                End Select

                                terminalRunStatusHash.Update(sm.MyTerminalID, EnumRunningRoadStatus.在途)
                                roadTask.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTask.taskLog.runningStatus = terminalRunStatusHash.GetValue(sm.MyTerminalID)
                                roadTaskHash.Item(sm.MyTerminalID) = roadTask

                            End If
                            '判断线路速度限制报警
                            If Me.maxSpeed <> 0 Then  '0 不限速
                                If Me.maxSpeed < 10 Then
                                    Me.maxSpeed = 10
                                End If
                                Dim alerted As Boolean = False
                                '检查是否有限速标志
                                If ml.subLines IsNot Nothing Then '检查路段限速
                                    ' Only the first sub-line containing the point is considered.
                                    ' If its tag holds no speed setting, the loop exits and the
                                    ' route-wide limit applies instead.
                                    For Each sline In ml.subLines
                                        If sline.IsContainsPoint(location, plDistance / 1000) Then
                                            Dim rs As ClassRoadSpeedSetting = sline.tag
                                            If rs Is Nothing Then
                                                Exit For
                                            End If
                                            ' A speed above the segment limit raises the alarm
                                            ' with the segment's limit. Marking alerted suppresses
                                            ' the route-wide check, so one message gets at most
                                            ' one speed alarm.
                                            If sm.MyRecSpeed > rs.speed Then
                                                RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.超速报警, sline, roadTask, rs.speed)
                                                alerted = True
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                                If alerted = False Then '检查线路限速
                                    If sm.MyRecSpeed > Me.maxSpeed Then
                                        RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.超速报警, ml.mml, roadTask, Me.maxSpeed)
                                    End If
                                End If
                            End If '判断超速报警
                            '判断超时报警
                            If Me.maxRunTime > 5 Then
                                If roadTask.runningStatus = EnumRunningRoadStatus.在途 Then
                                    ' Whole minutes since lastOverDateTime are compared with
                                    ' maxRunTime. For example, with maxRunTime 120 and the last
                                    ' stamp 121 minutes ago, the alarm fires. The stamp is then
                                    ' reset, so the alarm repeats at most once per maxRunTime
                                    ' minutes.
                                    If DateDiff(DateInterval.Minute, roadTask.taskLog.lastOverDateTime, Now) > maxRunTime Then '超时
                                        RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.超时报警, ml.mml, roadTask, Me.maxSpeed)
                                        roadTask.taskLog.lastOverDateTime = Now
                                        roadTaskHash.Item(sm.MyTerminalID) = roadTask
                                    End If
                                End If

                            End If

                            Return
                        End If
                    Next
                End If
                ' Reached when the point is in no zone and on no line. An off-route alarm is
                ' raised against the only line, or against the nearest one when there are several.
                Dim i As Integer = 0
                If Me.lineList IsNot Nothing AndAlso lineList.Count > 0 Then '都不在，偏航
                    If lineList.Count < 2 Then
                        RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.偏离路线报警, lineList(0).mml, roadTask, Me.maxSpeed)
                    Else
                        Dim dvl As New List(Of Decimal)
                        While i < lineList.Count
                            Dim ml = lineList(i).mml
                            Dim d = ml.GetPointToLineDistance(location)
                            dvl.Add(d)
                            i += 1
                        End While
                        Dim dm = dvl.Select(Function(l) l).Min
                        i = dvl.IndexOf(dm)
                        RaiseEvent vehicleRunningAlertEvent(Me, sm, EnumGBAlarm.偏离路线报警, lineList(i).mml, roadTask, Me.maxSpeed)
                    End If

                End If

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadMonitorWithCache_ BatchRec1 " + ex.StackTrace)
            End Try
            Return
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRunningRoadMonitorWithCache_ BatchRec " + ex.StackTrace + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Copies this road's settings from r into this monitor by matching property names.
    ''' </summary>
    Public Sub FromRunningRoad(ByVal r As ClassRunningRoad)
        ModuleMem.CopyDataByPropertyName(r, Me)
    End Sub
#Region "RoadTask逻辑"
    ''' <summary>
    ''' Tasks are keyed by task number, the same key used by GetRoadTaskByTaskNo and RemoveRoadTask.
    ''' </summary>
    Public Sub AddRoadTask(ByVal tsk As ClassRunningRoadTask)
        If tsk IsNot Nothing Then
            roadTaskList.Add(tsk.taskNo, tsk, 0)
        End If
    End Sub
    Public Sub AddRoadTask(ByVal tskList As List(Of ClassRunningRoadTask))
        If tskList IsNot Nothing Then
            For Each tsk In tskList
                roadTaskList.Add(tsk.taskNo, tsk, 0)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the task by its task number. The log entry names the terminal, but
    ''' terminalRunningCache itself is not touched.
    ''' </summary>
    Public Sub RemoveRoadTask(ByVal tsk As ClassRunningRoadTask)

        roadTaskList.Remove(tsk.taskNo)
        ClassMyLog.WriteEntry(String.Format("terminalRunningCache移去{0}", tsk.terminalId))

    End Sub
    Private Function GetRoadTaskByTaskNo(ByVal tskNo As String) As ClassRunningRoadTask
        Return roadTaskList.GetValue(tskNo)

    End Function
#End Region
    Dim roadTaskListValue As New ClassHashtableHelper(Of ClassRunningRoadTask)
    ''' <summary>
    ''' Setting this replaces the whole task map, so tasks added earlier through AddRoadTask are no
    ''' longer reachable here.
    ''' </summary>
    Public Property roadTaskList As ClassHashtableHelper(Of ClassRunningRoadTask)
        Get
            Return roadTaskListValue
        End Get
        Set(ByVal value As ClassHashtableHelper(Of ClassRunningRoadTask))
            roadTaskListValue = value
        End Set
    End Property

    Dim lineSnListValue As New List(Of Integer)
    Public Property lineSnList As List(Of Integer)
        Get
            Return lineSnListValue
        End Get
        Set(ByVal value As List(Of Integer))
            lineSnListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty. AddLine is the only way lines are added here, and BatchRec's line and
    ''' off-route checks read only this list.
    ''' </summary>
    Private lineList As New List(Of ClassLineWithSubLine)
    ''' <summary>
    ''' The sub-line list is stored as given. BatchRec treats Nothing as having no segment limits.
    ''' </summary>
    Public Sub AddLine(ByVal line As Mapx.MMLine, ByVal subLineList As List(Of Mapx.MMLine))
        Dim l As New ClassLineWithSubLine With {.mml = line, .subLines = subLineList}
        lineList.Add(l)
    End Sub


    Dim lineSpeedLimitList As New List(Of Mapx.MMLine)
    ''' <summary>
    ''' 保存所有终端车辆信息
    ''' </summary>
    ''' <remarks></remarks>
    Private vehicleInfoList As New ClassHashtableHelper(Of ClassVehicleInfo)

    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        Return vehicleInfoList.GetList
    End Function
    Dim lineSnListStrValue As String
    ''' <summary>
    ''' 初始化线路序号，用分号隔开
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property lineSnListStr As String
        Get
            Return lineSnListStrValue
        End Get
        Set(ByVal value As String)
            lineSnListStrValue = value
            lineSnList = ConvertStringSplitWithDouHao2ListOfInteger(value, StringSplitOptions.RemoveEmptyEntries)
        End Set
    End Property

    ''' <summary>
    ''' The default is an empty MMLine, so departZoneInfo is never Nothing unless it is set to
    ''' Nothing. Zone checks still also require departZone to be something other than -1.
    ''' </summary>
    Dim departZoneInfoValue As New Mapx.MMLine
    Public Property departZoneInfo As Mapx.MMLine
        Get
            Return departZoneInfoValue
        End Get
        Set(ByVal value As Mapx.MMLine)
            departZoneInfoValue = value
        End Set
    End Property
    Dim dstZoneInfoValue As New Mapx.MMLine
    Public Property dstZoneInfo As Mapx.MMLine
        Get
            Return dstZoneInfoValue
        End Get
        Set(ByVal value As Mapx.MMLine)
            dstZoneInfoValue = value
        End Set
    End Property
    Dim attendanceZoneListValue As New List(Of Mapx.MMLine)
    Public Property attendanceZonesList As List(Of Mapx.MMLine)
        Get
            Return attendanceZoneListValue
        End Get
        Set(ByVal value As List(Of Mapx.MMLine))
            attendanceZoneListValue = value
        End Set
    End Property
    Dim workZonesListValue As New List(Of Mapx.MMLine)
    Public Property workZonesList As List(Of Mapx.MMLine)
        Get
            Return workZonesListValue
        End Get
        Set(ByVal value As List(Of Mapx.MMLine))
            workZonesListValue = value
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            terminalRunStatusHash = Nothing
            roadTaskList = Nothing
            roadTaskHash = Nothing
            lineSnListStr = Nothing
            lineList = Nothing
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' This class declares no finalizer here; the call follows the standard pattern so that any
        ' finalizer defined elsewhere is skipped after explicit disposal.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
