Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary

''' <summary>
''' FrmTrack: the points of a downloaded track (TrackAdd, as FrmMain hands them on "vehicletrackok")
''' play back on the map, and the report and the export are written from them.
''' </summary>
Public Class TrackTests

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
        f.CurrentDownloadCar = Client.Vehicle()
        f.TrackAdd(Points())
        Return f
    End Function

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
            f.TrackBarInterval.Value = f.TrackBarInterval.Minimum
            f.btnTrackPlay.PerformClick()
            Assert.Equal("暂停", f.btnTrackPlay.Text)
            Dim seen As New List(Of PointLatLng)
            Assert.True(Client.WaitFor(Function()
                                           Dim c = Car(f)
                                           If c IsNot Nothing AndAlso Not seen.Contains(c.Position) Then seen.Add(c.Position)
                                           Return f.btnTrackPlay.Text = "回放"
                                       End Function))
            Assert.Equal(4, seen.Count)
            Assert.Equal(New PointLatLng(39.93, 116.33), Car(f).Position)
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
            Assert.True(Client.WaitFor(Function() f.ButtonReport.Enabled AndAlso f.ReportFile IsNot Nothing))
            Dim text As String = File.ReadAllText(f.ReportFile, System.Text.Encoding.Default)
            Assert.Contains("A100 轨迹报表", text)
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
            Assert.Equal("4", CStr(f.DataGridViewTrack.Rows(3).HeaderCell.Value))
            f.ToolStripButtonExport.PerformClick()
            Dim lines = File.ReadAllLines(f.ReportFile, System.Text.Encoding.Default)
            Assert.Equal(4, lines.Count(Function(l) l.Contains("A100")))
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
            Dim sent = main.sendCmdSyn.Single(Function(s) s.StartsWith("naviroute,7,T100,A100,"))
            ' The gateway reads the route from field 3 on (MMLine.FromStrForTrans).
            Dim route As New WindowsControlLibrary.Mapx.MMLine
            Assert.True(route.FromStrForTrans(sent.TrimEnd(";"c).Split(","c), 3))
            Assert.Equal(4, route.pts.Length)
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
            Assert.Equal("G1", CStr(f.ComboBoxGroup.SelectedItem))
            f.ComboBoxVehicleList.SelectedItem = v
            Assert.Same(v, f.ComboBoxVehicleList.SelectedItem)
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
