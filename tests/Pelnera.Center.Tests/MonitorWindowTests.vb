''' <summary>
''' The monitor window's filters, grids and the menus that act on it, as a user runs them, logged in against the
''' service center stand-in: the group filter, the grid's 所在地, 离线统计, 监控, 实时视频 and 状态列表.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class MonitorWindowTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun
    Private ReadOnly gis As Pelnera.FrmGisClientNew

    Public Sub New(run As PelneraRun)
        Me.run = run
        run.EnsureLoggedIn()
        gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
    End Sub

    Private Shared Function Items(box As ComboBox) As List(Of String)
        Return box.Items.Cast(Of Object).Select(Function(i) CStr(i)).OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
    End Function

    ''' <summary>What a user's pick in a list or click on a control raises there.</summary>
    Private Shared Sub Raise(control As Control, handler As String, e As EventArgs)
        control.GetType().GetMethod(handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(control, {e})
    End Sub

    ''' <summary>Clicks the label before the vehicle box until the box lists plates (each click shows the next kind).</summary>
    Private Sub ListVehiclesByPlate()
        run.OnUi(Sub()
                     Do While gis.LabelVehicle.Text <> "车牌号"
                         Raise(gis.LabelVehicle, "OnClick", EventArgs.Empty)
                     Loop
                 End Sub)
    End Sub

    <Fact>
    Public Sub A1_TheGroupFilterListsTheUsersGroupsAndAChosenOneNarrowsTheVehiclesToIt()
        Assert.Equal({"第一车队", "第二车队"}, run.OnUi(Function() Items(gis.ComboBoxGroup)))
        ListVehiclesByPlate()
        Dim visibleRows = Function() gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells("colVehicleName").Value)).ToList()
        run.OnUi(Sub()
                     gis.ComboBoxGroup.SelectedItem = "第二车队"
                     Raise(gis.ComboBoxGroup, "OnSelectionChangeCommitted", EventArgs.Empty)
                 End Sub)
        Assert.Equal({"京A00003"}, run.OnUi(Function() Items(gis.ComboBoxVehicleList)))
        Assert.Equal({"京A00003"}, run.OnUi(visibleRows))
        ' No group chosen shows every vehicle again.
        run.OnUi(Sub()
                     gis.ComboBoxGroup.SelectedIndex = -1
                     Raise(gis.ComboBoxGroup, "OnSelectionChangeCommitted", EventArgs.Empty)
                 End Sub)
        Assert.Equal(3, run.OnUi(visibleRows).Count)
        ' The label's cycle comes round to the plates again, with all vehicles.
        run.OnUi(Sub() Raise(gis.LabelVehicle, "OnClick", EventArgs.Empty))
        ListVehiclesByPlate()
        Assert.Equal({"京A00001", "京A00002", "京A00003"}, run.OnUi(Function() Items(gis.ComboBoxVehicleList)))
    End Sub

    <Fact>
    Public Sub A2_TheGridsPlaceColumnDoesNotShowThePlate()
        Dim rows = Function() gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).ToList()
        ' Every row has had a position from now on (the stand-in replays them with the time they are sent).
        Dim since As Date = Now.AddSeconds(-2)
        Assert.True(run.WaitUntil(Function() rows().Count = 3 AndAlso rows().All(Function(r) CDate(r.Cells("colDate").Value) >= since)))
        Assert.Empty(run.OnUi(Function() rows().Where(Function(r) CStr(r.Cells("ColAreaName").Value) = CStr(r.Cells("colVehicleName").Value)).
                                          Select(Function(r) CStr(r.Cells("colVehicleName").Value)).ToList()))
    End Sub

    <Fact>
    Public Sub A3_TheOfflineReportListsTheVehiclesSilentInThePeriodInItsOwnGrid()
        Dim offlineNotices = run.OnUi(Function() gis.DataGridViewOffline.Rows.Count)
        run.OnUi(Sub()
                     gis.TabControlBottom.SelectedTab = gis.ClassMyTabPageOfflineReport
                     gis.UserControlDateTimePickerOfflineReport.StartTime = #2024-06-02 00:00:00#
                     gis.UserControlDateTimePickerOfflineReport.EndTime = #2024-06-02 23:59:00#
                     gis.ButtonOfflineReport.PerformClick()
                 End Sub)
        ' The stand-in holds no position of that day: each vehicle is offline since its last stored one, 08:23 the day before.
        Dim rows = Function() gis.DataGridViewOfflineReport.Rows.Cast(Of DataGridViewRow).
                       Select(Function(r) CStr(r.Cells("ColumnOfflineReportVno").Value) & " " & CDate(r.Cells("ColumnOfflineReportDate").Value).ToString("yyyy-MM-dd HH:mm")).
                       OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
        Assert.True(run.WaitUntil(Function() rows().SequenceEqual({"京A00001 2024-06-01 08:23", "京A00002 2024-06-01 08:23", "京A00003 2024-06-01 08:23"})), String.Join("|", run.OnUi(rows)))
        Assert.Equal(offlineNotices, run.OnUi(Function() gis.DataGridViewOffline.Rows.Count))
    End Sub

    <Fact>
    Public Sub A4_MonitorBringsTheMonitorWindowBackInFrontOfAnotherDocument()
        ' The document shown in the documents' pane.
        Dim front = Function() gis.Pane.ActiveContent
        run.ClickMenu(Function(m) m.ToolStripMenuItemTrAck)
        ' Opened before, it is brought in front as its tab would be.
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FrmTrack.Pane IsNot Nothing))
        run.OnUi(Sub() Pelnera.My.Forms.FrmTrack.Activate())
        Assert.True(run.WaitUntil(Function() TypeOf front() Is Pelnera.FrmTrack), "track playback is not in front")
        run.ClickMenu(Function(m) m.ToolStripMenuItemMonitor)
        Assert.True(run.WaitUntil(Function() front() Is gis), "the monitor window is not in front")
    End Sub

    <Fact>
    Public Sub A5_LiveVideoOpensTheVideoPageOfTheVehicleChosenInTheGrid()
        ' A right click on 京A00003's row makes it the vehicle of the grid's menu.
        run.OnUi(Sub()
                     Dim row = gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colVehicleName").Value) = "京A00003")
                     Raise(gis.DataGridViewDisp, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(0, row.Index, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                     gis.ToolStripMenuItem3GMonitor.PerformClick()
                 End Sub)
        Dim view = run.WaitForm(Of Pelnera.Form3GView)()
        ' Mono's WebBrowser has no engine to show it: the address it is given is checked. vehicles.txt gives 京A00003 the 邮政编码 100000.
        Dim address = run.OnUi(Function() CStr(GetType(Pelnera.Form3GView).GetField("naviStr", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(view)))
        Assert.Equal(run.OnUi(Function() Pelnera.My.Settings.app3GCall) & "100000", address)
        run.OnUi(Sub() view.Close())
    End Sub

    <Fact>
    Public Sub A6_TheStatusListSortsTheVehiclesByStateAndFollowsTheGrid()
        run.ClickMenu(Function(m) m.ToolStripMenuItem2)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormVehicleStatus.IsHandleCreated), "状态列表 did not open")
        Dim status = run.OnUi(Function() Pelnera.My.Forms.FormVehicleStatus)
        ' Each vehicle under the group its row's state and speed put it in, one list for the tree and one from the grid.
        Dim inTree = Function() String.Join("|", status.TreeViewVSList.Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).
                                                SelectMany(Function(n) n.Nodes.Cast(Of TreeNode).Select(Function(v) v.Text & "/" & n.Name)).OrderBy(Function(t) t, StringComparer.Ordinal))
        Dim inGrid = Function() String.Join("|", gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).
                                                Select(Function(r) CStr(r.Cells("colVehicleName").Value) & "/" & If(CStr(r.Cells("colIsOnline").Value) <> "在线", "bfkeyon", If(CInt(r.Cells("colVehicleSpeed").Value) > 0, "run", "stop"))).
                                                OrderBy(Function(t) t, StringComparer.Ordinal))
        Dim first = run.OnUi(inTree)
        Assert.True(run.OnUi(Function() inTree() = inGrid()), first & " " & run.OnUi(inGrid))
        ' The stand-in's replay stops and starts the vehicles: the list follows.
        Assert.True(run.WaitUntil(Function() inTree() <> first AndAlso inTree() = inGrid(), 60), first & " " & run.OnUi(inTree))
        run.OnUi(Sub() status.Close())
    End Sub

    ''' <summary>Empty where the map's centre is on the vehicle's marker (to about 1 m; the provider's correction moves a position some 500 m), else both.</summary>
    Private Function CentredOnMarker(vno As String) As String
        Dim car = gis.GMapMain.Overlays.SelectMany(Function(o) o.Markers).First(Function(m) CStr(m.Tag) = vno).Position
        Dim centre = gis.GMapMain.Position
        If Math.Abs(centre.Lat - car.Lat) < 0.00001 AndAlso Math.Abs(centre.Lng - car.Lng) < 0.00001 Then Return String.Empty
        Return String.Format("centre {0}, marker {1}", centre, car)
    End Function

    <Fact>
    Public Sub A7_AClickOnAVehiclesRowCentresTheMapOnItsMarker()
        Assert.True(run.WaitUntil(Function() gis.GMapMain.Overlays.SelectMany(Function(o) o.Markers).Any(Function(m) CStr(m.Tag) = "京A00002")), "no marker of 京A00002")
        ' The click and the look at the map in one go: the next replayed position moves the marker.
        Assert.Equal(String.Empty, run.OnUi(Function()
                                                 gis.GMapMain.Position = New GMap.NET.PointLatLng(39.5, 116.0)
                                                 Dim row = gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colVehicleName").Value) = "京A00002")
                                                 Raise(gis.DataGridViewDisp, "OnCellClick", New DataGridViewCellEventArgs(1, row.Index))
                                                 Return CentredOnMarker("京A00002")
                                             End Function))
    End Sub

    <Fact>
    Public Sub A8_TheAlertBoxsCurrentPositionCentresTheMapOnTheVehiclesMarker()
        Assert.True(run.WaitUntil(Function() gis.GMapMain.Overlays.SelectMany(Function(o) o.Markers).Any(Function(m) CStr(m.Tag) = "京A00001")), "no marker of 京A00001")
        Dim box = run.OnUi(Function()
                               Dim tid = CStr(gis.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colVehicleName").Value) = "京A00001").Cells("ColumnTerminalID").Value)
                               Dim b As New Pelnera.FormAlertBox("京A00001", tid)
                               b.Show(run.Main)
                               Return b
                           End Function)
        Assert.Equal(String.Empty, run.OnUi(Function()
                                                 gis.GMapMain.Position = New GMap.NET.PointLatLng(39.5, 116.0)
                                                 box.YnButtonCurrentPos.PerformClick()
                                                 Return CentredOnMarker("京A00001")
                                             End Function))
        Assert.True(run.OnUi(Function() gis.GMapMain.Zoom) >= 15)
        run.OnUi(Sub() box.Close())
    End Sub
End Class
