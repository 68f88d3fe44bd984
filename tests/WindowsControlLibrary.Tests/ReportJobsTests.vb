Imports System.Net
Imports System.Net.Sockets
Imports WindowsControlLibrary

''' <summary>
''' The heartbeat to the service center, the speed report and the weight report over a day's records, and a driver's
''' work time between two work logs.
''' </summary>
Public Class ReportJobsTests

    ''' <summary>
    ''' Track builds one record per speed for terminal T1, spaced by minutes. Longitude steps 0.001
    ''' east along latitude 30, so record 12 sits at 120.012. Weights default to 0 when none are
    ''' given.
    ''' </summary>
    Private Shared Function Track(start As Date, minutes As Integer, speeds As Single(), Optional weights As Double() = Nothing) As List(Of ClassSendMsg)
        Dim list As New List(Of ClassSendMsg)
        For i = 0 To speeds.Length - 1
            list.Add(New ClassSendMsg With {.MyTerminalID = "T1", .MyRecDate = start.AddMinutes(i * minutes), .MyRecSpeed = speeds(i),
                     .MyRecLongtitude = 120 + i * 0.001, .MyRecLatitude = 30, .weight = If(weights Is Nothing, 0, weights(i))})
        Next
        Return list
    End Function

    <Fact>
    Public Sub HeartManager_SendsTheHeartbeatOnItsTimer_UntilDisposed()
        ' Port 0 lets the system choose a free port; the chosen port is read back from
        ' LocalEndpoint for the connect.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Using tcp As New NetLibrary.TITCP
                tcp.Connect("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
                tcp.SetConnected(True)
                Using server = listener.AcceptTcpClient()
                    ' With the receive timeout, a heartbeat that never comes ends the test with an
                    ' exception instead of hanging it.
                    server.ReceiveTimeout = 5000
                    Dim heart As New ClassHeart With {.ConnectType = EnumConnectType.客户端, .Name = "admin"}
                    Dim expected As String = "cmdhrt,1,admin;"
                    Dim hm As New ClassHeartManager(tcp, heart, 100)
                    Dim got As New Text.StringBuilder
                    Dim buf(255) As Byte
                    ' TCP may split or merge sends, so reads are collected until two heartbeats'
                    ' worth of bytes has arrived. A Read of 0 means the peer closed, which fails
                    ' the assert.
                    While got.Length < expected.Length * 2
                        Dim n = server.GetStream.Read(buf, 0, buf.Length)
                        Assert.True(n > 0)
                        got.Append(Text.Encoding.ASCII.GetString(buf, 0, n))
                    End While
                    ' Each beat is exactly "cmdhrt,1,admin;", built from the ConnectType and Name
                    ' of the ClassHeart.
                    Assert.StartsWith(expected & expected, got.ToString)
                    hm.Dispose()
                    ' First the test waits and drains any beat already on its way when Dispose
                    ' ran.
                    Threading.Thread.Sleep(200)
                    While server.Available > 0
                        server.GetStream.Read(buf, 0, buf.Length)
                    End While
                    ' After a further wait, no new bytes may arrive, which shows the timer has
                    ' stopped.
                    Threading.Thread.Sleep(400)
                    Assert.Equal(0, server.Available)
                End Using
            End Using
        Finally
            ' Finally stops the listener even when an assertion has failed.
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SpeedReport_SplitsATrackIntoStopsRunsIdlingAndOverspeed()
        ' overspeed above 80, idling below 5
        Dim t = Track(New Date(2024, 5, 6, 8, 0, 0), 1, {0, 0, 3, 3, 50, 90, 95, 50, 0, 0})
        Dim m As New ClassSpeedReportManager
        ' Tracing the speeds 0,0,3,3,50,90,95,50,0,0: records 5 and 6 are the one overspeed span,
        ' and the 3s at 2 and 3 are the idle span. The run goes from the first moving record (2)
        ' to the last (7). Stops begin at 0 and at 8.
        m.BatchExtendInfoForSpeedChange(t, 80, 5)
        Dim over = Assert.Single(m.overSpeedList)
        Assert.Same(t(5), over.PreExtendInfo)
        Assert.Same(t(6), over.CurExtendInfo)
        Dim idle = Assert.Single(m.lowSpeedList)
        Assert.Same(t(2), idle.PreExtendInfo)
        Assert.Same(t(3), idle.CurExtendInfo)
        Dim run = Assert.Single(m.RunList)
        Assert.Same(t(2), run.PreExtendInfo)
        Assert.Same(t(7), run.CurExtendInfo)
        Assert.Equal({t(0), t(8)}, m.stopList.Select(Function(s) s.PreExtendInfo))
        ' a second batch starts from empty lists, its first segment from the track's first record
        Dim t2 = Track(New Date(2024, 5, 7), 1, {50, 50, 0})
        ' The 50,50,0 track has no overspeed, and its single normal run begins at record 0 of the
        ' new track.
        m.BatchExtendInfoForSpeedChange(t2, 80, 5)
        Assert.Empty(m.overSpeedList)
        Assert.Same(t2(0), Assert.Single(m.normalRunList).PreExtendInfo)
    End Sub

    <Fact>
    Public Sub TxtExport_WritesADBNullCellAsAnEmptyOne()
        ' as 综合统计's summary row: bound to a table, its other cells DBNull
        Dim table As New Data.DataTable
        table.Columns.Add("车牌号")
        table.Columns.Add("总时间")
        table.Rows.Add("浙A1", "60")
        table.Rows.Add(DBNull.Value, "00:01:00")
        ' BindingContext is set by hand so the grid binds to the table without a form.
        ' AllowUserToAddRows is off so no empty new-row is exported.
        Using dg As New Windows.Forms.DataGridView With {.AllowUserToAddRows = False, .BindingContext = New Windows.Forms.BindingContext, .DataSource = table}
            Dim lines = IO.File.ReadAllLines(ModuleExcel.ExportDataGridViewToTxtFile(dg, "测试"), Text.Encoding.Default)
            ' Two table rows give four lines. The fourth, for the row whose 车牌号 is DBNull, must
            ' start with 无, so the export gets past the DBNull cell.
            Assert.Equal(4, lines.Length)
            Assert.StartsWith("无", lines(3))
        End Using
    End Sub

    ''' <summary>
    ''' Each read of 车牌号 records the reading thread's ID in the shared ReadOn list. SyncLock guards
    ''' the list because a read may happen on any thread.
    ''' </summary>
    Public Class GridRow
        Public Shared ReadOn As New List(Of Integer)
        Private ReadOnly v As String
        Public Sub New(v As String)
            Me.v = v
        End Sub
        Public ReadOnly Property 车牌号 As String
            Get
                SyncLock ReadOn
                    ReadOn.Add(Threading.Thread.CurrentThread.ManagedThreadId)
                End SyncLock
                Return v
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ExcelExport_ReadsTheGridOnItsOwnThreadAndWritesEveryRow()
        ' the book is saved in the background; the grid is read where the user's sort or reload runs, so neither meets the other
        Using f As New Windows.Forms.Form, dg As New Windows.Forms.DataGridView With {.AllowUserToAddRows = False}
            f.Controls.Add(dg)
            f.Show()
            ' Binding a List(Of GridRow) makes 车牌号 a grid column, and every value the grid shows
            ' goes through the recording getter.
            dg.DataSource = New List(Of GridRow) From {New GridRow("浙A1"), New GridRow("浙A2")}
            Dim name = "表格导出" & Guid.NewGuid.ToString("N").Substring(0, 6)
            ' Reads made while binding are cleared, so only reads made by the export count.
            SyncLock GridRow.ReadOn
                GridRow.ReadOn.Clear()
            End SyncLock
            ModuleExcel.ExportDataGridViewToExcel(dg, name, "表格导出")
            ' The test polls for up to 30 seconds. DoEvents lets work queued to this thread run.
            ' The file can exist before the writer is done, so an exclusive open that fails with
            ' IOException means it is still being written.
            Dim file As String = Nothing, until = Now.AddSeconds(30)
            Do
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
                file = IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, name & "*.xlsx").FirstOrDefault()
                If file IsNot Nothing Then
                    Try
                        IO.File.Open(file, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None).Dispose()
                        Exit Do
                    Catch ex As IO.IOException
                    End Try
                End If
            Loop Until Now > until
            Assert.NotNull(file)
            Using wb As New ClosedXML.Excel.XLWorkbook(file)
                ' The export places the second grid row's 车牌号 at row 4, column 2 of the first
                ' sheet.
                Assert.Contains("浙A2", wb.Worksheet(1).Cell(4, 2).GetString())
            End Using
            IO.File.Delete(file)
            ' The only thread that read the grid was the test's own thread, which owns the form.
            Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, GridRow.ReadOn.Distinct())
        End Using
    End Sub

    <Fact>
    Public Sub WeightReport_FindsTheLoadAndGivesALegWithTheNetWeight()
        ' The speeds are stopped at 0-3, moving at 4-11, stopped at 12-17 and moving at 18-21. The
        ' weight rises from 5000 to 20000 over records 4-7 and then stays at 20000.
        Dim speeds As Single() = {0, 0, 0, 0, 40, 40, 40, 40, 40, 40, 40, 40, 0, 0, 0, 0, 0, 0, 40, 40, 40, 40}
        Dim weights As Double() = {0, 0, 0, 0, 5000, 10000, 15000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000, 20000}
        Dim t = Track(New Date(2024, 5, 6, 8, 0, 0), 1, speeds, weights)
        Dim vi As New ClassVehicleInfo With {.VehicleNO = "浙A1", .loadWeight = 30}
        ' a zone around the start only
        Dim zone As New WindowsControlLibrary.Mapx.MMLine With {.infoName = "料场"}
        zone.AddPt(New NetLibrary.Mapx.MMapPoint(119.9F, 29.9F))
        zone.AddPt(New NetLibrary.Mapx.MMapPoint(120.012F, 29.9F))
        zone.AddPt(New NetLibrary.Mapx.MMapPoint(120.012F, 30.1F))
        zone.AddPt(New NetLibrary.Mapx.MMapPoint(119.9F, 30.1F))
        ' The zone reaches east to 120.012, so the early records of the track lie inside it, while
        ' the last record, at 120.021, lies outside.
        Dim r = New ClassBatchWeightReport("", Nothing).BatchWeightReport(vi, t, False, 0, 0, New List(Of WindowsControlLibrary.Mapx.MMLine) From {zone})
        ' the legs lie before and after the load, which lies in neither
        Assert.Equal(2, r.Count)
        Assert.Equal(New Date(2024, 5, 6, 8, 0, 0), r(0).loadDate)
        Assert.True(r(0).unloadDate < New Date(2024, 5, 6, 8, 4, 0))
        Assert.True(r(1).loadDate > New Date(2024, 5, 6, 8, 7, 0))
        ' The second leg ends at the last record, 8:00 plus 21 minutes.
        Assert.Equal(New Date(2024, 5, 6, 8, 21, 0), r(1).unloadDate)
        Assert.Equal("浙A1", r(1).vehicleNo)
        ' a leg that ends in a zone is a transport log, one that ends outside every zone an alarm point
        Assert.Equal(EnumTransLogLogType.运输日志, r(0).logType)
        Assert.Equal("料场", r(0).unLoadSite)
        Assert.Equal(EnumTransLogLogType.异常报警点, r(1).logType)
        ' the caller gets the list back rounded and without negative weights
        Assert.All(t, Sub(sm) Assert.True(sm.weight >= 0 AndAlso sm.weight = Math.Round(sm.weight, 2)))
    End Sub

    <Fact>
    Public Sub WeightReport_ZeroesEachShortCreepBetweenStops()
        ' Each 3 sits alone between two stops; BatchFilterLowSpeed must set these speeds to 0 in
        ' the caller's list.
        Dim t = Track(New Date(2024, 5, 6, 8, 0, 0), 1, {0, 3, 0, 3, 0})
        Call New ClassBatchWeightReport("", Nothing).BatchFilterLowSpeed(t)
        Assert.All(t, Sub(sm) Assert.Equal(0F, sm.MyRecSpeed))
    End Sub

    <Fact>
    Public Sub SpeedChange_ReportsATrackThatMovesThroughoutAsOneRun()
        Dim t = Track(New Date(2024, 5, 6, 8, 0, 0), 1, {40, 45, 50, 50, 45, 40, 40, 45})
        Dim c As New ClassBatchSpeedChange
        Dim runs As New List(Of Integer()), stops As New List(Of Integer())
        AddHandler c.RunOverEvent, Sub(s, a, b, vi) runs.Add({a, b})
        AddHandler c.StopOverEvent, Sub(s, a, b, vi) stops.Add({a, b})
        ' No speed drops below 40, so no stop is raised. The asserts fix exactly one run, reported
        ' with the indices 0 and 4.
        c.BatchSpeedChange(t, New ClassVehicleInfo)
        Assert.Empty(stops)
        Assert.Equal({0, 4}, Assert.Single(runs))
    End Sub

    <Fact>
    Public Sub DriverWorkReport_WorkTimeIsTheMinutesFromThePreviousLogToTheCurrentOne()
        Dim report As New ClassDriverWorkReport With {
            .PreDriverWorkLog = New ClassDriverWorkLog With {.createDate = New Date(2024, 5, 6, 8, 0, 0)},
            .CurDriverWorkLog = New ClassDriverWorkLog With {.createDate = New Date(2024, 5, 6, 10, 30, 0)}}
        ' From 8:00 to 10:30 is 150 minutes, returned as a Long.
        Assert.Equal(150L, report.WorkTime)
    End Sub
End Class
