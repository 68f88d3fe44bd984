Imports WindowsControlLibrary
''' <summary>
''' The jobs of Pelnera against the service center stand-in, run from the program's start as a user
''' runs them: one program, logged in by the first test, used by the next ones in their order.
''' </summary>
<TestCaseOrderer("Pelnera.Center.Tests.ByNameOrderer", "Pelnera.Center.Tests")>
Public Class CenterJobTests
    Implements IClassFixture(Of PelneraRun)
    Private ReadOnly run As PelneraRun

    Public Sub New(run As PelneraRun)
        Me.run = run
    End Sub

    Private Function LogonStatus() As String
        Return run.OnUi(Function() Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text)
    End Function

    <Fact>
    Public Sub A1_AWrongPasswordIsRefusedAndTheRightOneOpensTheMainWindow()
        run.LogIn("admin", "wrong")
        Assert.True(run.WaitUntil(Function() LogonStatusOnUi().Contains("请检查用户名或密码")), LogonStatus())
        Assert.False(run.OnUi(Function() run.Main.isHasLogin))

        run.LogIn("admin", "admin123")
        Assert.True(run.WaitUntil(Function() run.Main.loginOk, 60), "not logged in: " & LogonStatus())
        Assert.True(run.OnUi(Function() run.Main.Visible AndAlso Pelnera.My.Forms.FrmGisClientNew.Visible))
        Assert.Equal("admin", run.OnUi(Function() run.Main.UserInfo.UserName))
    End Sub

    Private Shared Function LogonStatusOnUi() As String
        Return Pelnera.My.Forms.UserLogonDialog.LabelStatus.Text
    End Function

    ''' <summary>The values of one column of a grid, row by row.</summary>
    Private Shared Function GridColumn(grid As DataGridView, column As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(column).FormattedValue)).ToList()
    End Function

    <Fact>
    Public Sub B1_TheVehiclesFillTheTreeAndGridAndPositionsAndAlertsArriveInThem()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        ' admin's center (CenterSN 1) holds three vehicles in two groups.
        Assert.True(run.WaitUntil(Function() run.Main.vehiclelist.Count = 3), "vehicles: " & run.OnUi(Function() run.Main.vehiclelist.Count))
        Dim numbers = run.OnUi(Function() run.Main.vehiclelist.Values.Cast(Of ClassVehicleInfo).Select(Function(v) v.VehicleNO).OrderBy(Function(n) n).ToList())
        Assert.Equal({"京A00001", "京A00002", "京A00003"}, numbers)
        Dim treeText = Function() String.Join("|", AllNodes(Pelnera.My.Forms.FormVehicleTree.TreeViewVehicle.Nodes).Select(Function(n) n.Text))
        Assert.True(run.WaitUntil(Function() treeText().Contains("京A00003")), run.OnUi(treeText))
        Assert.Contains("第一车队", run.OnUi(treeText))
        Assert.Contains("第二车队", run.OnUi(treeText))

        ' The stand-in replays each vehicle's stored positions, one a second: every vehicle gets its row in the monitor grid.
        Assert.True(run.WaitUntil(Function() numbers.All(Function(n) GridColumn(gis.DataGridViewDisp, "colVehicleName").Contains(n))),
                    "grid: " & run.OnUi(Function() String.Join("|", GridColumn(gis.DataGridViewDisp, "colVehicleName")) & " log: " & String.Join("|", gis.DataGridViewSystemLog.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue)))) & " " & run.Main.loginOk))
        ' The plate of vehicles.txt shows in the grid with its Chinese character (the link's text is in the locale's encoding).
        Assert.Contains("京A00001", run.OnUi(Function() GridColumn(gis.DataGridViewDisp, "colVehicleName")))
        Dim firstLng = run.OnUi(Function() GridColumn(gis.DataGridViewDisp, "colLongtitude"))
        Assert.True(run.WaitUntil(Function() Not GridColumn(gis.DataGridViewDisp, "colLongtitude").SequenceEqual(firstLng)), "no vehicle moved")
        ' 京A00001's fourth stored position raises an overspeed alert.
        Assert.True(run.WaitUntil(Function() gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Any(Function(r) CStr(r.Cells(0).Value) = "京A00001" AndAlso CStr(r.Cells(1).Value).Contains("超速")), 30),
                    "alerts: " & run.OnUi(Function() String.Join("|", gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(1).Value))))
        ' The three vehicles' sixteenth stored positions raise their alerts in one replay cycle: each is listed.
        Dim cycleAlerts = {("京A00001", 116.383), ("京A00002", 116.306), ("京A00003", 116.446)}
        Dim listed = Function() gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Select(Function(r) (CStr(r.Cells(0).Value), CDbl(r.Cells(3).Value))).ToList()
        Assert.True(run.WaitUntil(Function() cycleAlerts.All(Function(a) listed().Any(Function(r) r.Item1 = a.Item1 AndAlso Math.Abs(r.Item2 - a.Item2) < 0.001)), 30),
                    "alerts: " & String.Join("|", run.OnUi(listed)))
        ' The docked tree and lists are not hidden under the auto-hide strip (it lies behind every docked window).
        Assert.True(run.OnUi(Function() run.Main.DockPanelMain.Controls.OfType(Of WeifenLuo.WinFormsUI.Docking.AutoHideStripBase)().
                                 All(Function(strip) run.Main.DockPanelMain.Controls.GetChildIndex(strip) = run.Main.DockPanelMain.Controls.Count - 1)))
        ' Each column stands once in the grid (a column held twice leaves its cells unpainted under Mono).
        Assert.Equal(18, run.OnUi(Function() gis.DataGridViewDisp.Columns.Count))
        Assert.True(run.OnUi(Function() gis.DataGridViewDisp.Visible AndAlso gis.DataGridViewDisp.Height > 40 AndAlso
                                       gis.DataGridViewDisp.RectangleToScreen(gis.DataGridViewDisp.ClientRectangle).IntersectsWith(gis.RectangleToScreen(gis.ClientRectangle))),
                    "the monitor grid is out of sight")
    End Sub

    <Fact>
    Public Sub B2_AnAlertsHandlingDialogStaysOpenWhenItsOkFindsAFieldEmpty()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        Assert.True(run.WaitUntil(Function() gis.DataGridViewAlertMsg.Rows.Count > 0), "no alert listed")
        ' The 处理 button of the first alert opens its handling dialog.
        gis.BeginInvoke(Sub() GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                            Invoke(gis.DataGridViewAlertMsg, {New DataGridViewCellEventArgs(gis.DataGridViewAlertMsg.Columns("ColumnAlertBatch").Index, 0)}))
        Dim dialog = run.WaitForm(Of Pelnera.DialogBatchOffline)()
        Try
            ' The dialog names the alert's vehicle and time.
            Dim alert = run.OnUi(Function() gis.DataGridViewAlertMsg.Rows(0).Cells("ColumnVehicleNOAlert").Value & "于" & CDate(gis.DataGridViewAlertMsg.Rows(0).Cells("ColumnAlertTime").Value))
            Assert.StartsWith(alert, run.OnUi(Function() dialog.LabelDisplayDetails.Text))
            ' 确定 with no cause chosen: the message box asks for it and the dialog stays, its input kept.
            run.OnUi(Sub()
                         dialog.TextBoxBatchDetails.Text = "已电话联系司机"
                         dialog.OK_Button.PerformClick()
                     End Sub)
            Threading.Thread.Sleep(1000)
            Assert.True(run.OnUi(Function() dialog.Visible AndAlso dialog.TextBoxBatchDetails.Text = "已电话联系司机"), "the dialog closed")
        Finally
            run.OnUi(Sub() If dialog.Visible Then dialog.Cancel_Button.PerformClick())
        End Try
    End Sub

    <Fact>
    Public Sub C7_VehicleRegistrationListsTheCentersVehicles()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.车辆注册ToolStripMenuItem)
        Dim form = run.WaitForm(Of Pelnera.FormRegVehicleInfo)()
        Dim plates = Function() form.DataGridViewList.Rows.Cast(Of DataGridViewRow).
                         SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue))).ToList()
        Assert.True(run.WaitUntil(Function() {"京A00001", "京A00002", "京A00003"}.All(Function(p) plates().Contains(p))), String.Join("|", run.OnUi(plates)))
        ' A change of 京A00001's memo, from the form's fields, keeps its terminal id.
        ' (The center's list, asked again as the window opens, may be coming in: the vehicle is missing meanwhile.)
        Dim registered = Function() CType(run.Main.vehicleRegInfolist(1), ClassVehicleInfo)
        Assert.True(run.WaitUntil(Function()
                                      form.GetDataGridViewRowByVehicleNo("京A00001").Selected = True
                                      Return form.txtVehicleNO.Text = "京A00001"
                                  End Function), "京A00001 is not shown")
        run.OnUi(Sub()
                     form.TextBoxMemo.Text = "C7"
                     form.btnModify.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() registered() IsNot Nothing AndAlso registered().MemoInfo = "C7"), run.OnUi(Function() registered()?.MemoInfo))
        Assert.Equal("13800000001", run.OnUi(Function() registered().TId))
        run.WaitUntil(Function() form.btnModify.CanSelect)
        form.BeginInvoke(Sub() form.Close())
        run.WaitUntil(Function() Not form.Visible, 10)
    End Sub

    <Fact>
    Public Sub C9_VehicleRegistrationAddsAVehicleWithItsTerminalAfterARefusedOneAndDeletesIt()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemRegVehicle)
        Dim form = run.WaitForm(Of Pelnera.FrmRegVehicle)()
        Dim terminals = Function() GridColumn(form.DataGridViewList, "ColumnTerminalID")
        Assert.True(run.WaitUntil(Function() terminals().Count = 3), String.Join("|", run.OnUi(terminals)))
        ' A query password of three characters is refused: the form stays in add mode, its terminal id still to be typed.
        run.OnUi(Sub()
                     form.btnRegNew.PerformClick()
                     form.txtVehicleNO.Text = "京A00009"
                     form.txtSimNO.Text = "13800000009"
                     form.txtQueryPWD.Text = "123"
                     form.ComboBoxGroupName.Text = "第二车队"
                     form.btnRegNew.PerformClick()
                 End Sub)
        Assert.True(run.OnUi(Function() form.txtTerminalID.Enabled AndAlso form.btnRegNew.Text = "确定"), "the refused add left the add mode")
        run.OnUi(Sub()
                     form.txtTerminalID.Text = "13800000009"
                     form.txtQueryPWD.Text = "123456"
                     form.btnRegNew.PerformClick()
                 End Sub)
        Dim added = Function() CType(run.Main.vehiclelist("13800000009"), ClassVehicleInfo)
        Assert.True(run.WaitUntil(Function() added() IsNot Nothing AndAlso terminals().Contains("13800000009")), String.Join("|", run.OnUi(terminals)))
        Assert.Equal("第二车队", run.OnUi(Function() added().groupName))

        ' The window takes clicks again once the center's answer has been shown (its message box answered).
        Assert.True(run.WaitUntil(Function() form.btnDelete.CanSelect), "删除 is not to be clicked")
        form.BeginInvoke(Sub()
                             form.GetDataGridViewRowByVehicleNo("京A00009").Selected = True
                             form.btnDelete.PerformClick()
                         End Sub)
        Assert.True(run.WaitUntil(Function() Not run.Main.vehiclelist.ContainsKey("13800000009") AndAlso terminals().Count = 3), String.Join("|", run.OnUi(terminals)))
        run.WaitUntil(Function() form.btnDelete.CanSelect)
        form.BeginInvoke(Sub() form.Close())
        run.WaitUntil(Function() Not form.Visible, 10)
    End Sub

    <Fact>
    Public Sub C8_TheDistanceReportGetsEachVehiclesTotals()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemDistanceReport)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormReport.DockPanel IsNot Nothing), "FormReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormReport)
        run.OnUi(Sub() report.Activate())
        Assert.True(run.WaitUntil(Function() report.Visible AndAlso report.ButtonDownLoad.CanSelect), "the report page is not in front")
        run.OnUi(Sub()
                     report.UserControlDateTimePickerReport.StartTime = #2024-06-01 08:00:00#
                     report.UserControlDateTimePickerReport.EndTime = #2024-06-01 08:10:00#
                     report.ButtonDownLoad.PerformClick()
                 End Sub)
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        run.OnUi(Sub()
                     For Each n In AllNodes(chooser.TreeViewVehicleList.Nodes)
                         n.Checked = n.Text.Contains("京A00001")
                     Next
                     chooser.ButtonDownLoad.PerformClick()
                 End Sub)
        ' 京A00001 stood at 08:00 and drove on to 08:10 that day: nine minutes, a few kilometres.
        Dim row = Function() report.DataGridViewTotal.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CStr(r.Cells("ColumnVnoTotal").Value) = "京A00001")
        Assert.True(run.WaitUntil(Function() row() IsNot Nothing), "no report row")
        Dim distance As Double = run.OnUi(Function() CDbl(row().Cells(2).Value))
        Dim hours As Double = run.OnUi(Function() CDbl(row().Cells(3).Value))
        Assert.InRange(distance, 1.0, 10.0)
        Assert.InRange(hours, 0.14, 0.16)
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub A2_AfterTheCenterRestartsTheProgramReconnectsAndLogsInAgain()
        run.EnsureLoggedIn()
        Dim status = Function() Pelnera.My.Forms.FrmGisClientNew.ToolStripStatusLabelLinkStatus.Text
        run.Center.Stop()
        Assert.True(run.WaitUntil(Function() status() = Pelnera.My.Resources.strDisconnectServer, 150), "no disconnect seen: " & run.OnUi(status))
        run.Center.Start()
        Assert.True(run.WaitUntil(Function() status().StartsWith("登陆成功"), 150), "not logged in again: " & run.OnUi(status))
        Assert.True(run.WaitUntil(Function() run.Main.loginOk AndAlso run.Main.vehiclelist.Count = 3, 60))
    End Sub

    <Fact>
    Public Sub C1_TheMainMenusOpenTheirScreens()
        run.EnsureLoggedIn()
        Dim screens As New List(Of KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)) From {
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemTrAck, GetType(Pelnera.FrmTrack)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.参数查询ToolStripMenuItem, GetType(Pelnera.FrmVehicleCtrl)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.参数设置ToolStripMenuItem, GetType(Pelnera.FrmSystemConfig)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.车辆注册ToolStripMenuItem, GetType(Pelnera.FormRegVehicleInfo)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemRegVehicle, GetType(Pelnera.FrmRegVehicle)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemGroupManager, GetType(Pelnera.FrmGroupManager)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemChangePwd, GetType(Pelnera.FrmChangePwd)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemCenterInfo, GetType(Pelnera.FrmCenterInfo)),
            New KeyValuePair(Of Func(Of Pelnera.FrmMain, ToolStripMenuItem), Type)(Function(m) m.ToolStripMenuItemDistanceReport, GetType(Pelnera.FormReport))}
        Dim missing As New List(Of String)
        For Each screen In screens
            run.ClickMenu(screen.Key)
            Dim opened = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType() Is screen.Value AndAlso f.Visible)
            If Not run.WaitUntil(Function() opened() IsNot Nothing, 20) Then
                missing.Add(screen.Value.Name)
                Continue For
            End If
            Dim form = run.OnUi(opened)
            ' Docked screens stay open (they are the program's pages); the others close as their Cancel does.
            If TypeOf form Is WeifenLuo.WinFormsUI.Docking.DockContent AndAlso CType(form, WeifenLuo.WinFormsUI.Docking.DockContent).DockPanel IsNot Nothing Then Continue For
            form.BeginInvoke(Sub() form.Close())
            run.WaitUntil(Function() Not form.Visible, 10)
        Next
        Assert.Empty(missing)
    End Sub

    <Fact>
    Public Sub C2_CenterInfoShowsTheCentersAnswer()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemCenterInfo)
        Dim form = run.WaitForm(Of Pelnera.FrmCenterInfo)()
        Assert.True(run.WaitUntil(Function() form.txtCenterName.Text = "示范监控中心"), run.OnUi(Function() form.txtCenterName.Text))
        Assert.Equal("张三", run.OnUi(Function() form.txtLinkMan.Text))
        run.OnUi(Sub() form.Close())
    End Sub

    <Fact>
    Public Sub C3_APasswordChangeIsAnsweredByTheCenter()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemChangePwd)
        Dim form = run.WaitForm(Of Pelnera.FrmChangePwd)()
        form.BeginInvoke(Sub()
                             form.MaskedTextBoxNewPWD.Text = "admin456"
                             form.OK_Button.PerformClick()
                         End Sub)
        Assert.True(run.WaitUntil(Function() run.CommandLog().Any(Function(l) l.Contains("chanpwd:ok"))), String.Join("|", run.CommandLog()))
        Assert.Equal("admin456", run.OnUi(Function() run.Main.UserInfo.UserPwd))
    End Sub

    <Fact>
    Public Sub C4_TrackPlaybackGetsTheStoredPositionsOfThePeriod()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemTrAck)
        ' The playback page, once docked, stays among the pages; the menu brings it forward.
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FrmTrack.DockPanel IsNot Nothing), "FrmTrack did not open")
        Dim track = run.OnUi(Function() Pelnera.My.Forms.FrmTrack)
        run.OnUi(Sub() track.Activate())
        Assert.True(run.WaitUntil(Function() track.Visible AndAlso track.BtnTrackDownload.CanSelect), "the playback page is not in front")
        run.OnUi(Sub()
                     track.ComboBoxGroup.SelectedItem = track.ComboBoxGroup.Items.Cast(Of Object).First(Function(g) CStr(g) = "第一车队")
                     track.ComboBoxVehicleList.SelectedItem = track.ComboBoxVehicleList.Items.Cast(Of ClassVehicleInfo).First(Function(v) v.VehicleNO = "京A00001")
                     track.UserControlDateTimePickerTrack.StartTime = #2024-06-01 08:00:00#
                     track.UserControlDateTimePickerTrack.EndTime = #2024-06-01 08:10:00#
                     track.BtnTrackDownload.PerformClick()
                 End Sub)
        ' The stand-in holds eleven positions of 京A00001 from 08:00 to 08:10 that day; the one at a standstill (08:00)
        ' is left out, as the zero-speed box is not ticked.
        Assert.True(run.WaitUntil(Function() track.DataGridViewTrack.Rows.Count = 10 AndAlso track.btnTrackPlay.Enabled), "track rows: " & run.OnUi(Function() track.DataGridViewTrack.Rows.Count))
        ' The positions are valid fixes with ignition on; the places are asked on the address link, and the stand-in's place
        ' nearest to the first position (116.4168, 39.9126) is 王府井.
        Dim first = run.OnUi(Function() track.DataGridViewTrack.Rows(0))
        Assert.Equal(Pelnera.Functions.GetValideStr(CommonDll.EnumIsValideGps.有效), run.OnUi(Function() first.Cells("IsValide").Value))
        Assert.Equal(Pelnera.Functions.GetPowerOnStr(CommonDll.EnumIsPowerOn.点火), run.OnUi(Function() first.Cells("colIsValide").Value))
        Assert.True(run.WaitUntil(Function() track.DataGridViewTrack.Rows.Cast(Of DataGridViewRow).All(Function(r) Not String.IsNullOrEmpty(CStr(r.Cells("ColAreaName").Value)))),
                    run.OnUi(Function() String.Join("|", track.DataGridViewTrack.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("ColAreaName").Value)))))
        Assert.Equal("北京市东城区王府井", run.OnUi(Function() first.Cells("ColAreaName").Value))
    End Sub

    <Fact>
    Public Sub C5_AVehicleQueryIsAcknowledged()
        run.EnsureLoggedIn()
        ' The command window's page is chosen (its radio button), the vehicle ticked and 确定 pressed.
        Dim send = Sub(choose As Action(Of Pelnera.FrmVehicleCtrl))
                       run.ClickMenu(Function(m) m.参数查询ToolStripMenuItem)
                       Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
                       ' 确定 shows in the window as it opens: inside its panel and the window's client area.
                       Assert.True(run.OnUi(Function() ctrl.Panel1.ClientRectangle.Contains(ctrl.ButtonParaQuery.Bounds) AndAlso ctrl.ClientRectangle.Contains(ctrl.RectangleToClient(ctrl.ButtonParaQuery.RectangleToScreen(ctrl.ButtonParaQuery.ClientRectangle)))),
                                   run.OnUi(Function() ctrl.ButtonParaQuery.Bounds.ToString() & " in " & ctrl.Panel1.ClientSize.ToString() & ", window " & ctrl.ClientSize.ToString()))
                       run.OnUi(Sub()
                                    For Each n In AllNodes(ctrl.TreeViewVehicleControl.Nodes)
                                        n.Checked = n.Text.Contains("京A00002")
                                    Next
                                    choose(ctrl)
                                    ctrl.ButtonParaQuery.PerformClick()
                                End Sub)
                   End Sub
        send(Sub(ctrl) ctrl.CheckBoxGprs.Checked = True)
        Assert.True(run.WaitUntil(Function() run.CommandLog().Any(Function(l) l.Contains("车辆京A00002查询命令已发送"))), String.Join("|", run.CommandLog()))
        ' 断油断电 and 点名 are answered too; the roll call is answered as sent, then by the terminal.
        send(Sub(ctrl) ctrl.RadioButtonCut.PerformClick())
        send(Sub(ctrl) ctrl.RadioButtonPosition.PerformClick())
        For Each answer In {"车辆京A00002下发断电或通电命令已发送", "车辆京A00002点名命令已发送", "车辆京A00002点名信息已收到"}
            Assert.True(run.WaitUntil(Function() run.CommandLog().Any(Function(l) l.Contains(answer))), answer & ": " & String.Join("|", run.CommandLog()))
        Next
    End Sub

    <Fact>
    Public Sub C6_ANewGroupIsAddedByTheCenterAndListed()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemGroupManager)
        Dim form = run.WaitForm(Of Pelnera.FrmGroupManager)()
        run.OnUi(Sub()
                     form.ButtonAdd.PerformClick()
                     With CType(form.ClassGroupBindingSource.DataSource, ClassGroup)
                         .GroupName = "第四车队"
                         .GroupManager = "钱七"
                         .Centersn = run.Main.UserInfo.CenterSN
                     End With
                     form.ButtonAdd.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() AllNodes(form.TreeViewGroupList.Nodes).Any(Function(n) n.Text.Contains("第四车队"))),
                    run.OnUi(Function() String.Join("|", AllNodes(form.TreeViewGroupList.Nodes).Select(Function(n) n.Text))))
        Assert.True(run.OnUi(Function() run.Main.GroupManager.GroupList.Cast(Of Object).Any(Function(g) CType(If(TypeOf g Is DictionaryEntry, CType(g, DictionaryEntry).Value, g), ClassGroup).GroupName = "第四车队")))
        form.BeginInvoke(Sub() form.Close())
    End Sub

    ''' <summary>
    ''' Waits until the grid's rows, each the named columns joined by "/", sorted, are the expected ones,
    ''' then closes the screen as its close box does (also when they are not: a modal screen left open
    ''' would hold the next tests).
    ''' </summary>
    Private Sub AssertRowsThenClose(form As Form, grid As DataGridView, columns As String(), expected As String())
        Dim rows = Function() grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                       Select(Function(r) String.Join("/", columns.Select(Function(c) CStr(r.Cells(c).Value)))).OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
        Try
            Assert.True(run.WaitUntil(Function() rows().SequenceEqual(expected)), String.Join("|", run.OnUi(rows)))
        Finally
            form.BeginInvoke(Sub() form.Close())
            run.WaitUntil(Function() Not form.Visible, 10)
        End Try
    End Sub

    <Fact>
    Public Sub D1_TheUserManagerListsTheUsersUnderAdminWithTheirVehicles()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemUserManager)
        Dim form = run.WaitForm(Of Pelnera.FormUserManager)()
        ' admin with its three vehicles and the users under it: demo with its one vehicle, stopped with none.
        AssertRowsThenClose(form, form.DataGridViewUser, {"ColumnUserName", "ColumnVehicleCount"}, {"admin/3", "demo/1", "stopped/0"})
    End Sub

    <Fact>
    Public Sub D2_TheDriverManagerListsTheCentersDriversAndAddsAndDeletesOne()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.司机管理ToolStripMenuItem)
        Dim form = run.WaitForm(Of Pelnera.FormDriverManager)()
        run.OnUi(Sub() form.ToolStripButton1.PerformClick())
        Dim drivers = Function() String.Join("|", form.ClassDriverDataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("DriverName").Value & "/" & r.Cells("DriverICCard").Value))
        Assert.True(run.WaitUntil(Function() drivers().Contains("郑三")), run.OnUi(drivers))
        ' 添加, the name and card typed, 确定: the center's answer lists the new driver.
        run.OnUi(Sub()
                     form.ToolStripButtonAdd.PerformClick()
                     form.ComboBoxDriverName.Text = "郑五"
                     form.DriverCardTextBox.Text = "IC00000005"
                     form.ToolStripButtonAdd.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() drivers().Contains("郑五/IC00000005")), run.OnUi(drivers))
        ' Chosen in the list and 删除: the center removes it, and the list is the center's drivers again.
        run.OnUi(Sub()
                     Dim added = form.ClassDriverDataGridView.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("DriverName").Value) = "郑五")
                     form.ClassDriverDataGridView.CurrentCell = added.Cells("DriverName")
                     form.ToolStripButtonDelete.PerformClick()
                 End Sub)
        ' The drivers of admin's center, each with the vehicle it drives; demo's driver is not among them.
        AssertRowsThenClose(form, form.ClassDriverDataGridView, {"VehicleNo", "DriverName"}, {"京A00001/郑一", "京A00002/郑二", "京A00003/郑三"})
    End Sub

    <Fact>
    Public Sub D3_TheOfflineDownloadListsWhenEachVehicleFellSilent()
        run.EnsureLoggedIn()
        Dim gis = run.OnUi(Function() Pelnera.My.Forms.FrmGisClientNew)
        run.OnUi(Sub()
                     gis.Activate()
                     gis.TabControlBottom.SelectedTab = gis.ClassMyTabPageOffLine
                     gis.UserControlDateTimePickerOffLine.StartTime = #2024-06-02 00:00:00#
                     gis.UserControlDateTimePickerOffLine.EndTime = #2024-06-02 23:59:00#
                     gis.ButtonDownLoad.PerformClick()
                 End Sub)
        Dim chooser = run.WaitForm(Of Pelnera.FrmPosition)()
        run.OnUi(Sub()
                     For Each n In AllNodes(chooser.TreeViewVehicleList.Nodes)
                         n.Checked = n.Text.Contains("京A00001") OrElse n.Text.Contains("京A00003")
                     Next
                     chooser.ButtonDownLoad.PerformClick()
                 End Sub)
        ' The stand-in holds no position of that day: each vehicle has been offline since its last stored one, 08:23 the day before.
        Dim rows = Function() gis.DataGridViewOffline.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
                       Select(Function(r) CStr(r.Cells(0).Value) & " " & CDate(r.Cells(2).Value).ToString("yyyy-MM-dd HH:mm")).OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
        Assert.True(run.WaitUntil(Function() rows().SequenceEqual({"京A00001 2024-06-01 08:23", "京A00003 2024-06-01 08:23"})), String.Join("|", run.OnUi(rows)))
    End Sub

    <Fact>
    Public Sub D4_ThePhotoReportCountsEachVehiclesPhotosOfThePeriod()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.图片统计ToolStripMenuItem)
        Assert.True(run.WaitUntil(Function() Pelnera.My.Forms.FormPhotoReport.DockPanel IsNot Nothing), "FormPhotoReport did not open")
        Dim report = run.OnUi(Function() Pelnera.My.Forms.FormPhotoReport)
        Assert.True(run.WaitUntil(Function() report.ButtonRefresh.CanSelect), "the photo report is not out")
        run.OnUi(Sub()
                     report.UserControlDateTimePicker1.StartTime = #2024-06-01 08:00:00#
                     report.UserControlDateTimePicker1.EndTime = #2024-06-01 08:15:00#
                     report.ButtonRefresh.PerformClick()
                 End Sub)
        ' photos.txt: 京A00001 took two photos in that quarter hour (a third later), 京A00002 one (a second later), 京A00003 none.
        Dim rows = Function() GridColumn(report.DataGridViewPhotoReport, "车牌号").Zip(GridColumn(report.DataGridViewPhotoReport, "数量"), Function(n, c) n & "/" & c).
                       OrderBy(Function(t) t, StringComparer.Ordinal).ToList()
        Assert.True(run.WaitUntil(Function() rows().SequenceEqual({"京A00001/2", "京A00002/1", "京A00003/0"})), String.Join("|", run.OnUi(rows)))
    End Sub

End Class
