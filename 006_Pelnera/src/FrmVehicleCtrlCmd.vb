Imports WindowsControlLibrary

''' <summary>
''' The senders of the command pages of FrmVehicleCtrl that the send button (Buttonparaquery_Click)
''' calls and no other piece holds. Each sends its command with the page's values to every vehicle
''' checked in the tree through FrmMain.SendMsgToComm, logs it, and waits delayTime between vehicles.
''' The commands are those of 001's gate to the terminals (ClassNormalGate): the string of
''' ModuleTerminalCommand's builder where it has one, else the EnumCommCmd word with the fields the
''' gate reads for it, "&lt;cmd&gt;,&lt;CenterSN&gt;,&lt;terminal id&gt;,&lt;values&gt;;". The pages of modify
''' message, read photo, light, contrast, saturation, colour, photo test, TTS, channel alert and SMS
''' have no command in 001 and send their own words; the compress page's cmdcompress is built by
''' ModuleTerminalCommand but not read by the gate. The service center answers a command with what
''' FrmMain.DoRecStr logs for it ("&lt;cmd&gt;ok,&lt;tid&gt;", "&lt;cmd&gt;,&lt;tid&gt;" or an AckInfo number).
''' </summary>
Partial Public Class FrmVehicleCtrl

    ''' <summary>Sends a command word with its values to each checked vehicle.</summary>
    Private Sub SendToCheckedVehicles(ByVal cmd As String, ByVal values As String, ByVal logText As String)
        SendToCheckedVehicles(Function(csn, tid, vno) cmd & "," & csn & "," & tid & If(values.Length > 0, "," & values, "") & ";", logText)
    End Sub

    ''' <summary>
    ''' Sends to each checked vehicle the command that build makes of the center's number, the terminal
    ''' id and the plate. A builder of ModuleTerminalCommand gives Nothing for values it refuses: then
    ''' the user is told, nothing more is sent and the dialog stays open, as for a value that throws.
    ''' </summary>
    Private Sub SendToCheckedVehicles(ByVal build As Func(Of Integer, String, String, String), ByVal logText As String)
        Try
            For Each node As ClassCheckedNode In GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                Dim cmdStr As String = build(FrmMain.UserInfo.CenterSN, node.NodeName, Trim(node.NodeText))
                If cmdStr Is Nothing Then
                    MsgBox(logText & "参数错误", MsgBoxStyle.Critical, GetDisplayTitle())
                    _paraCmdFailed = True
                    Exit For
                End If
                FrmMain.SendMsgToComm(cmdStr)
                FrmGisClientNew.CmdLogWrite("向" & node.NodeText & "车台," & logText)
                System.Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetDisplayTitle())
            _paraCmdFailed = True
            My.Application.Log.WriteException(ex, TraceEventType.Critical, logText)
        End Try
    End Sub

    Private Sub btnCutOKClick()
        Dim mode As EnumCmdCutMode = If(RadioButtonCutOff.Checked, EnumCmdCutMode.切断, EnumCmdCutMode.恢复)
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdCut(csn, tid, mode, vno), "断油断电")
    End Sub

    Private Sub btnModifyMsgOKClick()
        SendToCheckedVehicles("cmdmodifymsg", String.Join("/", CStr(NumericUpDownGroupNum.Value), Trim(TextBoxNO1.Text), Trim(TextBoxNO2.Text), Trim(TextBoxNO3.Text), Trim(TextBoxNO4.Text), Trim(TextBoxNO5.Text)), "修改消息")
    End Sub

    Private Sub ButtonModifyIDClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdModifyId(csn, tid, Trim(TextBoxNewID.Text), vno), "修改ID")
    End Sub

    Private Sub btnModifyIPOKClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdModifyIp(csn, tid, Trim(TextBoxModifyIP.Text), vno, CInt(Val(MaskedTextBoxModifyPort.Text))), "修改IP")
    End Sub

    Private Sub ButtonCancelAlertClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdCancelAlert(csn, tid), "解除报警")
    End Sub

    Private Sub ButtonStopAlertClick()
        ' The choices 查询, 设置, 取消 are EnumSetModePara's values in order.
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdStopLongTimeAlert(csn, tid, CInt(Val(TextBoxStopTime.Text)), ComboBoxLongTimeStop.SelectedIndex), "屏蔽报警")
    End Sub

    Private Sub ButtonSleepClick()
        Dim mode As EnumSleepMode = If(RadioButtonEnterSleep.Checked, EnumSleepMode.休眠, EnumSleepMode.唤醒)
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdSleep(csn, tid, mode), "休眠")
    End Sub

    Private Sub ButtonListenClick()
        Dim mode As EnumListenType = GetListenType()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdListen(csn, tid, Trim(MaskedTextBoxListenNo.Text), mode, vno), "监听")
    End Sub

    Private Sub ButtonResetClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdReset(csn, tid), "重启")
    End Sub

    Private Sub ButtonTakePhotoClick()
        ' The photo type is left to the terminal (无), as the alert box's photo command does.
        Dim resolution As EnumPhotoResolution = GetPhotoResolution(RadioButtonBest, RadioButtonBetter, RadioButtonNormal)
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdTakePhoto(csn, tid, EnumMultiMediaEnCodeType2.无, resolution, CByte(ComboBoxCamera.SelectedIndex + 1)), "拍照")
    End Sub

    Private Sub ButtonReadPhotoClick()
        SendToCheckedVehicles("cmdreadphoto", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & Trim(TextBoxPhotoNum.Text), "读取图片")
    End Sub

    Private Sub ButtonLightClick()
        SendToCheckedVehicles("cmdphotolight", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & CStr(NumericUpDownLight.Value), "设置亮度")
    End Sub

    Private Sub ButtonContrastClick()
        SendToCheckedVehicles("cmdphotocontrast", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & CStr(NumericUpDownContrast.Value), "设置对比度")
    End Sub

    Private Sub ButtonSaturationClick()
        SendToCheckedVehicles("cmdphotosaturation", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & CStr(NumericUpDownSaturation.Value), "设置饱和度")
    End Sub

    Private Sub ButtonPhotoColorClick()
        SendToCheckedVehicles("cmdphotocolor", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & CStr(NumericUpDownPhotoColor.Value), "设置色度")
    End Sub

    Private Sub ButtonPhotoTestClick()
        SendToCheckedVehicles("cmdphototest", CStr(ComboBoxCamera.SelectedIndex + 1), "拍照测试")
    End Sub

    Private Sub ButtonPositionClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdPosition(csn, tid), "实时上传坐标")
    End Sub

    Private Sub ButtonCompressOkClick()
        Dim mode As EnumCompressMode = If(RadioButtonPress.Checked, EnumCompressMode.压缩, EnumCompressMode.非压缩)
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdCompress(csn, tid, mode), "设置压缩方式")
    End Sub

    Private Sub ButtonMsgClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdMsg(csn, tid, RadioButtonOpenMsg.Checked), "短信设置")
    End Sub

    Private Sub ButtonAutoTakeOkClick()
        ' 开始 sets, 停止 cancels, 查询 asks; the interval and the period go with each.
        Dim mode As EnumSetModePara = If(RadioButtonAutoTakeStart.Checked, EnumSetModePara.设置或打开, If(RadioButtonAutoTakeEnd.Checked, EnumSetModePara.取消或清零或关闭, EnumSetModePara.查询))
        Dim resolution As EnumPhotoResolution = GetPhotoResolution(RadioButtonAutoTake1, RadioButtonAutoTake2, RadioButtonAutoTake3)
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdAtpOpen(csn, tid, mode, DateTimePickerAutoTakeStart.Value, DateTimePickerAutoTakeEnd.Value, CByte(ComboBoxCamera.SelectedIndex + 1), CByte(Val(TextBoxAutoTakeInterval.Text)), resolution), "设置自动拍照")
    End Sub

    Private Sub ButtonTTSClick()
        SendToCheckedVehicles("cmdtts", Trim(TextBoxTTS.Text).Replace(",", "\\").Replace(";", "//"), "TTS播讲")
    End Sub

    Private Sub ButtonACCAlertClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdAccAlert(csn, tid, RadioButtonACCAlertOpen.Checked), "设置断电报警")
    End Sub

    Private Sub ButtonTransModeOkClick()
        ' The modes 一 to 四 are 1 to 4, as the device models are counted from 1.
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdModeSelect(csn, tid, CByte(ComboBoxTransMode.SelectedIndex + 1), CByte(NumericUpDownModeSelect.Value)), "设置透传模式")
    End Sub

    Private Sub ButtonDistanceOkClick()
        Dim mode As EnumDistanceMode = If(RadioButtonDisSet.Checked, EnumDistanceMode.设置, If(RadioButtonDisClear.Checked, EnumDistanceMode.清零, EnumDistanceMode.查询))
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdDistance(csn, tid, mode, CInt(Val(TextBoxDisSet.Text))), "设置行驶补偿")
    End Sub

    Private Sub ButtonUpdateClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdUpdate(csn, tid), "升级车台程序")
    End Sub

    Private Sub ButtonPhoneSetOkClick()
        ' The gate reads the store position, the mode (打开, 关闭, 查询) and the number.
        Dim modes() As EnumSetModePara = {EnumSetModePara.设置或打开, EnumSetModePara.取消或清零或关闭, EnumSetModePara.查询}
        SendToCheckedVehicles(Function(csn, tid, vno) String.Join(",", "cmdphoneset", csn, tid, CInt(NumericUpDownStorePos.Value), CByte(modes(ComboBoxPhoneSet.SelectedIndex)), Trim(TextBoxPhoneNum.Text)) & ";", "电话设置")
    End Sub

    Private Sub ButtonChannelAlertClick()
        SendToCheckedVehicles("cmdchalert", String.Join(",", CStr(NumericUpDownChannelNum.Value), CStr(ComboBoxLowAlertNum.SelectedIndex), CStr(ComboBoxHighAlertNum.SelectedIndex), CStr(NumericUpDownContinueTime.Value), CStr(ComboBoxChannelAlertMode.SelectedIndex)), "设置通道报警")
    End Sub

    Private Sub ButtonOilAlertClick()
        ' The gate reads the alert value, the time it lasts and the mode (查询, 取消, 开启).
        Dim modes() As EnumSetModePara = {EnumSetModePara.查询, EnumSetModePara.取消或清零或关闭, EnumSetModePara.设置或打开}
        SendToCheckedVehicles(Function(csn, tid, vno) String.Join(",", "cmdoilalert", csn, tid, CInt(NumericUpDownOilAlertValue.Value), Trim(TextBoxOilContinueTime.Text), CByte(modes(ComboBoxOprMode.SelectedIndex))) & ";", "设置油量报警")
    End Sub

    Private Sub ButtonAreaAlertClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdWeiYiAlert(csn, tid, CInt(Val(TextBoxAreaAlert.Text))), "设置地理围栏报警")
    End Sub

    Private Sub ButtonDriveLongTimeClick()
        Dim mode As EnumDriveLongTimeAlertOprMode = If(RadioButtonDriveLongTimeQuery.Checked, EnumDriveLongTimeAlertOprMode.查询, If(RadioButtonDriveLongTimeCancel.Checked, EnumDriveLongTimeAlertOprMode.取消, EnumDriveLongTimeAlertOprMode.设置))
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdDriveLongTimeAlert(csn, tid, mode, CInt(Val(MaskedTextBoxDriveLongTime.Text)), CInt(Val(MaskedTextBoxDriveLongTimeRest.Text))), "设置连续驾驶")
    End Sub

    Private Sub ButtonLowSpeedAlertClick()
        ' The choices 查询, 设置, 取消 are EnumSetModePara's values in order.
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdLowSpdAlert(csn, tid, CInt(Val(MaskedTextBoxLowSpeed.Text)), ComboBoxLowSpeedAlert.SelectedIndex), "设置低速报警")
    End Sub

    Private Sub ButtonSetDistanceOkClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdSetDis(csn, tid, CInt(Val(MaskedTextBoxSetDistance.Text)), vno, CInt(Val(MaskedTextBoxDistanceDriverNotLogin.Text)), CInt(Val(MaskedTextBoxDistanceSleep.Text)), CInt(Val(MaskedTextBoxDistanceEmergency.Text))), "设置定距上传")
    End Sub

    Private Sub ButtonComControlClick()
        SendToCheckedVehicles("cmdcomctrl", CStr(ComboBoxComControl.SelectedIndex) & "," & If(CheckBoxComCtrlCancel.Checked, "1", "0"), "串口控制")
    End Sub

    Private Sub ButtonTaxiMsgOkClick()
        ' The call's number (the page's Tag from SetDepartAddr; none when the page is opened by itself) ends
        ' the values: its cancel and its recording name the call by it.
        SendToCheckedVehicles("cmdtmsg", String.Join("*", Trim(TextBoxTaxiPhoneNo.Text), Trim(TextBoxTaxiUserName.Text), CStr(ComboBoxTaxiMsgSex.SelectedIndex), Trim(TextBoxTaxiMsgStart.Text), Trim(TextBoxTaxiMsgEnd.Text), Trim(TextBoxDepartLng.Text), Trim(TextBoxDepartLat.Text), Trim(TextBoxDstLng.Text), Trim(TextBoxDstLat.Text), If(CheckBoxTaxiMsgYuYue.Checked, DateTimePickerTaxiMsg.Value.ToString("yyyy-MM-dd HH:mm:ss"), ""), If(ClassMyTabPageTaxiMsg.Tag, {""})(0)), "发送出租车信息")
    End Sub

    Private Sub ButtonGuaiDianClick()
        SendToCheckedVehicles(Function(csn, tid, vno) ModuleTerminalCommand.GetCmdGDian(csn, tid, CShort(ComboBoxGuaiDian.SelectedItem)), "设置拐点补传")
    End Sub

    Private Sub ButtonSendSmsClick()
        SendToCheckedVehicles("cmdsendsms", Trim(TextBoxSMS.Text).Replace(",", "\\").Replace(";", "//"), "发短信")
    End Sub

    Private Sub ButtonCorrectTimeClick()
        SendToCheckedVehicles("cmdcorrecttime", CByte(EnumCmdCorrectTimeMode.校时) & "," & ComboBoxCorrect.SelectedIndex, "校时")
    End Sub

    Private Sub ButtonWorkSheetSetClick()
        With UserControlWorkSheet
            Dim day = .GetWorkDayData()(Math.Max(.SelectedWorkDay, 1) - 1)
            SendToCheckedVehicles("cmdcorrecttime", String.Join(",", CByte(EnumCmdCorrectTimeMode.设置工作日作息时间表), CByte(.SetMode), day.WorkDayIndex, day.ToBytesString()), "工时设置")
        End With
    End Sub

    Private Sub ButtonLongTimeWorkModeClick()
        SendToCheckedVehicles("cmdcorrecttime", CByte(EnumCmdCorrectTimeMode.设置追踪器工作模式) & "," & UserControlLongTimeControl.GetParaSet(), "长时间工作模式")
    End Sub

    Private Sub ButtonLedAlertClick()
        SendToCheckedVehicles("cmdledalert", "", "可视电台报警")
    End Sub

    ''' <summary>Listen page: query or set the listening number, listen directly (直接监听号码) or talk (通话).</summary>
    Private Function GetListenType() As EnumListenType
        If RadioButtonQueryNo.Checked Then Return EnumListenType.查询监听号码
        If RadioButtonSetNo.Checked Then Return EnumListenType.设置监听号码
        If RadioButtonTalk.Checked Then Return EnumListenType.直接通话
        Return EnumListenType.设置直接监听
    End Function

    ''' <summary>Photo quality, best to bad, as the resolution from 1024x768 down to 320x240.</summary>
    Private Function GetPhotoResolution(ByVal best As RadioButton, ByVal better As RadioButton, ByVal normal As RadioButton) As EnumPhotoResolution
        If best.Checked Then Return EnumPhotoResolution.R1024_768
        If better.Checked Then Return EnumPhotoResolution.R800_600
        If normal.Checked Then Return EnumPhotoResolution.R640_480
        Return EnumPhotoResolution.R320_240
    End Function
    ''' <summary>
    ''' Fills the taxi message page with a call taken by FormTaxiCall: departure address and
    ''' position, destination, the caller's phone; the message number and the cars wanted go with
    ''' the page (its Tag) for the sender.
    ''' </summary>
    Public Sub SetDepartAddr(ByVal departAddr As String, ByVal departLng As Decimal, ByVal departLat As Decimal,
                             ByVal dstLng As Decimal, ByVal dstLat As Decimal, ByVal callPhone As String,
                             ByVal taxiMsgNo As String, ByVal useCarNum As Integer)
        TextBoxTaxiMsgStart.Text = departAddr
        TextBoxDepartLng.Text = CStr(departLng)
        TextBoxDepartLat.Text = CStr(departLat)
        TextBoxDstLng.Text = CStr(dstLng)
        TextBoxDstLat.Text = CStr(dstLat)
        TextBoxTaxiPhoneNo.Text = callPhone
        ClassMyTabPageTaxiMsg.Tag = New Object() {taxiMsgNo, useCarNum}
    End Sub
End Class
