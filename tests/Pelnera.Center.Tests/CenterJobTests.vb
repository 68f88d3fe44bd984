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
        Dim firstLng = run.OnUi(Function() GridColumn(gis.DataGridViewDisp, "colLongtitude"))
        Assert.True(run.WaitUntil(Function() Not GridColumn(gis.DataGridViewDisp, "colLongtitude").SequenceEqual(firstLng)), "no vehicle moved")
        ' 京A00001's fourth stored position raises an overspeed alert.
        Assert.True(run.WaitUntil(Function() gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Any(Function(r) CStr(r.Cells(0).Value) = "京A00001" AndAlso CStr(r.Cells(1).Value).Contains("超速")), 30),
                    "alerts: " & run.OnUi(Function() String.Join("|", gis.DataGridViewAlertMsg.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "/" & r.Cells(1).Value))))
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
    Public Sub C9_VehicleRegistrationAddsAVehicleWithItsTerminalAndDeletesIt()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.ToolStripMenuItemRegVehicle)
        Dim form = run.WaitForm(Of Pelnera.FrmRegVehicle)()
        Dim terminals = Function() GridColumn(form.DataGridViewList, "ColumnTerminalID")
        Assert.True(run.WaitUntil(Function() terminals().Count = 3), String.Join("|", run.OnUi(terminals)))
        run.OnUi(Sub()
                     form.btnRegNew.PerformClick()
                     form.txtTerminalID.Text = "13800000009"
                     form.txtVehicleNO.Text = "京A00009"
                     form.txtSimNO.Text = "13800000009"
                     form.txtQueryPWD.Text = "123456"
                     form.ComboBoxGroupName.Text = "第二车队"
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
    End Sub

    <Fact>
    Public Sub C5_AVehicleQueryIsAcknowledged()
        run.EnsureLoggedIn()
        run.ClickMenu(Function(m) m.参数查询ToolStripMenuItem)
        Dim ctrl = run.WaitForm(Of Pelnera.FrmVehicleCtrl)()
        run.OnUi(Sub()
                     For Each n In AllNodes(ctrl.TreeViewVehicleControl.Nodes)
                         n.Checked = n.Text.Contains("京A00002")
                     Next
                     ctrl.CheckBoxGprs.Checked = True
                     ctrl.ButtonParaQuery.PerformClick()
                 End Sub)
        Assert.True(run.WaitUntil(Function() run.CommandLog().Any(Function(l) l.Contains("车辆京A00002查询命令已发送"))), String.Join("|", run.CommandLog()))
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

End Class
