' Sends parameter and control commands to the vehicles checked in the tree. The command is chosen
' by the selected tab page, and the handlers below keep each page, its radio button and some
' dependent inputs in step. The OK handler dispatches on the page's name to a per-page sender, and
' checks a user permission first for some pages. Each sender shown here sets _paraCmdFailed,
' validates its inputs, then loops over the checked vehicle nodes, calling FrmMain.SendMsgToComm
' with a comma-joined argument string and writing one command-log line per vehicle. Only a sender
' that finishes its loop clears the flag, so an early exit or an exception keeps the dialog open.
Imports WindowsControlLibrary
Partial Public Class FrmVehicleCtrl
    Inherits WindowsControlLibrary.MyControls.YWinForm

    ''' <summary>Set by a page's sender that sent nothing (a refused or unreadable value): the dialog then stays open.</summary>
    Private _paraCmdFailed As Boolean

    ''' <summary>
    ''' Runs the sender of the selected page, then decides from _paraCmdFailed whether the dialog
    ''' ends with OK.
    ''' </summary>
    Private Sub Buttonparaquery_Click(sender As System.Object, e As System.EventArgs) Handles ButtonParaQuery.Click

        Dim ui As ClassUserInfo = FrmMain.UserInfo
        Dim tips As String = "您没有此权限"
        ' Cleared before dispatch so that a failure on an earlier press does not hold the dialog
        ' open now; a sender that never sets the flag counts as a success.
        _paraCmdFailed = False

        ' The match is on TabPage.Name as set in the designer, so a page whose name matches no
        ' Case falls to Case Else and sends nothing.
        Select Case Me.TabControlCmdPara.SelectedTab.Name
            Case "ClassMyTabPageParaQuery"  '1，参数查询
                ButtonparaqueryClick()
            Case "ClassMyTabPageSetInterval"  '2，间隔设置
                btnintervalClick()
            Case "ClassMyTabPageOverSpeed"  '3，超速设置
                btnOverSpeedOKClick()
            Case "ClassMyTabPageSendMsg"  '4，发送调度信息
                btnSendMsgOKClick()
            Case "ClassMyTabPageCut"  '5，通道切换
                ' Cut, ID change, IP change, manual photo and auto photo are the pages gated by a
                ' user permission; a refusal shows the same tip and returns before DialogResult is
                ' touched.
                If ui.AllowCut Then
                    btnCutOKClick()
                Else
                    MsgBox(tips)
                    Exit Sub
                End If
            Case "ClassMyTabPageModifyMsg"  '6，消息修改
                btnModifyMsgOKClick()
            Case "ClassMyTabPageModifyID"  '7,ID修改
                If ui.ModifyId Then
                    ButtonModifyIDClick()
                Else
                    MsgBox(tips)
                    Exit Sub
                End If
            Case "ClassMyTabPageModifyIP"  '8,IP修改
                If ui.ModifyIP Then
                    btnModifyIPOKClick()
                Else
                    MsgBox(tips)
                    Exit Sub
                End If
            Case "ClassMyTabPageCancelAlert"  '9,解除报警
                ButtonCancelAlertClick()
            Case "ClassMyTabPageStopAlert"  '10,屏蔽报警
                ButtonStopAlertClick()
            Case "ClassMyTabPageSleep"  '11,休眠
                ButtonSleepClick()
            Case "ClassMyTabPageListen"  '12,监听
                ButtonListenClick()
            Case "ClassMyTabPageReset"  '13，重启
                ButtonResetClick()
            Case "ClassMyTabPageTakePhoto"  '14，拍照
                If ui.ManualTakePhoto Then
                    ButtonTakePhotoClick()
                Else
                    MsgBox(tips)
                    Exit Sub
                End If
            Case "ClassMyTabPageReadPhoto"  '15,读图片
                ButtonReadPhotoClick()
            Case "ClassMyTabPageLight"  '16，亮度
                ButtonLightClick()
            Case "ClassMyTabPageContrast"  '17,对比度
                ButtonContrastClick()
            Case "ClassMyTabPageSaturation"  '18,饱和度
                ButtonSaturationClick()
            Case "ClassMyTabPagePhotoColor"  '19，色度
                ButtonPhotoColorClick()
            Case "ClassMyTabPagePhotoTest"  '20,拍照测试
                ButtonPhotoTestClick()
            Case "ClassMyTabPagePosition"  '21.实时上传坐标
                ButtonPositionClick()
            Case "ClassMyTabPageCompressMode"  '22,图片压缩格式设置
                ButtonCompressOkClick()
            Case "ClassMyTabPageMsg"  '23,短信设置
                ButtonMsgClick()
            Case "ClassMyTabPageAutoTake"  '24,15外自动拍照间隔设置
                If ui.AutoTakePhoto Then
                    ButtonAutoTakeOkClick()
                Else
                    MsgBox(tips)
                    Exit Sub
                End If
            Case "ClassMyTabPageTTS"  '25,TTS播讲
                ButtonTTSClick()
            Case "ClassMyTabPageACCAlert"  '26,powerlostalert
                ButtonACCAlertClick()
            Case "ClassMyTabPageTransMode"  '27,透传模式设置
                ButtonTransModeOkClick()
            Case "ClassMyTabPageDistance"  '28设置行驶补偿
                ButtonDistanceOkClick()
            Case "ClassMyTabPageUpdate"  '29,update车台程序
                ButtonUpdateClick()
            Case "ClassMyTabPagePhoneSet"  '30,phoneset
                ButtonPhoneSetOkClick()
            Case "ClassMyTabPageChannelAlert"  '31,重点通道报警
                ButtonChannelAlertClick()
            Case "ClassMyTabPageOilAlert"  '32,oilalert
                ButtonOilAlertClick()
            Case "ClassMyTabPageWeiYiAlert"  '33,地理围栏报警
                ButtonAreaAlertClick()
            Case "ClassMyTabPageDriveLongTime"  '34,驾驶时间超时 "连续驾驶"
                ButtonDriveLongTimeClick()
            Case "ClassMyTabPageLowSpeedAlert"  '35,bufuchuang
                ButtonLowSpeedAlertClick()
            Case "ClassMyTabPageSetDistance"  '36
                ButtonSetDistanceOkClick()
            Case "ClassMyTabPageComControl"  '37,485串口控制
                ButtonComControlClick()
            Case "ClassMyTabPageTaxiMsg"  '.出租车文本信息
                ButtonTaxiMsgOkClick()
            Case "TabPageGuaiDian"  '.guai dian
                ButtonGuaiDianClick()
            Case "TabPageSendSms"  '发短信
                ButtonSendSmsClick()
            Case "TabPageCorrectTime"  '校时
                ButtonCorrectTimeClick()
            Case "TabPageWorkSheetSet"  '工时设置
                ButtonWorkSheetSetClick()
            Case "TabPageLongTimeWorkMode"  '长时间工作模式
                ButtonLongTimeWorkModeClick()
            Case "TabPageLedAlert"  '可视电台报警
                ButtonLedAlertClick()
            Case Else
                Exit Sub
        End Select

        ' A permission refusal, a page with no Case or a sender that sent nothing leaves the dialog open.
        If _paraCmdFailed Then Exit Sub
        ' Only reached when the sender finished its vehicle loop, so a caller of ShowDialog sees
        ' OK only after the commands went out.
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' queryStr 为具体内容 含括号
    ''' </summary>
    ''' <param name="subCmd"></param>
    ''' <param name="queryStr"></param>
    ''' <remarks></remarks>
    Public Sub QuerySend(subCmd As Integer, queryStr As String)
        ' Sends cmdquery once per checked vehicle, with the sub-command number as text and the
        ' device ID as a separate argument; queryStr only completes the log text after "向" and the
        ' node's text. An exception is logged and stops the remaining vehicles.
        Try
            For Each node In GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                Dim deviceId = node.NodeName
                FrmMain.SendMsgToComm("cmdquery", subCmd.ToString, deviceId)
                FrmGisClientNew.CmdLogWrite("向" & node.NodeText & queryStr)
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "QuerySend")
        End Try

    End Sub

    ''' <summary>
    ''' With no vehicle checked the loop does not run, the flag is cleared and the form closes
    ''' having sent nothing; the same holds for the other senders below.
    ''' </summary>
    Private Sub btnintervalClick()
        _paraCmdFailed = True
        Try
            Dim batEnable As Boolean = CheckBoxBatch.Checked
            Dim BatCount As Integer
            If batEnable Then
                ' The batch count is required only when batching is ticked; otherwise BatCount
                ' keeps its default 0.
                If TextBoxBatch.Text.Length = 0 Then
                    MsgBox("请输入批数量!", MsgBoxStyle.Critical, GetDisplayTitle())
                    Exit Sub
                Else
                    ' The trimmed text converts implicitly to Integer, so text that is not a
                    ' number throws into the Catch, which shows the message with "SetTime"
                    ' appended.
                    BatCount = Trim(TextBoxBatch.Text)
                End If
            End If
            ' An empty box also fails this conversion, so all three boxes must hold numbers before
            ' any range check runs.
            Dim gprs As Integer = Trim(TextBoxGPRS.Text)
            Dim gsm As Integer = Trim(TextBoxGSM.Text)
            Dim ip As Integer = Trim(TextBoxNet.Text)

            ' The masked text converts the same way; text that does not convert throws before
            ' validation.
            Dim noLoginInterval As Integer = MaskedTextBoxDriverNotLoginInterval.Text
            Dim emergencyInterval As Integer = MaskedTextBoxEmergencyInterval.Text
            Dim enableTemp As Boolean = CheckBoxTempControl.Checked

            ' Checked in a fixed order, stopping at the first failure, so the user sees one
            ' message at a time. The flag stays set and the dialog stays open.
            Dim ok As Boolean = IsIntervalOk(gprs, "点火")
            If Not ok Then Exit Sub
            ok = IsIntervalOk(gsm, "熄火或休眠")
            If Not ok Then Exit Sub
            ok = IsIntervalOk(ip, "心跳")
            If Not ok Then Exit Sub
            ok = IsIntervalOk(noLoginInterval, "驾驶员未登录")
            If Not ok Then Exit Sub
            ok = IsIntervalOk(emergencyInterval, "紧急报警")
            If Not ok Then Exit Sub
            For Each node In GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                Dim deviceId = node.NodeName
                ' The device type is read from the node's tooltip text, and it decides the field
                ' layout sent for that vehicle.
                Dim infoType As EnumCarTypeCn = GetNodeTypeFromToolTipText(node)
                Select Case infoType
                    ' This device type takes its ignition interval from the combo box instead of the
                    ' validated GPRS text value. It also sends 7 fields, without the
                    ' not-logged-in and emergency intervals.
                    Case EnumCarTypeCn.手机定位 '一点通
                        Dim obj
                        obj = ComboBoxMobileInterval.SelectedItem
                        If obj Is Nothing Then
                            MsgBox("必须选择一个值！", MsgBoxStyle.Critical)
                            Exit Sub
                        End If
                        ' CInt on the selected item must succeed or the Catch runs, and vehicles
                        ' earlier in the loop have already been sent. BatCount is 0 here when
                        ' batching is off.
                        FrmMain.SendMsgToComm("cmdinterval", deviceId & "," & CStr(CInt(obj)) & "," & CStr(gsm) & "," & CStr(ip) & "," & Trim(node.NodeText) & "," & CStr(BatCount) & "," & CStr(enableTemp))
                    Case Else
                        ' Fields are id, ignition, off/sleep, heartbeat, node text, batch count,
                        ' not-logged-in, emergency and temperature flag. For example, 30, 600 and
                        ' 60 with batching off give "id,30,600,60,name,0,n,e,True", since CStr of
                        ' a Boolean yields True or False.
                        If batEnable Then
                            FrmMain.SendMsgToComm("cmdinterval", deviceId & "," & CStr(gprs) & "," & CStr(gsm) & "," & CStr(ip) & "," & Trim(node.NodeText) & "," & CStr(BatCount) & "," & CStr(noLoginInterval) & "," & CStr(emergencyInterval) & "," & CStr(enableTemp))
                        Else
                            FrmMain.SendMsgToComm("cmdinterval", deviceId & "," & CStr(gprs) & "," & CStr(gsm) & "," & CStr(ip) & "," & Trim(node.NodeText) & ",0," & CStr(noLoginInterval) & "," & CStr(emergencyInterval) & "," & CStr(enableTemp))
                        End If
                End Select

                FrmGisClientNew.CmdLogWrite("向" & node.NodeText & "车台,设置间隔")
                ' The pause spaces the commands between vehicles; DoEvents lets the form repaint,
                ' but the UI thread is still held for delayTime per vehicle.
                System.Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
            ' Cleared only after every checked vehicle was sent, so the OK handler may then set
            ' DialogResult.
            _paraCmdFailed = False
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & "SetTime", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' The permission check comes before the range check: without SetInterval, 20 is refused as
    ''' below 30, and so is -5, with the permission message. With SetInterval, 20 passes, while 0
    ''' and 70000 fail the range of 1 to 65535.
    ''' </summary>
    Function IsIntervalOk(interval As Integer, tipsStr As String) As Boolean
        Try
            If FrmMain.UserInfo.SetInterval = False AndAlso interval < 30 Then
                MsgBox("无权限设置低于30秒", MsgBoxStyle.Critical, GetDisplayTitle())
                IsIntervalOk = False
                Exit Function
            End If
            If interval <= 0 Then
                MsgBox(tipsStr & "时间间隔设置错误", MsgBoxStyle.Critical, GetDisplayTitle())
                IsIntervalOk = False
            ElseIf interval > 65535 Then
                MsgBox(tipsStr & "时间间隔设置错误", MsgBoxStyle.Critical, GetDisplayTitle())
                IsIntervalOk = False
            Else
                IsIntervalOk = True
            End If
        Catch ex As Exception
            ' If anything throws, the function's default result False is returned, so the caller
            ' stops.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsIntervalOk")
        End Try
    End Function

    Private Sub RadioButtonOverSpeed_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonOverSpeed.CheckedChanged
        If RadioButtonOverSpeed.Checked Then
            ShowTab("ClassMyTabPageOverSpeed")
        End If
    End Sub

    ''' <summary>
    ''' Sets the over-speed value and the time it must last on each checked vehicle.
    ''' </summary>
    Private Sub btnOverSpeedOKClick()
        _paraCmdFailed = True
        Try
            ' Both comparisons convert the masked text to a number. Text that does not parse
            ' throws, is shown and logged, and the dialog stays open. Accepted values are 0 to 255.
            If (TextBoxOverSpeed.Text >= 0) And (TextBoxOverSpeed.Text <= 255) Then
                ' The checked list is fetched once before the loop, so the vehicles sent are those
                ' checked when OK was pressed.
                Dim lis As List(Of ClassCheckedNode) = GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                Dim continueTime As Integer = MaskedTextBoxContinueTime.Text
                ' A continue time of 0 is raised to 1, so "80" with 0 entered sends "id,80,1".
                If continueTime = 0 Then continueTime = 1
                For Each node In lis
                    Dim deviceId = node.NodeName
                    ' The speed goes as its trimmed text, not as the number compared above.
                    FrmMain.SendMsgToComm("cmdoverspeed", deviceId & "," & Trim(TextBoxOverSpeed.Text) & "," & CStr(continueTime))
                    FrmGisClientNew.CmdLogWrite("向" & node.NodeText & "车台,设置超速值")
                    System.Threading.Thread.Sleep(delayTime)
                    Application.DoEvents()
                Next
                _paraCmdFailed = False
                Me.Close()
            Else
                MsgBox("超速值设置错误", MsgBoxStyle.Critical, GetDisplayTitle())
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetDisplayTitle())
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "btnOverSpeedOK_Click")
        End Try
    End Sub

    Private Sub RadioButtonSendMsg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonSendMsg.CheckedChanged
        If RadioButtonSendMsg.Checked Then
            ShowTab("ClassMyTabPageSendMsg")
        End If
    End Sub
    ''' <summary>
    ''' Sends one text message to each checked vehicle; an empty message is refused before anything
    ''' is sent.
    ''' </summary>
    Private Sub btnSendMsgOKClick()
        _paraCmdFailed = True
        Try
            If Me.TextBoxSendMsg.Text.Length = 0 Then
                MsgBox("信息长度错误", MsgBoxStyle.Critical, GetDisplayTitle())
                Exit Sub
            End If
            For Each node In GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                Dim deviceId = node.NodeName
                Dim str As String = TextBoxSendMsg.Text
                ' Semicolons and commas are replaced because the comma separates the command's
                ' fields; "a,b;c" is sent as a\\b//c. The log line keeps the original text.
                str = str.Replace(";", "//")
                str = str.Replace(",", "\\")
                FrmMain.SendMsgToComm("cmdsendmsg", deviceId & "," & Trim(str) & ",False")
                FrmGisClientNew.CmdLogWrite("向" & node.NodeText & "车台,发送消息：" & TextBoxSendMsg.Text)
                System.Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
            _paraCmdFailed = False
            Me.Close()
        Catch ex As Exception
            ' Only logged, with no message box, so a failure leaves the dialog open without
            ' telling the user why.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "btnSendMsgOK_Click")
        End Try
    End Sub

    Private Sub RadioButtonCut_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonCut.CheckedChanged
        If RadioButtonCut.Checked Then
            ShowTab("ClassMyTabPageCut")
        End If
    End Sub

    Private Sub RadioButtonModifyMsg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonModifyMsg.CheckedChanged
        If RadioButtonModifyMsg.Checked Then
            ShowTab("ClassMyTabPageModifyMsg")
        End If
    End Sub

    Private Sub RadioButtonModifyID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonModifyID.CheckedChanged
        If RadioButtonModifyID.Checked Then
            ShowTab("ClassMyTabPageModifyID")
        End If
    End Sub

    Private Sub RadioButtonModifyIP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonModifyIP.CheckedChanged
        If RadioButtonModifyIP.Checked Then
            ShowTab("ClassMyTabPageModifyIP")
        End If
    End Sub

    Private Sub RadioButtonPosition_Click(sender As System.Object, e As System.EventArgs) Handles RadioButtonPosition.Click
        ShowTab("ClassMyTabPagePosition")
    End Sub

    Private Sub RadioButtonCompressMode_Click(sender As System.Object, e As System.EventArgs) Handles RadioButtonCompressMode.Click
        ShowTab("ClassMyTabPageCompressMode")
    End Sub

    ''' <summary>A page chosen by its tab selects the command's radio button of the same name, as the radio buttons choose the page.</summary>
    Private Sub TabControlCmdPara_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabControlCmdPara.SelectedIndexChanged
        ' Replacing "ClassMyTabPage" before "TabPage" matters: the other order would turn
        ' "ClassMyTabPageOverSpeed" into "RadioButtonClassMyOverSpeed". In this order it gives
        ' "RadioButtonOverSpeed", and "TabPageSendSms" gives "RadioButtonSendSms".
        If TabControlCmdPara.SelectedTab Is Nothing Then Exit Sub
        Dim rbName As String = "RadioButton" & TabControlCmdPara.SelectedTab.Name.Replace("ClassMyTabPage", "").Replace("TabPage", "")
        ' The search covers nested containers; a page without a matching radio button changes
        ' nothing.
        Dim found() As Control = Me.Controls.Find(rbName, True)
        If found.Length > 0 AndAlso TypeOf found(0) Is RadioButton Then
            CType(found(0), RadioButton).Checked = True
        End If
    End Sub

    Private Sub RadioButtonAutoTakeStart_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonAutoTakeStart.CheckedChanged
        ' The interval and the period are asked only when auto photo starts.
        GroupBoxAutoTakeSel.Visible = RadioButtonAutoTakeStart.Checked
    End Sub

    Private Sub RadioButtonTalk_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonTalk.CheckedChanged
        ' Also runs when this button is unchecked because the query button took over, which is how
        ' the box follows RadioButtonQueryNo.
        SetListenNoEnabled()
    End Sub

    Private Sub RadioButtonSetNo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonSetNo.CheckedChanged
        SetListenNoEnabled()
    End Sub

    Private Sub RadioButtonBackUpCenter_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonBackUpCenter.CheckedChanged
        SetListenNoEnabled()
    End Sub

    ''' <summary>The number goes with listening, talking, setting the number and the backup center (its box and label show then); a query of the number sends none.</summary>
    Private Sub SetListenNoEnabled()
        ' Disabling alone would leave the box shown, so visibility of the box and its label
        ' follows the enabled state.
        MaskedTextBoxListenNo.Enabled = Not RadioButtonQueryNo.Checked
        MaskedTextBoxListenNo.Visible = MaskedTextBoxListenNo.Enabled
        LabelListenNo.Visible = MaskedTextBoxListenNo.Enabled
    End Sub

    Private Sub RadioButtonDisSet_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonDisSet.CheckedChanged
        ' The distance box is usable and shown only while its option is chosen.
        TextBoxDisSet.Enabled = RadioButtonDisSet.Checked
        TextBoxDisSet.Visible = RadioButtonDisSet.Checked
    End Sub

    Private Sub CheckBoxBatch_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxBatch.CheckedChanged
        ' btnintervalClick reads the batch box only when this checkbox is ticked, so the box is
        ' enabled only then.
        TextBoxBatch.Enabled = CheckBoxBatch.Checked
    End Sub

    Private Sub CheckBoxGprs_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxGprs.CheckedChanged
        ' Ticking a query item makes the parameter query the command to send.
        If CheckBoxGprs.Checked Then RadioButtonParaQuery.Checked = True
    End Sub

    Private Sub ComboBoxLowAlertNum_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxLowAlertNum.SelectedIndexChanged
        ' The high threshold stays at or above the low one; "取消" (index 0) cancels both.
        If ComboBoxLowAlertNum.SelectedIndex = 0 Then
            ComboBoxHighAlertNum.SelectedIndex = 0
        ElseIf ComboBoxHighAlertNum.SelectedIndex < ComboBoxLowAlertNum.SelectedIndex AndAlso ComboBoxLowAlertNum.SelectedIndex < ComboBoxHighAlertNum.Items.Count Then
            ComboBoxHighAlertNum.SelectedIndex = ComboBoxLowAlertNum.SelectedIndex
        End If
    End Sub

    Private Sub TextBoxSearchVno_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxSearchVno.TextChanged
        ' A blank or whitespace search leaves the current tree selection as it is.
        If Trim(TextBoxSearchVno.Text).Length > 0 Then
            TreeViewVehicleCtrlSel(Trim(TextBoxSearchVno.Text))
        End If
    End Sub

    Private Sub TreeViewVehicleControl_AfterCheck(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewVehicleControl.AfterCheck
        ' A user's check spreads to the children; the children set here raise AfterCheck with Unknown.
        If e.Action = TreeViewAction.Unknown Then Exit Sub
        WindowsControlLibrary.ModuleGroupTree.TreeViewAfterCheck(e.Node)
        ' A checked vehicle shows the interval page of its kind (Mobile or GPS).
        If e.Node.Checked AndAlso FrmMain.vehiclelist IsNot Nothing AndAlso FrmMain.vehiclelist.ContainsKey(e.Node.Name) Then
            ' Only a check changes the display; unchecking keeps the layout of the last checked
            ' vehicle's type, and a node missing from vehiclelist changes nothing.
            selectedVehicleType = CType(FrmMain.vehiclelist(e.Node.Name), WindowsControlLibrary.ClassVehicleInfo).VehicleType
            ChangeDisplayByVehicleType()
        End If
    End Sub
End Class
