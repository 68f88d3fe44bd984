Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary

''' <summary>
''' FrmTrack: the points of a downloaded track (TrackAdd, as FrmMain hands them on "vehicletrackok")
''' play back on the map, and the report and the export are written from them.
''' </summary>
Public Class TrackTests

    ''' <summary>
    ''' Four points with speeds 0, 30, 60 and 0; point i sits at longitude 116.3 + i × 0.01 and
    ''' latitude 39.9 + i × 0.01, recorded at minute i of the same hour, so the last one is (116.33,
    ''' 39.93).
    ''' </summary>
    Private Shared Function Points() As List(Of ClassSendMsg)
        Dim l As New List(Of ClassSendMsg)
        Dim speeds() As Single = {0, 30, 60, 0}
        For i As Integer = 0 To speeds.Length - 1
            Dim sm As New ClassSendMsg
            sm.MyTerminalID = "T100"
            sm.MyRecLongtitude = 116.3 + i * 0.01
            sm.MyRecLatitude = 39.9 + i * 0.01
            sm.MyRecSpeed = speeds(i)
            sm.MyRecDate = New Date(2026, 12, 1, 8, i, 0)
            sm.SystemTime = sm.MyRecDate
            l.Add(sm)
        Next
        Return l
    End Function

    Private Shared Function OpenWithTrack() As Pelnera.FrmTrack
        Client.LoggedIn()
        Dim f As New Pelnera.FrmTrack
        f.Show()
        ' The car is set before TrackAdd, and the reports and exports take the plate A100 from it.
        f.CurrentDownloadCar = Client.Vehicle()
        f.TrackAdd(Points())
        Return f
    End Function

    ''' <summary>
    ''' Returns the first marker tagged "car" on any overlay, or Nothing if there is none.
    ''' </summary>
    Private Shared Function Car(f As Pelnera.FrmTrack) As GMapMarker
        For Each o As GMapOverlay In f.GMapControlTrack.Overlays
            For Each m As GMapMarker In o.Markers
                If CStr(m.Tag) = "car" Then Return m
            Next
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub PlaybackMovesTheCarThroughEveryPointAndStopsAtTheEnd()
        Dim f = OpenWithTrack()
        Try
            Assert.True(f.btnTrackPlay.Enabled)
            ' The smallest interval plays the track back as fast as the form allows.
            f.TrackBarInterval.Value = f.TrackBarInterval.Minimum
            f.btnTrackPlay.PerformClick()
            ' The button reads "暂停" during playback and goes back to "回放" when it ends, which ends
            ' the wait below.
            Assert.Equal("暂停", f.btnTrackPlay.Text)
            Dim seen As New List(Of PointLatLng)
            Assert.True(Client.WaitFor(Function()
                                           Dim c = Car(f)
                                           If c IsNot Nothing AndAlso Not seen.Contains(c.Position) Then seen.Add(c.Position)
                                           Return f.btnTrackPlay.Text = "回放"
                                       End Function))
            ' Four distinct positions mean the car stood on each of the four points.
            Assert.Equal(4, seen.Count)
            ' The last point: 39.9 + 3 × 0.01 = 39.93 and 116.3 + 3 × 0.01 = 116.33.
            Assert.Equal(New PointLatLng(39.93, 116.33), Car(f).Position)
            ' Row index 3 is the last point, so the grid's selection follows the playback.
            Assert.True(f.DataGridViewTrack.Rows(3).Selected)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AClickOnARowPutsTheCarOnItsPoint()
        Dim f = OpenWithTrack()
        Try
            Dim cellClick = GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' OnCellClick is protected, so it is invoked by reflection; row index 2 is the third
            ' point, (39.92, 116.32).
            cellClick.Invoke(f.DataGridViewTrack, {New DataGridViewCellEventArgs(0, 2)})
            Assert.Equal(New PointLatLng(39.92, 116.32), Car(f).Position)
            Assert.Equal(New PointLatLng(39.92, 116.32), f.GMapControlTrack.Position)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheReportCountsTheTracksStopsAndRunsInAFile()
        Dim f = OpenWithTrack()
        Try
            f.ButtonReport.PerformClick()
            ' The report is written in the background with the button disabled, so both the button
            ' and ReportFile are waited for.
            Assert.True(Client.WaitFor(Function() f.ButtonReport.Enabled AndAlso f.ReportFile IsNot Nothing))
            Dim text As String = File.ReadAllText(f.ReportFile, System.Text.Encoding.Default)
            Assert.Contains("A100 轨迹报表", text)
            ' The count is 4, one for each point from Points.
            Assert.Contains("轨迹点数：4", text)
            Assert.Contains("停车：", text)
            Assert.Contains("行驶：", text)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheExportWritesEveryRowOfTheTrackNumbered()
        Dim f = OpenWithTrack()
        Try
            ' Row headers count from 1, so row index 3 shows "4".
            Assert.Equal("4", CStr(f.DataGridViewTrack.Rows(3).HeaderCell.Value))
            f.ToolStripButtonExport.PerformClick()
            ' The export has written ReportFile by the time the click returns, so it is read at
            ' once.
            Dim lines = File.ReadAllLines(f.ReportFile, System.Text.Encoding.Default)
            Assert.Equal(4, lines.Count(Function(l) l.Contains("A100")))
            ' "60" is the third point's speed.
            Assert.Contains(lines, Function(l) l.Contains("60"))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheStopPointBoxMarksWhereTheCarStood()
        Dim f = OpenWithTrack()
        Try
            f.CheckBoxStopPoint.Checked = True
            Dim stops = f.GMapControlTrack.Overlays.SelectMany(Function(o) o.Markers).Where(Function(m) CStr(m.Tag) = "stopPoint").ToList()
            ' The speed is 0 at the first and last points only, hence two stop markers.
            Assert.Equal(2, stops.Count)
            f.CheckBoxStopPoint.Checked = False
            Assert.DoesNotContain(f.GMapControlTrack.Overlays.SelectMany(Function(o) o.Markers), Function(m) CStr(m.Tag) = "stopPoint")
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheTrackGoesToTheTerminalAsANavigationRoute()
        Dim f = OpenWithTrack()
        Try
            Dim main As Pelnera.FrmMain = Pelnera.My.Forms.FrmMain
            f.发到终端ToolStripMenuItem.PerformClick()
            ' Single requires exactly one queued naviroute command for T100 and A100.
            Dim sent = main.sendCmdSyn.Single(Function(s) s.StartsWith("naviroute,7,T100,A100,"))
            ' The gateway reads the route from field 3 on (MMLine.FromStrForTrans).
            Dim route As New WindowsControlLibrary.Mapx.MMLine
            ' The trailing ";" is trimmed and the fields are split on commas; the route is read
            ' from field index 3 on.
            Assert.True(route.FromStrForTrans(sent.TrimEnd(";"c).Split(","c), 3))
            Assert.Equal(4, route.pts.Length)
            ' The fourth point's X is its longitude, 116.33, compared to two decimals.
            Assert.Equal(116.33, CDbl(route.pts(3).X), 2)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheVehiclesHandedToTheTrackWindowAreListedUnderTheirGroup()
        Client.LoggedIn()
        Dim f As New Pelnera.FrmTrack
        Try
            f.Show()
            Dim v = Client.Vehicle()
            Dim vl As Hashtable = Hashtable.Synchronized(New Hashtable)
            vl.Add(v.TerminalID, v)
            f.InitVehicleList(vl)
            ' After InitVehicleList the group box has the test vehicle's group selected.
            Assert.Equal("G1", CStr(f.ComboBoxGroup.SelectedItem))
            f.ComboBoxVehicleList.SelectedItem = v
            Assert.Same(v, f.ComboBoxVehicleList.SelectedItem)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheExcelExportWritesEveryRowOfTheTrackUnderItsHeader()
        Dim f = OpenWithTrack()
        Try
            Dim dir = AppDomain.CurrentDomain.BaseDirectory
            ' Track workbooks already in the folder are set aside, so only the new one is opened.
            Dim before = IO.Directory.GetFiles(dir, "轨迹*.xlsx")
            f.ToolStripButtonExportExcel.PerformClick()
            Dim written As String = Nothing
            Assert.True(Client.WaitFor(Function()
                                           written = IO.Directory.GetFiles(dir, "轨迹*.xlsx").Except(before).FirstOrDefault()
                                           Return written IsNot Nothing
                                       End Function, 30))
            Assert.True(Client.WaitForClosed(written))
            Using wb As New ClosedXML.Excel.XLWorkbook(written)
                Dim sheet = wb.Worksheet(1)
                Assert.Equal("轨迹", sheet.Cell(1, 1).GetString())
                Assert.Equal("序号", sheet.Cell(2, 1).GetString())
                ' Rows 3 to 6 hold the four points, so the last sequence number, 4, is in row 6.
                Assert.Equal("4", sheet.Cell(6, 1).GetString())
                ' Range(3, 4) yields rows 3, 4, 5 and 6, each joined into one string.
                Dim rows = Enumerable.Range(3, 4).Select(Function(r) String.Join("|", sheet.Row(r).CellsUsed().Select(Function(c) c.GetString()))).ToList()
                Assert.All(rows, Sub(r) Assert.Contains("A100", r))
            End Using
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ASavedLineIsKeptUnderItsNameWithTheTrackPoints()
        Dim f = OpenWithTrack()
        Try
            ' The name dialog the menu opens is answered with "测试线路".
            Client.AnswerNextDialogWith("测试线路", f)
            f.保存线路ToolStripMenuItem.PerformClick()
            Dim saved = New ClassPLZManager().ReadLines().Last(Function(l) l.infoName = "测试线路")
            ' Points are stored as "lng//lat*", starting with the track's first point.
            Assert.StartsWith("116.3//39.9*", saved.points)
            ' Splitting on "*" leaves an empty piece after the final separator, which the length
            ' filter drops, leaving the four points.
            Assert.Equal(4, saved.points.Split("*"c).Count(Function(p) p.Length > 0))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AnImportedLineFileIsDrawnOnTheMap()
        Dim f = OpenWithTrack()
        Try
            Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "导入测试.txt")
            ' The middle line is not a point, so the import must skip it and still draw the other
            ' two.
            IO.File.WriteAllLines(file, {"116.1,39.1", "not a point", "116.2,39.2"})
            Client.AnswerNextDialogWith(file, f)
            f.导入线路ToolStripMenuItem.PerformClick()
            ' The route takes the file's name without its extension.
            Dim r = f.myTempPointLyr.Routes.Single(Function(x) x.Name = "导入测试")
            ' The points are in file order, latitude first in PointLatLng, and nothing remains
            ' from the line that failed to parse.
            Assert.Equal({New PointLatLng(39.1, 116.1), New PointLatLng(39.2, 116.2)}, r.Points)
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
