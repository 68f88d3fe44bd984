Imports System.Globalization
Imports System.Threading
Imports NetLibrary
Imports NetLibrary.Mapx
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx

''' <summary>
''' ClassRunningRoadMonitorWithCache on a running-road pool written by 001's own managers into the shipped schema
''' (TableManagerTests.OpenDatabase): a road along latitude 30 from a departure zone at 120.0 to a destination zone at 121.0.
''' </summary>
Public Class RunningRoadMonitorTests
    Implements IDisposable

    ''' <summary>
    ''' The culture is captured when xUnit builds the instance for the test, before the constructor
    ''' switches it; Dispose puts it back.
    ''' </summary>
    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' The handler is kept in a field so that RemoveHandler gets the same delegate. Every exception
    ''' logged through ClassMyLog during a test is collected here and must be absent at its end.
    ''' </summary>
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.Message)
    ''' <summary>
    ''' The random six-digit key tags every row this instance writes, so DeletePool removes only
    ''' this test's rows and runs do not collide.
    ''' </summary>
    Private ReadOnly key As String = New Random().Next(100000, 900000).ToString

    Public Sub New()
        ' zh-CN decides how String.Format writes dates into SQL text, such as the createdate
        ' update below.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ' dllDatabaseType is shared module state; it is set back to sqlServer after each test
        ' whatever database was used.
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub

    Private ReadOnly Property Code As String
        Get
            ' DeletePool spells the same WL-Ab{key} pattern in its statements, so the two must
            ' change together.
            Return "WL-Ab" & key
        End Get
    End Property

    ''' <summary>A pool of two vehicles (浙B{key}1, 浙B{key}2) on road R{key}; 浙B{key}3 is in no pool.</summary>
    Private Function WritePool(con As IDbConnection) As ClassRunningRoad
        ' Terminal IDs are 13{key}{n} and plates are 浙B{key}{n}. Only plates 1 and 2 enter the
        ' reviewed list, so vehicle 3 is in no pool.
        For n = 1 To 3
            ModuleSql.SqlExecuteNonQuery(con, String.Format("insert into vehicle (terminalid, vehicleno) values ('13{0}{1}', '浙B{0}{1}')", key, n))
        Next
        ModuleSql.SqlExecuteNonQuery(con, String.Format("insert into userinfo (username, orgcode) values ('u{0}', 'ORG{0}')", key))
        ' centersn is read back from the inserted user. It becomes the road's centersn, the
        ' sub-cache creator and the link receiver.
        Dim csn = TableManagerTests.FirstSn(con, String.Format("select centersn from userinfo where username='u{0}'", key))
        Dim roads As New ClassRunningRoadManager
        Assert.Equal(1, roads.Insert(con, New ClassRunningRoad With {.roadName = "R" & key, .departZone = 1, .dstZone = 2, .maxSpeed = 60, .plDistance = 500, .centersn = csn}))
        ' The road is read back by its unique name to get its sn, which the order then references.
        Dim road = roads.GetClassBySn(con, TableManagerTests.FirstSn(con, String.Format("select sn from runningroad where roadname='R{0}'", key)))
        ' The order's ownerOrgCode and routeName are what the monitor later copies onto a
        ' vehicle's task.
        Assert.Equal(1, New ClassRunningRoadOrderManager().Insert(con, New ClassRunningRoadOrder With {.logisticsCode = Code, .goodsName = "煤 Coal", .goodsWeightUnit = "t",
                     .routeName = road.roadName, .runningRoadSn = road.sn, .ownerOrgCode = "OWN" & key, .ownerOrgName = "货主", .status = EnumRunningRoadCacheStatus.运行}))
        Assert.Equal(1, New ClassRunningRoadCacheManager().Insert(con, New ClassRunningRoadCache With {.logisticsCode = Code, .vehicleNum = 2, .status = EnumRunningRoadCacheStatus.运行, .creator = "t"}))
        Dim cacheSn = TableManagerTests.FirstSn(con, String.Format("select sn from runningroadcache where logisticscode='{0}'", Code))
        Assert.Equal(1, New ClassRunningRoadSubCacheManager().Insert(con, New ClassRunningRoadSubCache With {.creator = csn.ToString,
                     .reviewedVehicleList = String.Format("浙B{0}1,浙B{0}2", key), .reviewStatus = EnumRunningRoadReviewStatus.已审核, .num = 2}))
        ' The sub-cache is found by its vehicle list, since the key makes that list unique.
        Dim subSn = TableManagerTests.FirstSn(con, String.Format("select sn from runningroadsubcache where reviewedvehiclelist like '%{0}1%'", key))
        ' The link ties the running cache to the reviewed sub-cache; through it the pool gets its
        ' vehicles.
        Assert.Equal(1, New ClassRunningRoadCacheLinkManager().Insert(con, New ClassRunningRoadCacheLink With {.cacheSn = cacheSn, .receiver = csn, .subCacheSn = subSn}))
        ' a finished pool of its own
        Assert.Equal(1, New ClassRunningRoadCacheManager().Insert(con, New ClassRunningRoadCache With {.logisticsCode = "END" & key, .status = EnumRunningRoadCacheStatus.结束, .creator = "t"}))
        Return road
    End Function

    Private Sub DeletePool(con As IDbConnection)
        ' Logs and tasks go first, then the link, sub-cache, caches, order, road, user and
        ' vehicles. The single-character _ in LIKE matches only the vehicle digit 1-3.
        For Each statement In {"delete from runningroadlog where vehicleno like '浙B{0}_'", "delete from runningroadtask where vehicleno like '浙B{0}_'",
                         "delete from runningroadcachelink where cachesn in (select sn from runningroadcache where logisticscode='WL-Ab{0}')",
                         "delete from runningroadsubcache where reviewedvehiclelist like '%{0}1%'", "delete from runningroadcache where logisticscode in ('WL-Ab{0}', 'END{0}')",
                         "delete from runningroadorder where logisticscode='WL-Ab{0}'", "delete from runningroad where roadname='R{0}'",
                         "delete from userinfo where username='u{0}'", "delete from vehicle where vehicleno like '浙B{0}_'"}
            ModuleSql.SqlExecuteNonQuery(con, String.Format(statement, key))
        Next
    End Sub

    ''' <summary>
    ''' Square gives a 0.04-degree square centred on (lng, 30), so the reports at 120.5 fall inside
    ''' neither zone.
    ''' </summary>
    Private Shared Function Square(name As String, lng As Single) As MMLine
        Dim zone As New MMLine With {.infoName = name}
        zone.AddPt(New MMapPoint(lng - 0.02F, 29.98F))
        zone.AddPt(New MMapPoint(lng + 0.02F, 29.98F))
        zone.AddPt(New MMapPoint(lng + 0.02F, 30.02F))
        zone.AddPt(New MMapPoint(lng - 0.02F, 30.02F))
        Return zone
    End Function

    ''' <summary>
    ''' The zones and a straight road along latitude 30 from 120 to 121 are handed to the monitor
    ''' directly after FromRunningRoad.
    ''' </summary>
    Private Function NewMonitor(dbStr As String, road As ClassRunningRoad) As ClassRunningRoadMonitorWithCache
        Dim m As New ClassRunningRoadMonitorWithCache(dbStr)
        m.FromRunningRoad(road)
        m.departZoneInfo = Square("出发场", 120)
        m.dstZoneInfo = Square("到达场", 121)
        Dim line As New MMLine With {.infoName = "线路"}
        line.AddPt(New MMapPoint(120, 30))
        line.AddPt(New MMapPoint(121, 30))
        m.AddLine(line, Nothing)
        Return m
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub BatchCacheInit_TakesTheVehiclesOfThePoolsReviewedLists_AsWritten(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = TableManagerTests.OpenDatabase(type)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Try
                Dim m = NewMonitor(dbStr, WritePool(con))
                m.BatchCacheInit(Code, EnumRunningRoadCacheStatus.运行)
                ' Only the two vehicles of the reviewed list load; vehicle 3 does not.
                Assert.Equal({"浙B" & key & "1", "浙B" & key & "2"}, m.GetVehicleInfoList.Select(Function(v) v.VehicleNO).OrderBy(Function(v) v).ToArray())
                ' a finished pool loads nothing
                Dim ended = NewMonitor(dbStr, New ClassRunningRoad)
                ' The END pool is stored as 结束, so asking for 运行 finds nothing to load.
                ended.BatchCacheInit("END" & key, EnumRunningRoadCacheStatus.运行)
                Assert.Empty(ended.GetVehicleInfoList)
            Finally
                DeletePool(con)
            End Try
        End Using
        ' Checked after the connection closes, so exceptions logged during cleanup count too.
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    ''' <summary>
    ''' MariaDB: the task's SQL writes isOver as 0 and looks it up as 'False', which PostgreSQL takes in neither type.
    ''' </summary>
    <Fact>
    Public Sub BatchRec_LeadsAVehicleFromDepartureToDestination_WritesItsTaskAndLog_AndRaisesItsAlerts()
        Dim dbStr As String = TableManagerTests.OpenDatabase(ModuleSql.EnumDatabaseType.mySql)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Try
                Dim m = NewMonitor(dbStr, WritePool(con))
                m.BatchCacheInit(Code, EnumRunningRoadCacheStatus.运行)
                Dim seen As New List(Of String)
                Dim task As ClassRunningRoadTask = Nothing
                AddHandler m.vehicleRunningEvent, Sub(s, sm, st, mml, t, pre)
                                                      ' Each state change is recorded as
                                                      ' previous>new@zone, with the task it belongs to.
                                                      seen.Add(String.Format("{0}>{1}@{2}", pre, st, mml.infoName))
                                                      task = t
                                                  End Sub
                AddHandler m.vehicleRunningAlertEvent, Sub(s, sm, alert, mml, t, max) seen.Add(String.Format("{0}@{1},{2}", alert, mml.infoName, max))
                Dim report = Sub(terminal As String, lng As Double, lat As Double, speed As Single)
                                 m.BatchRec(New ClassSendMsg With {.MyTerminalID = terminal, .MyRecLongtitude = lng, .MyRecLatitude = lat, .MyRecSpeed = speed,
                                            .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS, .MyRecDate = Now})
                             End Sub
                Dim tid = "13" & key & "1"
                report("13" & key & "3", 120, 30, 10)   ' in no pool: dropped
                Assert.Empty(seen)

                ' The first report inside the departure zone takes the vehicle from 未知 to 未出发. It
                ' creates a task carrying the pool's code, road name and owner org.
                report(tid, 120, 30, 10)
                Assert.Equal({"未知>未出发@出发场"}, seen.ToArray())
                Assert.Equal(Code, task.logisticsCode)
                Assert.Equal("R" & key, task.roadName)
                Assert.Equal("OWN" & key, task.ownerOrgCode)
                ' The task and its log are stored under the task number, and the log names the
                ' destination zone.
                Dim stored = New ClassRunningRoadTaskManager().GetClassByFlag(con, task.taskNo)
                Assert.Equal(tid, stored.terminalId)
                Assert.Equal(EnumRunningRoadStatus.未出发, stored.runningStatus)
                Dim log = New ClassRunningRoadLogManager().GetClassByFlag(con, task.taskNo)
                Assert.Equal(EnumRunningRoadStatus.未出发, log.runningStatus)
                Assert.Equal("到达场", log.dstZone)

                seen.Clear()
                report(tid, 120.5, 30, 90)     ' on the road, above its 60 km/h
                report(tid, 121, 30, 10)       ' at the destination
                report(tid, 120.5, 30.5, 10)   ' leaves it
                report(tid, 120.5, 30.5, 10)   ' off the road
                ' The report at 120.5 raises two events: leaving departure and overspeed against
                ' the road's 60. The report at 121 goes straight from 在途 to 已到达. Of the two
                ' reports at 30.5, the first gives the exit from the destination and the second
                ' the off-road alarm.
                Assert.Equal({"未出发>离开出发区域@出发场", "超速报警@线路,60", "在途>已到达@到达场", "已到达>离开到达区域@到达场", "偏离路线报警@线路,60"}, seen.ToArray())
                ' one task for the whole run
                Assert.Equal(1, TableManagerTests.FirstSn(con, String.Format("select count(*) from runningroadtask where terminalid='{0}'", tid)))
            Finally
                DeletePool(con)
            End Try
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub BatchRec_TwoVehiclesOfThePoolDepartingInTheSameSecond_GetATaskEach()
        Dim dbStr As String = TableManagerTests.OpenDatabase(ModuleSql.EnumDatabaseType.mySql)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Try
                Dim m = NewMonitor(dbStr, WritePool(con))
                m.BatchCacheInit(Code, EnumRunningRoadCacheStatus.运行)
                Dim tasks As New Dictionary(Of String, ClassRunningRoadTask)
                AddHandler m.vehicleRunningEvent, Sub(s, sm, st, mml, t, pre) tasks(sm.MyTerminalID) = t
                ' The loop waits until the clock is within the first 100 ms of a second, so both
                ' reports fall in the same second and their task numbers must still differ.
                Do While Now.Millisecond > 100   ' both reports early in one second
                    Thread.Sleep(10)
                Loop
                For Each tid In {"13" & key & "1", "13" & key & "2"}
                    m.BatchRec(New ClassSendMsg With {.MyTerminalID = tid, .MyRecLongtitude = 120, .MyRecLatitude = 30, .MyRecSpeed = 10,
                               .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS, .MyRecDate = Now})
                    ' Each vehicle's event carries that vehicle's own task.
                    Assert.Equal(tid, tasks(tid).terminalId)
                Next
                Assert.NotEqual(tasks("13" & key & "1").taskNo, tasks("13" & key & "2").taskNo)
            Finally
                DeletePool(con)
            End Try
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub SubCacheGetListBy_FiltersOnTheReviewStatus_AndOrderUpdate_KeepsTheCreateDate(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = TableManagerTests.OpenDatabase(type)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Try
                WritePool(con)
                Dim subCaches As New ClassRunningRoadSubCacheManager
                ' The filter on 已审核 finds the pool's one sub-cache, and 驳回 finds none.
                Dim reviewed = Assert.Single(subCaches.GetListBy(con, Code, EnumRunningRoadReviewStatus.已审核, "", Nothing, Nothing))
                Assert.Contains(key & "1", reviewed.reviewedVehicleList)
                Assert.Empty(subCaches.GetListBy(con, Code, EnumRunningRoadReviewStatus.驳回, "", Nothing, Nothing))

                Dim created As New Date(2024, 3, 1, 9, 30, 0)
                ' createdate is set by raw SQL, so Update must leave it as it is while changing
                ' the status.
                ModuleSql.SqlExecuteNonQuery(con, String.Format("update runningroadorder set createdate='{0}' where logisticscode='{1}'", created, Code))
                Dim orders As New ClassRunningRoadOrderManager
                Dim order = orders.GetClassByFlag(con, Code)
                order.status = EnumRunningRoadCacheStatus.暂停
                Assert.Equal(1, orders.Update(con, order))
                Dim stored = orders.GetClassByFlag(con, Code)
                Assert.Equal(EnumRunningRoadCacheStatus.暂停, stored.status)
                Assert.Equal(created, stored.createDate)
            Finally
                DeletePool(con)
            End Try
        End Using
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub
End Class
