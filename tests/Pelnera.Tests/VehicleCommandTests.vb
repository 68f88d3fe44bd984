''' <summary>
''' The vehicle command window: a command's radio button shows the page of its parameters, and the
''' send button queues that command for the checked vehicles (FrmMain.sendCmdSyn, sent by its timer).
''' </summary>
Public Class VehicleCommandTests
    <Fact>
    Public Sub ACommandRadioButtonShowsItsPageAndSendQueuesItsCommand()
        Dim ctrl As Pelnera.FrmVehicleCtrl = Pelnera.My.Forms.FrmVehicleCtrl
        Try
            ctrl.Show()
            Application.DoEvents()
            ctrl.RadioButtonSleep.Checked = True
            Assert.Equal("ClassMyTabPageSleep", ctrl.TabControlCmdPara.SelectedTab.Name)
            ctrl.RadioButtonEnterSleep.Checked = True
            Dim node As New TreeNode("粤A12345") With {.Name = "T10001", .Checked = True, .Tag = "vehicle"}
            ctrl.TreeViewVehicleControl.Nodes.Add(New TreeNode("组") With {.Name = "g1"})
            ctrl.TreeViewVehicleControl.Nodes(0).Nodes.Add(node)
            Pelnera.My.Forms.FrmMain.sendCmdSyn.Clear()
            ctrl.ButtonParaQuery.PerformClick()
            Assert.Contains(Pelnera.My.Forms.FrmMain.sendCmdSyn, Function(s) s.StartsWith("cmdsleep,") AndAlso s.EndsWith(",T10001,1;"))
        Finally
            ctrl.Dispose()
            Pelnera.My.Forms.FrmGisClientNew.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' An over-speed value that can't be read (the box cleared) is told to the user, nothing is sent and the window
    ''' stays open: the corrected value is then sent and the window closes.
    ''' </summary>
    <Fact>
    Public Sub AnUnreadableOverSpeedIsToldAndTheWindowStaysOpenForTheCorrection()
        Dim ctrl As Pelnera.FrmVehicleCtrl = Pelnera.My.Forms.FrmVehicleCtrl
        ' The user answers each message box with OK.
        Dim told As New HashSet(Of Form)
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick,
            Sub()
                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox) AndAlso f.Visible).ToList()
                    If told.Add(box) Then box.BeginInvoke(Sub() box.DialogResult = DialogResult.OK)
                Next
            End Sub
        Try
            answer.Start()
            ctrl.Show()
            Application.DoEvents()
            ctrl.RadioButtonOverSpeed.Checked = True
            Assert.Equal("ClassMyTabPageOverSpeed", ctrl.TabControlCmdPara.SelectedTab.Name)
            Dim node As New TreeNode("粤A12345") With {.Name = "T10001", .Checked = True, .Tag = "vehicle"}
            ctrl.TreeViewVehicleControl.Nodes.Add(New TreeNode("组") With {.Name = "g1"})
            ctrl.TreeViewVehicleControl.Nodes(0).Nodes.Add(node)
            Pelnera.My.Forms.FrmMain.sendCmdSyn.Clear()
            ctrl.TextBoxOverSpeed.Text = ""
            ctrl.ButtonParaQuery.PerformClick()
            Assert.Single(told)
            Assert.True(ctrl.Visible)
            Assert.DoesNotContain(Pelnera.My.Forms.FrmMain.sendCmdSyn, Function(s) s.StartsWith("cmdoverspeed,"))
            ctrl.TextBoxOverSpeed.Text = "80"
            ctrl.ButtonParaQuery.PerformClick()
            Assert.Contains(Pelnera.My.Forms.FrmMain.sendCmdSyn, Function(s) s.StartsWith("cmdoverspeed,") AndAlso s.EndsWith(",T10001,80,180;"))
            Assert.False(ctrl.Visible)
        Finally
            answer.Dispose()
            ctrl.Dispose()
            Pelnera.My.Forms.FrmGisClientNew.Dispose()
        End Try
    End Sub
End Class

''' <summary>
''' The monitor grid's vehicle menu: after a right click on a vehicle's row, a command item opens the
''' command window on that command's page, and the track items follow the vehicle or stop.
''' </summary>
Public Class VehicleMenuTests
    <Fact>
    Public Sub TheVehicleMenuActsOnTheRightClickedRow()
        Dim gis As Pelnera.FrmGisClientNew = Pelnera.My.Forms.FrmGisClientNew
        Try
            gis.Show()
            Application.DoEvents()
            Dim r = gis.DataGridViewDisp.Rows.Add()
            gis.DataGridViewDisp.Rows(r).Cells("colVehicleName").Value = "粤B54321"
            Dim cellMouseDown = GetType(Pelnera.FrmGisClientNew).GetMethod("DataGridViewDisp_CellMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            cellMouseDown.Invoke(gis, {gis.DataGridViewDisp, New DataGridViewCellMouseEventArgs(0, r, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))})
            gis.ToolStripMenuItemSendMsg.PerformClick()
            Application.DoEvents()
            With Pelnera.My.Forms.FrmVehicleCtrl
                Assert.True(.Visible)
                Assert.True(.RadioButtonSendMsg.Checked)
                Assert.Equal("ClassMyTabPageSendMsg", .TabControlCmdPara.SelectedTab.Name)
                .Close()
            End With
            gis.ToolStripMenuItemTrAckDo.PerformClick()
            Assert.Equal("跟踪：粤B54321", gis.ToolStripStatusLabelTrAck.Text)
            gis.ToolStripMenuItemTrAckCancel.PerformClick()
            Assert.Equal("跟踪：", gis.ToolStripStatusLabelTrAck.Text)
        Finally
            gis.Dispose()
        End Try
    End Sub
End Class
