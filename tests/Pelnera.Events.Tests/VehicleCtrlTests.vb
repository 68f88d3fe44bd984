Imports WindowsControlLibrary

''' <summary>
''' FrmVehicleCtrl: a command's radio button shows that command's page; the send button sends the
''' page's command to the vehicles checked in the tree, through FrmMain's send queue.
''' </summary>
Public Class VehicleCtrlTests

    ''' <summary>
    ''' Shows a new FrmVehicleCtrl and replaces its tree with one group that holds one vehicle node.
    ''' The vehicle node is named by Client.Vehicle()'s terminal id and tagged with
    ''' ModuleGroupTree's string for the Vehicle node type.
    ''' </summary>
    Private Shared Function OpenWithCheckedVehicle() As Pelnera.FrmVehicleCtrl
        Dim f As New Pelnera.FrmVehicleCtrl
        f.Show()
        Dim v = Client.Vehicle()
        Dim group As New TreeNode("G1") With {.Name = "1", .Tag = "group"}
        Dim car As New TreeNode(v.VehicleNO) With {.Name = v.TerminalID, .Tag = ModuleGroupTree.GetCheckedNodeTypeStr(EnumCheckedNodeType.Vehicle)}
        group.Nodes.Add(car)
        ' Clearing first leaves this group as the tree's only root, so a send reaches exactly one
        ' vehicle and the Single call in the test below holds.
        f.TreeViewVehicleControl.Nodes.Clear()
        f.TreeViewVehicleControl.Nodes.Add(group)
        ' The node is checked only after both nodes are in the tree, so the check happens on a
        ' node the tree already holds.
        car.Checked = True
        Return f
    End Function


    <Fact>
    Public Sub APageChosenByItsTabChecksItsRadioButton()
        Client.LoggedIn()
        Dim f = OpenWithCheckedVehicle()
        Try
            ' This works in the reverse direction of the radio button: choosing the tab is
            ' expected to check the matching radio button.
            f.TabControlCmdPara.SelectTab("ClassMyTabPageSleep")
            Assert.True(f.RadioButtonSleep.Checked)
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each command page's 确定 sends what 001's gate to the terminals (ClassNormalGate, the center's side)
    ''' takes as that page's command: the gate acknowledges it for the checked vehicle and raises that
    ''' command's event with the page's values (the taxi page's cmdtmsg has no event, only the
    ''' acknowledgement).
    ''' </summary>
    <Fact>
    Public Sub EachPageSendsTheCommandTheGateTakesWithThePagesValues()
        ' The four rights are turned on for the ModifyID, ModifyIP, TakePhoto and AutoTake pages
        ' among the cases below.
        Dim main = Client.LoggedIn()
        With main.UserInfo
            .ModifyId = True
            .ModifyIP = True
            .ManualTakePhoto = True
            .AutoTakePhoto = True
        End With
        ' Each case renames the checked node to this id, and the gate's acknowledgement must carry
        ' it back.
        Const tid As String = "013800001111"
        ' The gate parses each queued string the way the center side does, and raises one event
        ' per command it recognizes.
        Dim gate As New ClassNormalGate
        Dim taken As New List(Of String)
        Dim ackedTid As String = Nothing
        ' Only the acknowledgement's terminal id is kept, and it is compared with tid. Every other
        ' event goes into taken.
        AddHandler gate.RecCommCmdAck, Sub(o, sm) ackedTid = sm.MyTerminalID
        ' Every other event of the gate is written down as "name(values)", its sender and terminal left out.
        Dim shown = Function(a As Object) If(TypeOf a Is Date, CDate(a).ToString("yyyy-MM-dd HH:mm:ss"), If(TypeOf a Is Byte(), "byte[" & CType(a, Byte()).Length & "]", a.ToString()))
        ' args(0), the sender, is skipped, and so is any ClassTerminalLoginInfo. A handler called
        ' with (gate, info, 90, 180) therefore records "RecCommCmdOverspeed(90,180)".
        Dim record As Action(Of String, Object()) = Sub(name, args) taken.Add(name & "(" & String.Join(",", args.Skip(1).Where(Function(a) Not TypeOf a Is ClassTerminalLoginInfo).Select(shown)) & ")")
        ' The gate's events have different delegate types, so a handler of the exact type is built
        ' for each one with expression trees.
        For Each ev In GetType(ClassNormalGate).GetEvents().Where(Function(e) e.Name <> "RecCommCmdAck")
            Dim ps = ev.EventHandlerType.GetMethod("Invoke").GetParameters().Select(Function(p) Expression.Parameter(p.ParameterType)).ToArray()
            ' The body calls record with the event's name and an Object array of every parameter.
            ' Convert boxes value-type arguments.
            Dim body = Expression.Invoke(Expression.Constant(record), Expression.Constant(ev.Name), Expression.NewArrayInit(GetType(Object), ps.Select(Function(p) Expression.Convert(p, GetType(Object)))))
            ' The lambda is compiled to the event's own handler type, because AddEventHandler
            ' needs a delegate of that type.
            ev.AddEventHandler(gate, Expression.Lambda(ev.EventHandlerType, body, ps).Compile())
        Next
        ' Each case holds a page, an optional setUp (Nothing keeps the page's defaults), and the
        ' expected events joined by spaces. An empty string means only the acknowledgement is
        ' expected.
        Dim cases As New List(Of (page As String, setUp As Action(Of Pelnera.FrmVehicleCtrl), events As String)) From {
            ("ClassMyTabPageParaQuery", Sub(f) f.CheckBoxGprs.Checked = True, "RecCommCmdQuery(GPRS定位间隔)"),
            ("ClassMyTabPageSetInterval", Sub(f) f.TextBoxGPRS.Text = "45", "RecCommCmdInterval(45,120,60,0,120,30,False)"),
            ("ClassMyTabPageOverSpeed", Sub(f) f.TextBoxOverSpeed.Text = "90", "RecCommCmdOverspeed(90,180)"),
            ("ClassMyTabPageSendMsg", Sub(f) f.TextBoxSendMsg.Text = "hello, driver", "RecCommCmdSendMsg(hello, driver,False)"),
            ("ClassMyTabPageCut", Sub(f) f.RadioButtonNotCutOff.Checked = True, "RecCommCmdCut(恢复)"),
            ("ClassMyTabPageModifyID", Sub(f) f.TextBoxNewID.Text = "013800009999", "RecCommCmdModifyId(013800009999)"),
            ("ClassMyTabPageModifyIP", Sub(f)
                                           f.TextBoxModifyIP.Text = "127.0.0.1"
                                           f.MaskedTextBoxModifyPort.Text = "7700"
                                       End Sub, "RecCommCmdModifyIp(127.0.0.1,7700)"),
            ("ClassMyTabPageCancelAlert", Nothing, "RecCommCmdCancelAlert()"),
            ("ClassMyTabPageStopAlert", Sub(f)
                                            f.TextBoxStopTime.Text = "30"
                                            f.ComboBoxLongTimeStop.SelectedIndex = 1
                                        End Sub, "RecCommCmdStopAlert(30,设置或打开)"),
            ("ClassMyTabPageSleep", Sub(f) f.RadioButtonUnSleep.Checked = True, "RecCommCmdSleep(唤醒)"),
            ("ClassMyTabPageListen", Sub(f)
                                         f.RadioButtonTalk.Checked = True
                                         f.MaskedTextBoxListenNo.Text = "13912345678"
                                     End Sub, "RecCommCmdListen(13912345678,直接通话)"),
            ("ClassMyTabPageReset", Nothing, "RecCommCmdReset()"),
            ("ClassMyTabPageTakePhoto", Sub(f)
                                            f.ComboBoxCamera.SelectedIndex = 2
                                            f.RadioButtonBest.Checked = True
                                        End Sub, "RecCommCmdTakePhoto(无,R1024_768,3)"),
            ("ClassMyTabPagePosition", Nothing, "RecCommCmdPosition()"),
            ("ClassMyTabPageMsg", Sub(f) f.RadioButtonCloseMsg.Checked = True, "RecCommCmdMsgTransMit(关闭)"),
            ("ClassMyTabPageAutoTake", Sub(f)
                                           f.RadioButtonAutoTakeStart.Checked = True
                                           f.DateTimePickerAutoTakeStart.Value = #2024-03-01 08:00:00#
                                           f.DateTimePickerAutoTakeEnd.Value = #2024-03-01 18:00:00#
                                           f.TextBoxAutoTakeInterval.Text = "60"
                                           f.RadioButtonAutoTake1.Checked = True
                                       End Sub, "RecCommCmdAutoTakePhotoSet(设置或打开,2024-03-01 08:00:00,2024-03-01 18:00:00,1,60,R1024_768)"),
            ("ClassMyTabPageACCAlert", Sub(f) f.RadioButtonACCAlertClose.Checked = True, "RecCommCmdAccAlert(0)"),
            ("ClassMyTabPageTransMode", Sub(f)
                                            f.ComboBoxTransMode.SelectedIndex = 1
                                            f.NumericUpDownModeSelect.Value = 2
                                        End Sub, "RecCommCmdModeSelect(2,2)"),
            ("ClassMyTabPageDistance", Sub(f)
                                           f.RadioButtonDisSet.Checked = True
                                           f.TextBoxDisSet.Text = "1500"
                                       End Sub, "RecCommCmdDistance(设置,1500)"),
            ("ClassMyTabPageUpdate", Nothing, "RecCommCmdUpdate()"),
            ("ClassMyTabPagePhoneSet", Sub(f)
                                           f.ComboBoxPhoneSet.SelectedIndex = 1
                                           f.NumericUpDownStorePos.Value = 3
                                           f.TextBoxPhoneNum.Text = "13912345678"
                                       End Sub, "RecCommCmdPhoneSet(3,取消或清零或关闭,13912345678)"),
            ("ClassMyTabPageOilAlert", Sub(f)
                                           f.ComboBoxOprMode.SelectedIndex = 2
                                           f.NumericUpDownOilAlertValue.Value = 30
                                       End Sub, "RecCommCmdOilAlert(20,30,设置或打开)"),
            ("ClassMyTabPageWeiYiAlert", Sub(f) f.TextBoxAreaAlert.Text = "80", "RecCommCmdJZArea(80)"),
            ("ClassMyTabPageDriveLongTime", Sub(f) f.RadioButtonDriveLongTimeSet.Checked = True, "RecCommCmdDLTAlert(设置,300,30)"),
            ("ClassMyTabPageLowSpeedAlert", Sub(f) f.ComboBoxLowSpeedAlert.SelectedIndex = 1, "RecCommCmdLowSpdAlert(20,设置或打开)"),
            ("ClassMyTabPageSetDistance", Sub(f) f.MaskedTextBoxSetDistance.Text = "300", "RecCommCmdSetDistance(300,200,200,200)"),
            ("ClassMyTabPageComControl", Sub(f)
                                             f.ComboBoxComControl.SelectedIndex = 2
                                             f.CheckBoxComCtrlCancel.Checked = True
                                         End Sub, "RecCommCmdComCtrl(设备一,1)"),
            ("ClassMyTabPageTaxiMsg", Sub(f) f.TextBoxTaxiPhoneNo.Text = "13912345678", ""),
            ("TabPageGuaiDian", Sub(f) f.ComboBoxGuaiDian.SelectedIndex = 2, "RecCommCmdGuaiDian(15)"),
            ("TabPageCorrectTime", Sub(f) f.ComboBoxCorrect.SelectedIndex = 1, "RecCommCmdCorrectTime()"),
            ("TabPageWorkSheetSet", Nothing, "RecCommCmdSetWorkDayFor3Y(设置工作日作息时间表,休眠,1,byte[360])"),
            ("TabPageLongTimeWorkMode", Nothing, "RecCommCmdSetWorkModeFor3Y(设置追踪器工作模式,6,1,0,0,0,0,0,0,0,0000000000000000000000000000)"),
            ("TabPageLedAlert", Nothing, "RecCommLedAlert()")}
        For Each c In cases
            ' A new form per case keeps one page's settings from carrying over into the next.
            Dim f = OpenWithCheckedVehicle()
            Try
                f.TreeViewVehicleControl.Nodes(0).Nodes(0).Name = tid
                ' Here the tab, not a radio button, picks the command. setUp then fills that
                ' page's controls.
                f.TabControlCmdPara.SelectTab(c.page)
                c.setUp?.Invoke(f)
                ' The queue is cleared so that Single sees only this click's string. Single throws
                ' if the click queued none or several.
                main.sendCmdSyn.Clear()
                f.ButtonParaQuery.PerformClick()
                Dim sent = main.sendCmdSyn.Single()
                ' The results are reset after the send and before parsing, so they hold only what
                ' this one string raised.
                taken.Clear()
                ackedTid = Nothing
                gate.BatchCommStr(sent, 0, False, Nothing, False)
                ' Both sides start with the page name, so a failing case names itself and shows
                ' the expected and the actual ack id and events side by side.
                Assert.Equal(c.page & " " & tid & " " & c.events, c.page & " " & ackedTid & " " & String.Join(" ", taken))
            Finally
                f.Dispose()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The number box is enabled for talk and for set, and disabled for query. Checking set after
    ''' query shows that it is enabled again.
    ''' </summary>
    <Fact>
    Public Sub TheListenPageAsksANumberExceptForAQuery()
        Client.LoggedIn()
        Dim f = OpenWithCheckedVehicle()
        Try
            f.RadioButtonTalk.Checked = True
            Assert.True(f.MaskedTextBoxListenNo.Enabled)
            f.RadioButtonQueryNo.Checked = True
            Assert.False(f.MaskedTextBoxListenNo.Enabled)
            f.RadioButtonSetNo.Checked = True
            Assert.True(f.MaskedTextBoxListenNo.Enabled)
        Finally
            f.Dispose()
        End Try
    End Sub
End Class
