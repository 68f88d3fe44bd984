Imports WindowsControlLibrary

''' <summary>
''' The senders of the command pages of FrmVehicleCtrl that the send button (Buttonparaquery_Click)
''' calls and no other piece holds. Each sends its command with the page's values to every vehicle
''' checked in the tree, as the senders beside it do: "&lt;cmd&gt;,&lt;CenterSN&gt;,&lt;terminal id&gt;,&lt;values&gt;;"
''' through FrmMain.SendMsgToComm, logs it, and waits delayTime between vehicles. The service
''' center answers each with "&lt;cmd&gt;ok" or "&lt;cmd&gt;,&lt;tid&gt;", which FrmMain.DoRecStr logs.
''' </summary>
Partial Public Class FrmVehicleCtrl

    ''' <summary>Sends a command with its values to each checked vehicle.</summary>
    Private Sub SendToCheckedVehicles(ByVal cmd As String, ByVal values As String, ByVal logText As String)
        Try
            For Each node As ClassCheckedNode In GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.Vehicle)
                FrmMain.SendMsgToComm(cmd, node.NodeName & If(values.Length > 0, "," & values, ""))
                FrmGisClientNew.CmdLogWrite("向" & node.NodeText & "车台," & logText)
                System.Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, cmd)
        End Try
    End Sub

    Private Sub btnCutOKClick()
        SendToCheckedVehicles("cmdcut", If(RadioButtonCutOff.Checked, "1", "0"), "断油断电")
    End Sub

    Private Sub btnModifyMsgOKClick()
        SendToCheckedVehicles("cmdmodifymsg", String.Join("/", CStr(NumericUpDownGroupNum.Value), Trim(TextBoxNO1.Text), Trim(TextBoxNO2.Text), Trim(TextBoxNO3.Text), Trim(TextBoxNO4.Text), Trim(TextBoxNO5.Text)), "修改消息")
    End Sub

    Private Sub ButtonModifyIDClick()
        SendToCheckedVehicles("cmdmodifyid", Trim(TextBoxNewID.Text), "修改ID")
    End Sub

    Private Sub btnModifyIPOKClick()
        SendToCheckedVehicles("cmdmodifyip", Trim(TextBoxModifyIP.Text) & "," & Trim(MaskedTextBoxModifyPort.Text), "修改IP")
    End Sub

    Private Sub ButtonCancelAlertClick()
        SendToCheckedVehicles("cmdcancelalert", "", "解除报警")
    End Sub

    Private Sub ButtonStopAlertClick()
        SendToCheckedVehicles("cmdstopalert", Trim(TextBoxStopTime.Text) & "," & CStr(ComboBoxLongTimeStop.SelectedIndex), "屏蔽报警")
    End Sub

    Private Sub ButtonSleepClick()
        SendToCheckedVehicles("cmdsleep", If(RadioButtonEnterSleep.Checked, "1", "0"), "休眠")
    End Sub

    Private Sub ButtonListenClick()
        SendToCheckedVehicles("cmdlisten", GetListenPara(), "监听")
    End Sub

    Private Sub ButtonResetClick()
        SendToCheckedVehicles("cmdreset", "", "重启")
    End Sub

    Private Sub ButtonTakePhotoClick()
        SendToCheckedVehicles("cmdtakephoto", CStr(ComboBoxCamera.SelectedIndex + 1) & "," & GetPhotoQuality(), "拍照")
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
        SendToCheckedVehicles("cmdposition", "", "实时上传坐标")
    End Sub

    Private Sub ButtonCompressOkClick()
        SendToCheckedVehicles("cmdcompress", If(RadioButtonPress.Checked, "1", "0"), "设置压缩方式")
    End Sub

    Private Sub ButtonMsgClick()
        SendToCheckedVehicles("cmdmsg", If(RadioButtonOpenMsg.Checked, "1", "0"), "短信设置")
    End Sub

    Private Sub ButtonAutoTakeOkClick()
        SendToCheckedVehicles("cmdatpset", GetAutoTakePara(), "设置自动拍照")
    End Sub

    Private Sub ButtonTTSClick()
        SendToCheckedVehicles("cmdtts", Trim(TextBoxTTS.Text).Replace(",", "\\").Replace(";", "//"), "TTS播讲")
    End Sub

    Private Sub ButtonACCAlertClick()
        SendToCheckedVehicles("cmdaccalert", If(RadioButtonACCAlertOpen.Checked, "1", "0"), "设置断电报警")
    End Sub

    Private Sub ButtonTransModeOkClick()
        SendToCheckedVehicles("cmdmodeselect", CStr(ComboBoxTransMode.SelectedIndex) & "," & CStr(NumericUpDownModeSelect.Value), "设置透传模式")
    End Sub

    Private Sub ButtonDistanceOkClick()
        SendToCheckedVehicles("cmddistance", GetDistancePara(), "设置行驶补偿")
    End Sub

    Private Sub ButtonUpdateClick()
        SendToCheckedVehicles("cmdupdate", "", "升级车台程序")
    End Sub

    Private Sub ButtonPhoneSetOkClick()
        SendToCheckedVehicles("cmdphoneset", CStr(ComboBoxPhoneSet.SelectedIndex) & "," & CStr(NumericUpDownStorePos.Value) & "," & Trim(TextBoxPhoneNum.Text), "电话设置")
    End Sub

    Private Sub ButtonChannelAlertClick()
        SendToCheckedVehicles("cmdchalert", String.Join(",", CStr(NumericUpDownChannelNum.Value), CStr(ComboBoxLowAlertNum.SelectedIndex), CStr(ComboBoxHighAlertNum.SelectedIndex), CStr(NumericUpDownContinueTime.Value), CStr(ComboBoxChannelAlertMode.SelectedIndex)), "设置通道报警")
    End Sub

    Private Sub ButtonOilAlertClick()
        SendToCheckedVehicles("cmdoilalert", String.Join(",", CStr(ComboBoxOprMode.SelectedIndex), CStr(NumericUpDownOilAlertValue.Value), Trim(TextBoxOilContinueTime.Text)), "设置油量报警")
    End Sub

    Private Sub ButtonAreaAlertClick()
        SendToCheckedVehicles("cmdjzarea", Trim(TextBoxAreaAlert.Text), "设置地理围栏报警")
    End Sub

    Private Sub ButtonDriveLongTimeClick()
        SendToCheckedVehicles("cmddrivelongtime", GetDriveLongTimePara(), "设置连续驾驶")
    End Sub

    Private Sub ButtonLowSpeedAlertClick()
        SendToCheckedVehicles("cmdlowspeedalert", CStr(ComboBoxLowSpeedAlert.SelectedIndex) & "," & Trim(MaskedTextBoxLowSpeed.Text), "设置低速报警")
    End Sub

    Private Sub ButtonSetDistanceOkClick()
        SendToCheckedVehicles("cmdsetdistance", String.Join(",", Trim(MaskedTextBoxSetDistance.Text), Trim(MaskedTextBoxDistanceDriverNotLogin.Text), Trim(MaskedTextBoxDistanceSleep.Text), Trim(MaskedTextBoxDistanceEmergency.Text)), "设置定距上传")
    End Sub

    Private Sub ButtonComControlClick()
        SendToCheckedVehicles("cmdcomcontrol", CStr(ComboBoxComControl.SelectedIndex) & "," & If(CheckBoxComCtrlCancel.Checked, "1", "0"), "串口控制")
    End Sub

    Private Sub ButtonTaxiMsgOkClick()
        SendToCheckedVehicles("cmdtaximsg", String.Join("*", Trim(TextBoxTaxiPhoneNo.Text), Trim(TextBoxTaxiUserName.Text), CStr(ComboBoxTaxiMsgSex.SelectedIndex), Trim(TextBoxTaxiMsgStart.Text), Trim(TextBoxTaxiMsgEnd.Text), Trim(TextBoxDepartLng.Text), Trim(TextBoxDepartLat.Text), Trim(TextBoxDstLng.Text), Trim(TextBoxDstLat.Text), If(CheckBoxTaxiMsgYuYue.Checked, DateTimePickerTaxiMsg.Value.ToString("yyyy-MM-dd HH:mm:ss"), "")), "发送出租车信息")
    End Sub

    Private Sub ButtonGuaiDianClick()
        SendToCheckedVehicles("cmdguaidian", CStr(ComboBoxGuaiDian.SelectedItem), "设置拐点补传")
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

    ''' <summary>Listen page: 1 listen, 2 talk, 3 set the number, 4 query it, 5 backup center; then the number.</summary>
    Private Function GetListenPara() As String
        Dim mode As Integer = 1
        If RadioButtonTalk.Checked Then mode = 2
        If RadioButtonSetNo.Checked Then mode = 3
        If RadioButtonQueryNo.Checked Then mode = 4
        If RadioButtonBackUpCenter.Checked Then mode = 5
        Return mode & "," & Trim(MaskedTextBoxListenNo.Text)
    End Function

    ''' <summary>Photo quality: 1 best to 4 bad.</summary>
    Private Function GetPhotoQuality() As String
        If RadioButtonBest.Checked Then Return "1"
        If RadioButtonBetter.Checked Then Return "2"
        If RadioButtonNormal.Checked Then Return "3"
        Return "4"
    End Function

    ''' <summary>Auto photo: start/end/ask, the interval and the period.</summary>
    Private Function GetAutoTakePara() As String
        Dim mode As String = If(RadioButtonAutoTakeStart.Checked, "1", If(RadioButtonAutoTakeEnd.Checked, "0", "2"))
        Return String.Join(",", mode, CStr(ComboBoxCamera.SelectedIndex + 1), Trim(TextBoxAutoTakeInterval.Text), DateTimePickerAutoTakeStart.Value.ToString("HH:mm:ss"), DateTimePickerAutoTakeEnd.Value.ToString("HH:mm:ss"))
    End Function

    ''' <summary>Distance compensation: 1 set (with the value), 2 query, 3 clear.</summary>
    Private Function GetDistancePara() As String
        If RadioButtonDisQuery.Checked Then Return "2"
        If RadioButtonDisClear.Checked Then Return "3"
        Return "1," & Trim(TextBoxDisSet.Text)
    End Function

    ''' <summary>Continuous driving: 1 set (driving and rest minutes), 2 query, 3 cancel.</summary>
    Private Function GetDriveLongTimePara() As String
        If RadioButtonDriveLongTimeQuery.Checked Then Return "2"
        If RadioButtonDriveLongTimeCancel.Checked Then Return "3"
        Return "1," & Trim(MaskedTextBoxDriveLongTime.Text) & "," & Trim(MaskedTextBoxDriveLongTimeRest.Text)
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
