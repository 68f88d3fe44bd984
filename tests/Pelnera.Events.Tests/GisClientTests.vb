Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary

''' <summary>
''' FrmGisClientNew, the monitor window: its map menus and tools, the downloads and searches it asks
''' the service center for, its exports, and the commands of its vehicle menu.
''' </summary>
Public Class GisClientTests

    ''' <summary>
    ''' Logs in through Client.LoggedIn, then builds a fresh monitor window, not the default
    ''' instance, whose vehicle list holds the single vehicle T100, keyed by terminal ID as
    ''' FrmMain's list is. Showing it creates the handles the map and buttons need. The caller owns
    ''' the window and disposes it.
    ''' </summary>
    Private Shared Function Open() As Pelnera.FrmGisClientNew
        Client.LoggedIn()
        Dim f As New Pelnera.FrmGisClientNew
        Dim vl As Hashtable = Hashtable.Synchronized(New Hashtable)
        Dim v = Client.Vehicle()
        vl.Add(v.TerminalID, v)
        f.VehicleList = vl
        f.Show()
        Return f
    End Function

    ''' <summary>Brings the tab page holding a control to the front, as the user does before clicking it.</summary>
    Friend Shared Sub ShowPageOf(ByVal c As Control)
        ' Walks from the control up through every ancestor and selects each TabPage sitting in a
        ' TabControl, so nested tabs are all brought forward. Button.PerformClick does nothing
        ' unless the button is visible and can be selected, so a button on a hidden page would
        ' never fire.
        Dim p As Control = c
        Do While p IsNot Nothing
            If TypeOf p Is TabPage AndAlso TypeOf p.Parent Is TabControl Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        Loop
    End Sub

    <Fact>
    Public Sub TheMapToolsZoomAndMeasureAtTheClickedPlacesThePanToolDragsWithTheLeftButtonAndTheArrowGivesItBack()
        Dim f = Open()
        Try
            ' OnMouseClick is protected, so reflection raises a left click at (x, 40) on the map,
            ' as a user's click would reach the active map tool.
            Dim clickAt = Sub(x As Integer) GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                                     Invoke(f.GMapMain, {New MouseEventArgs(MouseButtons.Left, 1, x, 40, 0)})
            Dim clickMap = Sub() clickAt(30)
            f.GMapMain.Zoom = 10
            ' The spot under the click is taken at zoom 10, before the zoom tool acts. The zoom-in
            ' click must then raise the zoom to 11 and centre the map exactly on that spot.
            Dim place = f.GMapMain.FromLocalToLatLng(30, 40)
            f.ToolStripButtonZoomIn.PerformClick()
            clickMap()
            Assert.Equal(11.0, f.GMapMain.Zoom)
            Assert.Equal(place, f.GMapMain.Position)
            f.ToolStripButtonZoomOut.PerformClick()
            clickMap()
            Assert.Equal(10.0, f.GMapMain.Zoom)
            ' The distance tool measures the line through the clicked places: 100 pixels at zoom 10 are some 15 km.
            f.ToolStripButtonDistance.PerformClick()
            clickMap()
            ' The second distance click is 100 pixels right of the first on the same row, so the
            ' measured line is 100 pixels long at zoom 10.
            clickAt(130)
            ' Substring(3) drops the label's three-character prefix, and Val reads the leading
            ' number. The 10 to 20 range allows for how much a pixel covers at the map's latitude.
            Assert.InRange(Val(f.ToolStripStatusLabelDistance.Text.Substring(3)), 10, 20)

            f.ToolStripMenuItemPan.PerformClick()
            ' The pan tool lets the left button drag the map, and the arrow tool hands dragging
            ' back to the right button.
            Assert.Equal(MouseButtons.Left, f.GMapMain.DragButton)
            f.ToolStripMenuItemArrow.PerformClick()
            Assert.Equal(MouseButtons.Right, f.GMapMain.DragButton)
        Finally
            ' Disposed in Finally, so a failed assertion leaves no window behind for the next
            ' test.
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheWholeMapMenuShowsAllOfChina()
        Dim f = Open()
        Try
            f.GMapMain.Zoom = 15
            ' The whole-map menu sets zoom 4 whatever the zoom was before, here 15.
            f.ToolStripMenuItemEntireMap.PerformClick()
            Assert.Equal(4.0, f.GMapMain.Zoom)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheMessageDownloadAsksTheCenterForTheCheckedVehiclesInThePeriod()
        Dim main = Client.LoggedIn()
        Dim f = Open()
        Try
            ShowPageOf(f.ButtonMsgDownload)
            f.ButtonMsgDownload.PerformClick()
            ' The download button shows the default FrmPosition instance. The test reads the
            ' command type and period that the button copied into it.
            Dim chooser As Pelnera.FrmPosition = Pelnera.My.Forms.FrmPosition
            Assert.True(chooser.Visible)
            Assert.Equal(EnumCommCmd.CmdMsgs, chooser.CmdType)
            Assert.Equal(f.UserControlDateTimePickerMsg.StartTime, chooser.StartTime)
            Dim request = chooser.GetRequestStr(Client.Vehicle())
            ' The request starts with 100, the vehicle number set in Client.Vehicle, followed by
            ' the start and end times.
            Assert.Equal("100," & chooser.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & chooser.EndTime.ToString("yyyy-MM-dd HH:mm:ss"), request)
            ' Disposing the default instance makes My.Forms build a new one on next use, so no
            ' state carries into later tests.
            chooser.Dispose()
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheOperationLogDownloadSendsItsPeriod()
        Dim main = Client.LoggedIn()
        Dim f = Open()
        Try
            ShowPageOf(f.ButtonOprLogDownLoad)
            f.ButtonOprLogDownLoad.PerformClick()
            Dim p = f.UserControlDateTimePickerCmdOpr
            ' Open's own LoggedIn call clears the same FrmMain queue again, so the queue holds
            ' only what this click sent: the command, center 7, then the period.
            Assert.Contains("cmdoprlognew,7," & p.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & p.EndTime.ToString("yyyy-MM-dd HH:mm:ss") & ";", main.sendCmdSyn)
        Finally
            f.Dispose()
        End Try
    End Sub


    <Fact>
    Public Sub TheSingleMonitorOfAVehicleFollowsItsPositions()
        Dim f = Open()
        Try
            Dim r = f.DataGridViewDisp.Rows.Add()
            f.DataGridViewDisp.Rows(r).Cells("colVehicleName").Value = "A100"
            Dim cellMouseDown = GetType(Pelnera.FrmGisClientNew).GetMethod("DataGridViewDisp_CellMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The private grid handler is invoked with a right-button press on the new row. This
            ' picks the vehicle that the row's context menu then acts on.
            cellMouseDown.Invoke(f, {f.DataGridViewDisp, New DataGridViewCellMouseEventArgs(0, r, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))})
            f.单窗口监控ToolStripMenuItem.PerformClick()
            ' Single fails unless exactly one single-monitor window is tagged with the vehicle
            ' name.
            Dim monitor = Application.OpenForms.OfType(Of Pelnera.FormSingleMonitor).Single(Function(s) CStr(s.Tag) = "A100")
            ' A position record for terminal T100, with longitude 116.4 before latitude 39.9, as
            ' the range checks below confirm. It is handed to the window as the receiving thread
            ' would hand it.
            f.DoRecStrByThread({"17", "T100", "2026-12-15 08:00:10", "116.4", "39.9", "30", "90", "1"})
            ' WaitFor pumps messages because the marker is placed through the window's own
            ' processing, not inside this call.
            Assert.True(Client.WaitFor(Function() monitor.GMapControlMain1.Overlays.SelectMany(Function(o) o.Markers).Any()))
            Dim car = monitor.GMapControlMain1.Overlays.SelectMany(Function(o) o.Markers).First().Position
            Assert.InRange(car.Lat, 39.89, 39.91)
            Assert.InRange(monitor.GMapControlMain1.Position.Lng, 116.39, 116.42)
            monitor.Close()
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub APositionOfAVehicleWithNoRowInTheGridYetGivesItOneRow()
        Dim f = Open()
        Try
            f.DoRecStrByThread({"17", "T100", "2026-12-15 08:00:10", "116.4", "39.9", "30", "90", "1"})
            ' A second record for the same terminal, with the speed field changed from 30 to 40.
            ' The grid must keep one row and show the latest speed.
            f.DoRecStrByThread({"17", "T100", "2026-12-15 08:00:20", "116.4", "39.9", "40", "90", "1"})
            Assert.Equal({"A100 40"}, f.DataGridViewDisp.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("colVehicleName").Value & " " & r.Cells("colVehicleSpeed").Value))
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheExtendedDisplayShowsTheLoadOnStateDurationsUnderTheLoadOnHeader()
        Dim f = Open()
        Try
            Dim sm As New ClassSendMsg With {.LastAccStateTime = 60, .CurAccStateTime = 120, .LastLoadOnTime = 3600, .CurLoadOnTime = 7200}
            Dim s = f.GetExtendDisplay(sm, True, Client.Vehicle())
            ' The load-on times 3600 and 7200 seconds must appear formatted as 01:00:00 and
            ' 02:00:00.
            Assert.Contains("01:00:00秒", s)
            Assert.Contains("02:00:00秒", s)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheCenterInfoSendsACommaOrSemicolonTypedInAFieldInsideThatField()
        Dim main = Client.LoggedIn()
        Dim f As New Pelnera.FrmCenterInfo
        f.Show()
        ' The address field holds an ASCII comma and semicolon, which would otherwise end that
        ' field early on the center's side.
        f.ViewCenterInfo({"cmdviewcenterinfo", "示范监控中心", "示范路1号,2号楼;东门", "010-00000000", "010-00000001", "010-00000002", "张三", "13800000000", "center@example.com"})
        f.ButtonOk.PerformClick()
        ' The center reads the fields after the command and center number, one per comma, up to the ";".
        Dim fields = main.sendCmdSyn.Single(Function(c) c.StartsWith("cmdupdatecenterinfo,")).Split(";"c)(0).Split(","c)
        ' Both separators come back as their full-width forms, so the split yields exactly the
        ' eight fields. Skip(2) passes over the command and the center number.
        Assert.Equal({"示范监控中心", "示范路1号，2号楼；东门", "010-00000000", "010-00000001", "010-00000002", "张三", "13800000000", "center@example.com"}, fields.Skip(2))
    End Sub

    <Fact>
    Public Sub TheManualSearchCentresTheMapOnThePositionAndMarksIt()
        Dim f = Open()
        Try
            f.TextBoxLng.Text = "116.5"
            f.TextBoxLat.Text = "39.5"
            ShowPageOf(f.ButtonManualSearch)
            f.ButtonManualSearch.PerformClick()
            Assert.Equal(New PointLatLng(39.5, 116.5), f.GMapMain.Position)
            ' Besides centring the map, the search must leave a marker at exactly the typed
            ' position.
            Assert.Contains(f.GMapMain.Overlays.SelectMany(Function(o) o.Markers), Function(m) m.Position = New PointLatLng(39.5, 116.5))
        Finally
            f.Dispose()
        End Try
    End Sub


    <Fact>
    Public Sub TheOfflineAndAlertDownloadsOpenTheChooserWithTheirCommandPeriodAndBatchFlag()
        Client.LoggedIn()
        Dim f = Open()
        Try
            ShowPageOf(f.ButtonDownLoad)
            ' With the batch box ticked, the offline request gains a trailing ",1" after its end
            ' time.
            f.CheckBoxOfflineBatched.Checked = True
            f.ButtonDownLoad.PerformClick()
            Dim chooser As Pelnera.FrmPosition = Pelnera.My.Forms.FrmPosition
            Assert.Equal(EnumCommCmd.CmdOfflineDownload, chooser.CmdType)
            Assert.Equal(f.UserControlDateTimePickerOffLine.EndTime, chooser.EndTime)
            Assert.EndsWith("," & chooser.EndTime.ToString("yyyy-MM-dd HH:mm:ss") & ",1", chooser.GetRequestStr(Client.Vehicle()))
            ShowPageOf(f.ButtonAlertMsgDownload)
            ' The same default chooser is reused. The alert button changes its command type and
            ' period, and its request ends at the end time with no flag.
            f.ButtonAlertMsgDownload.PerformClick()
            Assert.Equal(EnumCommCmd.CmdNormalAlertmsg, chooser.CmdType)
            Assert.Equal(f.UserControlDateTimePickerAlertMsg.StartTime, chooser.StartTime)
            Assert.EndsWith("," & chooser.EndTime.ToString("yyyy-MM-dd HH:mm:ss"), chooser.GetRequestStr(Client.Vehicle()))
            chooser.Dispose()
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheOfflineReportAsksTheCenterForItsPeriod()
        Dim main = Client.LoggedIn()
        Dim f = Open()
        Try
            ShowPageOf(f.ButtonOfflineReport)
            f.ButtonOfflineReport.PerformClick()
            Dim p = f.UserControlDateTimePickerOfflineReport
            ' The offline report is queued as cmdofflinebatch, then center 7 and the report page's
            ' period.
            Assert.Contains("cmdofflinebatch,7," & p.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & p.EndTime.ToString("yyyy-MM-dd HH:mm:ss") & ";", main.sendCmdSyn)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheCommonMenuSavesTheListItWasOpenedOnAsText()
        Dim f = Open()
        Try
            ShowPageOf(f.DataGridViewCmdLogList)
            ' The row is written through the window's own path, so WaitFor pumps messages until it
            ' shows in the grid.
            f.CmdLogWrite("保存测试一行")
            Assert.True(Client.WaitFor(Function() f.DataGridViewCmdLogList.Rows.Cast(Of DataGridViewRow).Any(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) CStr(c.Value) = "保存测试一行"))))
            ' The menu key on the list (WM_CONTEXTMENU) opens the common menu on it.
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' An lParam of -1 marks WM_CONTEXTMENU as raised from the keyboard, not at a mouse
            ' point.
            wndProc.Invoke(f.DataGridViewCmdLogList, {Message.Create(f.DataGridViewCmdLogList.Handle, &H7B, f.DataGridViewCmdLogList.Handle, New IntPtr(-1))})
            ' The save goes to the base directory under the grid's name plus today's yyyyMMdd.
            ' Deleting the file first ensures the assertion reads only this save.
            Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataGridViewCmdLogList" & Now.ToString("yyyyMMdd") & ".txt")
            IO.File.Delete(file)
            f.保存为文本ToolStripMenuItem.PerformClick()
            f.ContextMenuStripCommon.Close()
            ' The file is read in the system's default ANSI code page, so the text must match when
            ' decoded that way.
            Assert.Contains("保存测试一行", IO.File.ReadAllText(file, System.Text.Encoding.Default))
        Finally
            f.Dispose()
        End Try
    End Sub

End Class
