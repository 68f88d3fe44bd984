Imports System.Globalization
Imports System.Threading
Imports NetLibrary
Imports WindowsControlLibrary

''' <summary>
''' 001's table managers against the PostgreSQL and MariaDB servers that tests/start-servers.sh starts
''' (user, password and database pelnera), with 001's shipped schema (001_WindowsControlLibrary/sql).
''' </summary>
Public Class TableManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Captured before the constructor switches to zh-CN, so that Dispose can put back whatever
    ''' culture the thread had when the test started.
    ''' </summary>
    Private ReadOnly savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Gathers every exception the library reports through ClassMyLog during one test. Each test
    ''' ends by asserting that this list is empty, so an error that a manager logs and swallows
    ''' still fails the test.
    ''' </summary>
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' Kept in a field so that Dispose removes the very delegate that was added. RemoveHandler
    ''' given a new lambda would match nothing. Each entry reads ext, a colon, then the exception
    ''' message.
    ''' </summary>
    Private ReadOnly onError As CommonDll.ClassMyLog.WriteExceptionEventEventHandler = Sub(ex, tet, ext) errors.Add(ext & ": " & ex.Message)

    ''' <summary>
    ''' xUnit creates one instance per test case, so every case gets its own errors list and its own
    ''' subscription to the shared event.
    ''' </summary>
    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        AddHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler CommonDll.ClassMyLog.WriteExceptionEvent, onError
        Thread.CurrentThread.CurrentCulture = savedCulture
        ' OpenDatabase changes this shared setting. Resetting it to sqlServer keeps a later test
        ' in the same process from inheriting whichever server ran last.
        ModuleSql.dllDatabaseType = ModuleSql.EnumDatabaseType.sqlServer
    End Sub

    ''' <summary>
    ''' Selects the server type, builds the connection string, runs the schema script for that
    ''' server and returns the string. Every database test calls it, so the script is executed again
    ''' on each test.
    ''' </summary>
    Friend Shared Function OpenDatabase(type As ModuleSql.EnumDatabaseType) As String
        ' Set before the string is built, because the string and the later ModuleSql calls follow
        ' this shared setting rather than a parameter.
        ModuleSql.dllDatabaseType = type
        ' 5432 is the standard PostgreSQL port and 3306 the standard MySQL/MariaDB port. Any type
        ' other than postGreSql gets 3306.
        Dim port As Integer = If(type = ModuleSql.EnumDatabaseType.postGreSql, 5432, 3306)
        Dim dbStr As String = ModuleSql.GetDBConnectionString("127.0.0.1", port, "pelnera", "pelnera", "pelnera")
        Dim file As String = If(type = ModuleSql.EnumDatabaseType.postGreSql, "windowscontrollibrary.postgresql.sql", "windowscontrollibrary.mysql.sql")
        ' Only whole lines that begin with "--" are dropped. An indented comment, or one after
        ' code on the same line, stays in the text. The remaining lines are joined with LF, and
        ' "sql" is resolved relative to the current directory.
        Dim schema As String = String.Join(vbLf, IO.File.ReadAllLines(IO.Path.Combine("sql", file)).Where(Function(l) Not l.StartsWith("--")))
        ' The script is cut at every semicolon, so a semicolon inside a string literal or a
        ' function body would split a statement in two. Empty pieces, such as the one after the
        ' final semicolon, are skipped.
        For Each statement In schema.Split(";"c).Where(Function(s) s.Trim.Length > 0)
            ModuleSql.SqlExecuteNonQuery(dbStr, statement)
        Next
        Return dbStr
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub TaxiCallRecord_IsInsertedListedUpdatedAndDeleted(type As ModuleSql.EnumDatabaseType)
        ' Runs once per InlineData value, against PostgreSQL and then against MariaDB.
        Dim dbStr As String = OpenDatabase(type)
        ' A random centersn from 100000 to 899999 (the upper bound of Next is exclusive). It keeps
        ' this run's row apart from rows left by other runs, since the listing below filters on
        ' it.
        Dim csn As Integer = New Random().Next(100000, 900000)
        Dim m As New ClassTaxiCallRecordManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' The apostrophe and the Chinese text in src check that quotes and non-ASCII
            ' characters survive the round trip.
            Dim r As New ClassTaxiCallRecord With {.callDate = New Date(2024, 3, 1, 9, 30, 0), .src = "火车站 o'neil", .callMan = "张三",
                                                   .Dst = "机场", .humenNum = 2, .subscribeDate = New Date(2024, 3, 1, 10, 0, 0),
                                                   .callPhone = "13900000000", .callType = 1, .InputMan = "admin", .centersn = csn, .memo = ""}
            ' Insert returns the number of rows affected, which is 1 for one record.
            Assert.Equal(1, m.Insert(con, r))
            ' Assert.Single checks that exactly one row has this centersn and returns it. Its sn,
            ' filled in by the database, is the key used by the update and the delete below.
            Dim back = Assert.Single(m.GetListByCentersn(con, csn))
            Assert.Equal("火车站 o'neil", back.src)
            Assert.Equal(2, back.humenNum)
            ' An exact comparison, so the stored time must come back with no shift and no lost
            ' seconds.
            Assert.Equal(New Date(2024, 3, 1, 10, 0, 0), back.subscribeDate)

            back.Dst = "汽车站"
            ' UpdateBySn finds the row by back.sn. GetClassBySn then reads it again, so the check
            ' does not rely on the object held in memory.
            Assert.Equal(1, m.UpdateBySn(con, back))
            Assert.Equal("汽车站", m.GetClassBySn(con, back.sn).Dst)

            Assert.Equal(1, m.Delete(con, back))
            Assert.Empty(m.GetListByCentersn(con, csn))
        End Using
        ' Exceptions that the managers log instead of throwing show up only here.
        Assert.Empty(errors)
    End Sub
    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub MultiLog_SensorLogIsWrittenFoundByDeviceAndTypeAndDeleted(type As ModuleSql.EnumDatabaseType)
        Dim dbStr As String = OpenDatabase(type)
        ' The random terminal id keeps this run's log rows apart from those of other runs.
        Dim device As String = "T" & New Random().Next(100000, 900000)
        Dim m As New ClassMultiLogManager(0, dbStr)
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' Returns 1 for one row written. The apostrophe in the content checks quoting.
            Assert.Equal(1, m.InsertSensorLog(con, "浙A1", device, "油量 o'k", 3, "t"))
            ' GetList takes the type filter as text holding the enum's integer value.
            Dim typeList As String = CInt(EnumMultiLogType.传感器).ToString
            ' The window of five minutes either side of Now covers the row just written, as long
            ' as the clocks of the database and of the test agree.
            Dim back = Assert.Single(m.GetList(con, "", device, "", "", "", typeList, "", Now.AddMinutes(-5), Now.AddMinutes(5), "", Nothing, True))
            ' The row was found with the 传感器 filter, yet it is stored with type 传感器变化日志.
            Assert.Equal(EnumMultiLogType.传感器变化日志, back.msgType)
            Assert.Equal("油量 o'k", back.msgContent)
            Assert.Equal(3, back.subMsgType)
            ' another type finds nothing
            Assert.Empty(m.GetList(con, "", device, "", "", "", CInt(EnumMultiLogType.普通消息日志).ToString, "", Now.AddMinutes(-5), Now, "", Nothing, True))
            ' Deletes by the sn read back from the database.
            Assert.Equal(1, m.DeleteBySn(con, back.sn))
            ' This window ends at Now and still covers the row written earlier in the test.
            Assert.Empty(m.GetList(con, "", device, "", "", "", typeList, "", Now.AddMinutes(-5), Now, "", Nothing, True))
        End Using
        Assert.Empty(errors)
    End Sub
    <Fact>
    Public Sub POI_ListByCenter_TakesTheKilometreSquareAndTheType()
        Dim dbStr As String = OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql)
        ' a centre of its own for each run
        Dim lng As Decimal = 100D + New Random().Next(0, 100000) / 10000D
        ' All three points share the centre's longitude and differ only in latitude, so each
        ' distance is a pure north-south span.
        Dim lat As Decimal = 30D
        Dim m As New ClassPOIManager
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' 0.0045 degree of latitude is about 0.5 km, 0.027 about 3 km
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "近站", .poiType = EnumPoiType.地铁, .lng = lng, .lat = lat + 0.0045D}))
            ' 0.027° is about 3 km: outside a 1 km radius, inside a 5 km one.
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "远站", .poiType = EnumPoiType.地铁, .lng = lng, .lat = lat + 0.027D}))
            Assert.Equal(1, m.Insert(con, New ClassPOI With {.poiName = "厕所", .poiType = EnumPoiType.公共设施_公共厕所, .lng = lng, .lat = lat}))
            ' With a 1 km radius and type 地铁, the station about 0.5 km away is taken and the one
            ' about 3 km away is not. The toilet is left out by its type even though it sits at
            ' distance 0. The radius argument is in kilometres.
            Dim near = Assert.Single(m.GetListByCenter(con, lng, lat, 1D, EnumPoiType.地铁))
            Assert.Equal("近站", near.poiName)
            ' distance comes back in metres: 0.0045° × about 111 km per degree ≈ 500 m. The range
            ' leaves room for the distance formula used.
            Assert.InRange(near.distance, 450D, 550D)
            ' A radius of 5 km takes both stations but still not the toilet.
            Assert.Equal(2, m.GetListByCenter(con, lng, lat, 5D, EnumPoiType.地铁).Count)
            ' Deletes rows read back, so each carries its sn. The toilet is fetched with its own
            ' type, at distance 0 inside 1 km.
            For Each p In m.GetListByCenter(con, lng, lat, 5D, EnumPoiType.地铁).Concat(m.GetListByCenter(con, lng, lat, 1D, EnumPoiType.公共设施_公共厕所))
                Assert.Equal(1, m.Delete(con, p))
            Next
        End Using
        Assert.Empty(errors)
    End Sub
    ''' <summary>
    ''' Runs a query, asserts it has a row and returns the first column of that row as Integer. It
    ''' is used to read back keys that the inserts generated.
    ''' </summary>
    Friend Shared Function FirstSn(con As IDbConnection, sql As String) As Integer
        ' The Using disposes only the reader. The caller's connection stays open for the
        ' statements that follow.
        Using r As IDataReader = ModuleSql.SqlGetReader(con, sql, "test")
            Assert.True(r.Read())
            Return CInt(r(0))
        End Using
    End Function

    <Fact>
    Public Sub BusMonitor_LoadsItsRoads_AndRaisesTheArrivalAlertOnceWithinTheDistance()
        Dim dbStr As String = OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql)
        ' One key is built into the terminal id, the plate, the road name and the station names,
        ' so the Finally block can find every row this run made.
        Dim key As String = New Random().Next(100000, 900000).ToString
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            ' Declared outside the Try so that Finally can use them. If setup fails before the
            ' road exists, roadSn stays 0.
            Dim roadSn, stationSn As Integer
            Try
                ModuleSql.SqlExecuteNonQuery(con, "insert into vehicle (terminalid, vehicleno) values ('139" & key & "', '浙b" & key & "')")
                Dim vsn As Integer = FirstSn(con, "select vehiclesn from vehicle where terminalid='139" & key & "'")
                Assert.Equal(1, New ClassBusRoadManager().Insert(con, New ClassBusRoad With {.name = "k" & key}))
                roadSn = FirstSn(con, "select sn from busroad where name='k" & key & "'")
                ' three stops 2.2 km apart on a north-south road; the alert watches the middle one
                Dim stationSns As New List(Of Integer)
                For n = 1 To 3
                    ' The stops sit at latitudes 30.18, 30.20 and 30.22. A step of 0.02° is about
                    ' 2.2 km, and stationNo gives each stop's order along the road.
                    Assert.Equal(1, New ClassBusStationManager().Insert(con, New ClassBusStation With {.name = "站" & n & key, .lng = 120.1D, .lat = 30.18D + (n - 1) * 0.02D, .creator = "t"}))
                    stationSns.Add(FirstSn(con, "select sn from busstation where name='站" & n & key & "'"))
                    Assert.Equal(1, New ClassBusRoadStationManager().Insert(con, New ClassBusRoadStation With {.stationSn = stationSns.Last, .roadSn = roadSn, .stationNo = n}))
                Next
                ' stationSns(1) is the second stop, at latitude 30.20, which the alert watches.
                stationSn = stationSns(1)
                Assert.Equal(1, New ClassBusRoadVehicleManager().Insert(con, New ClassBusRoadVehicle With {.vehicleSn = vsn, .roadSn = roadSn}))

                ' The 300 matches the alert distance the loop below checks against: a fix about
                ' 1.1 km away is outside it, one about 110 m away is inside.
                Dim m As New ClassBusRunningMonitor(dbStr, 300)
                Dim entries As New List(Of String)
                ' Keeps what init writes to the log, so that if no road loads, the assertion
                ' message shows why.
                Dim h As CommonDll.ClassMyLog.WriteEntryEventEventHandler = Sub(t) entries.Add(t)
                AddHandler CommonDll.ClassMyLog.WriteEntryEvent, h
                m.init()
                ' Removed straight after init, so only entries from the load are kept.
                RemoveHandler CommonDll.ClassMyLog.WriteEntryEvent, h
                ' The message joins the init entries and any logged errors. It is shown only if no
                ' road was found for the terminal.
                Assert.True(m.GetRunningRoadByTerminalID("139" & key) IsNot Nothing, String.Join(vbLf, entries.Concat(errors)))
                Assert.Equal("k" & key, m.GetRunningRoadByTerminalID("139" & key).name)
                Dim arrived As New List(Of String), running As New List(Of Integer)
                ' Records each arrival as guid@station name,plate.
                AddHandler m.busStationArriveAlert, Sub(s, tid, vno, station, guid, dis) arrived.Add(guid & "@" & station.name & "," & vno)
                ' Records the dis value of each running event.
                AddHandler m.busStationRunning, Sub(s, tid, vno, station, guid, dis, speed) running.Add(dis)
                ' Arms alert g1 for this terminal on the middle stop.
                m.SetArrivalAlert("139" & key, "g1", stationSn)
                ' 0.01 degree of latitude is about 1.1 km: far; 0.001 about 110 m: within 300 m
                For Each lat In {30.21, 30.201, 30.2}
                    ' The fixes are at 30.21 (about 1.1 km from the stop), then 30.201 (about 110
                    ' m), then 30.2 (at the stop). The assertions follow directly, so BatchRec
                    ' must raise its events before it returns.
                    m.BatchRec(New ClassSendMsg With {.MyTerminalID = "139" & key, .MyRecLongtitude = 120.1, .MyRecLatitude = lat, .MyRecSpeed = 20,
                               .IsValideGpsInfo = CommonDll.EnumIsValideGps.VALUE_GPS, .MyRecDate = Now})
                Next
                ' Three fixes give exactly one running event, and its dis is 1.
                Assert.Equal({1}, running.ToArray())
                ' Two fixes fall within 300 m, but only one arrival is reported: the alert fires
                ' once.
                Assert.Equal({"g1@站2" & key & ",浙b" & key}, arrived.ToArray())
            Finally
                ' Link rows go first, then the stations, the road and the vehicle they name.
                ModuleSql.SqlExecuteNonQuery(con, "delete from busroadvehicle where roadsn=" & roadSn)
                ModuleSql.SqlExecuteNonQuery(con, "delete from busroadstation where roadsn=" & roadSn)
                ' In LIKE, _ matches exactly one character, here the stop number 1, 2 or 3.
                ModuleSql.SqlExecuteNonQuery(con, "delete from busstation where name like '站_" & key & "'")
                ModuleSql.SqlExecuteNonQuery(con, "delete from busroad where sn=" & roadSn)
                ModuleSql.SqlExecuteNonQuery(con, "delete from vehicle where terminalid='139" & key & "'")
            End Try
        End Using
        ' On failure, the message lists every logged error.
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
    End Sub

    <Fact>
    Public Sub BusMonitor_PassesOverARoadVehicleWhoseVehicleIsGone_AndLoadsTheNext()
        Dim dbStr As String = OpenDatabase(ModuleSql.EnumDatabaseType.postGreSql)
        Dim key As String = New Random().Next(100000, 900000).ToString
        Using con As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
            con.Open()
            Dim roadSn As Integer
            Try
                ModuleSql.SqlExecuteNonQuery(con, "insert into vehicle (terminalid, vehicleno) values ('138" & key & "', '浙c" & key & "')")
                Dim vsn As Integer = FirstSn(con, "select vehiclesn from vehicle where terminalid='138" & key & "'")
                Assert.Equal(1, New ClassBusRoadManager().Insert(con, New ClassBusRoad With {.name = "m" & key}))
                roadSn = FirstSn(con, "select sn from busroad where name='m" & key & "'")
                ' the first road vehicle names a vehicle that no longer exists
                Assert.Equal(1, New ClassBusRoadVehicleManager().Insert(con, New ClassBusRoadVehicle With {.vehicleSn = -vsn, .roadSn = roadSn}))
                ' The link row inserted just before uses -vsn, which names no vehicle row. This
                ' one names the real vehicle, and init must pass over the first and still load the
                ' road for this terminal.
                Assert.Equal(1, New ClassBusRoadVehicleManager().Insert(con, New ClassBusRoadVehicle With {.vehicleSn = vsn, .roadSn = roadSn}))
                Dim m As New ClassBusRunningMonitor(dbStr, 300)
                m.init()
                Assert.True(m.GetRunningRoadByTerminalID("138" & key) IsNot Nothing)
                ' The road found for the terminal is the one this run made.
                Assert.Equal("m" & key, m.GetRunningRoadByTerminalID("138" & key).name)
            Finally
                ModuleSql.SqlExecuteNonQuery(con, "delete from busroadvehicle where roadsn=" & roadSn)
                ModuleSql.SqlExecuteNonQuery(con, "delete from busroad where sn=" & roadSn)
                ModuleSql.SqlExecuteNonQuery(con, "delete from vehicle where terminalid='138" & key & "'")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DriverImport_NamesTheSheetRowOfEachRejectedRow()
        ' The workbook is written into memory. Position is set back to 0 before the import so that
        ' ImportFromExcel reads from the start.
        Dim sr As New IO.MemoryStream
        Using wb As New ClosedXML.Excel.XLWorkbook
            Dim ws = wb.Worksheets.Add("司机")
            ws.Cell(1, 1).Value = "姓名"
            ws.Cell(1, 2).Value = "地址"
            ' row 2 has no name, row 3 no ID card: neither reaches the database
            ws.Cell(2, 2).Value = "杭州"
            ws.Cell(3, 1).Value = "张三"
            ws.Cell(3, 2).Value = "宁波"
            wb.SaveAs(sr)
        End Using
        sr.Position = 0
        ' Row numbers count the header as row 1. Both rejected rows are joined after the prefix
        ' with no separator, and row 3 fails because the sheet has no ID card column at all.
        Assert.Equal("存在错误：第2行姓名不能为空第3行身份证不能为空", New ClassDriverManager().ImportFromExcel(sr, Nothing, 1))
    End Sub

    <Fact>
    Public Sub RightsImport_KeepsSiblingsTogetherAfterAStepBackToAShallowerColumn()
        Using wb As New ClosedXML.Excel.XLWorkbook
            Dim ws = wb.Worksheets.Add("权限")
            ' A, then B under A, C under B, then back to D and E, both under A beside B
            For Each c In {(1, 1, "A"), (2, 2, "B"), (3, 3, "C"), (4, 2, "D"), (5, 2, "E")}
                ' Item1 is the row and Item2 the column. The column sets the depth: a cell in
                ' column 2 hangs under the nearest column-1 cell above it, and a cell in column 3
                ' under the nearest column-2 cell.
                ws.Cell(c.Item1, c.Item2).Value = c.Item3
            Next
            Dim root As New ClassUserRight With {.rightNameCn = "root"}
            Dim rowIndex = 1
            ' Call lets the statement begin with a New expression, which VB otherwise does not
            ' allow.
            Call New ClassUserRightManager().GetCellValue(ws, rowIndex, 0, 1, root, ws.Cells.Count(), ws.Rows.Count(), False, root, New Text.StringBuilder)
            Dim a = Assert.Single(root.children)
            ' D and E come after C, which is in column 3, yet they still join A next to B instead
            ' of going under B or C.
            Assert.Equal({"B", "D", "E"}, a.children.Select(Function(r) r.rightNameCn))
        End Using
    End Sub
End Class
