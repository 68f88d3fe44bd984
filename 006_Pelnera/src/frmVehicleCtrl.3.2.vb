' Turns the parameter tabs of the vehicle-control dialog into commands for every vehicle checked
' in the tree. A button click picks a handler by the selected tab's name and checks the current
' user's permissions for some tabs first. Each handler validates its inputs, builds a
' comma-separated payload for every checked car node, passes it to frmMain.SendMsgToComm, writes a
' command-log line and pauses delayTime between vehicles. The click routine and the handlers share
' _paraCmdFailed: a handler sets it on entry and clears it only after all sends, so the dialog
' closes with OK only on success. Radio buttons switch the visible tab.
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports CommonDll
Imports CommonDll.ClassDataConverter
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleEnum
Imports NetLibrary.Net
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ClassDelegate
Imports WindowsControlLibrary.ClassGridViewCommCtrl
Imports WindowsControlLibrary.ModuleCarHis
Imports WindowsControlLibrary.ModuleGroupTree
Imports WindowsControlLibrary.MyControls

Partial Public Class FrmVehicleCtrl
    Inherits YWinForm

    ''' <summary>
    ''' True while a handler's command has not finished. A validation exit or a caught exception
    ''' leaves it set, and Buttonparaquery_Click reads it to decide whether to close the dialog.
    ''' </summary>
    Private _paraCmdFailed As Boolean

    Private Sub Buttonparaquery_Click(sender As Object, e As EventArgs) Handles ButtonParaQuery.Click
        With UserInfo
            Dim stepTitle = "您没有此权限"
            ' Cleared before dispatch so that a handler which never touches the flag counts as a
            ' success. The handlers shown here set it to True themselves on entry.
            _paraCmdFailed = False

            ' Dispatch matches the tab page's Name property. A renamed page falls to Case Else,
            ' which exits without sending anything or closing the dialog.
            Select Case TabControlCmdPara.SelectedTab.Name
                Case "ClassMyTabPageParaQuery"
                    Call ButtonparaqueryClick()
                Case "ClassMyTabPageSetInterval"
                    Call btnintervalClick()
                Case "ClassMyTabPageOverSpeed"
                    Call btnOverSpeedOKClick()
                Case "ClassMyTabPageSendMsg"
                    Call btnSendMsgOKClick()
                Case "ClassMyTabPageCut"
                    ' Five tabs are gated by UserInfo flags. A refusal exits before the close at
                    ' the end of the routine, so no command is sent and the dialog stays open.
                    If .AllowCut Then
                        Call btnCutOKClick()
                    Else
                        MsgBox(stepTitle)
                        Exit Sub
                    End If
                Case "ClassMyTabPageModifyMsg"
                    Call btnModifyMsgOKClick()
                Case "ClassMyTabPageModifyID"
                    If .ModifyId Then
                        Call ButtonModifyIDClick()
                    Else
                        MsgBox(stepTitle)
                        Exit Sub
                    End If
                Case "ClassMyTabPageModifyIP"
                    If .ModifyIP Then
                        Call btnModifyIPOKClick()
                    Else
                        MsgBox(stepTitle)
                        Exit Sub
                    End If
                Case "ClassMyTabPageCancelAlert"
                    Call ButtonCancelAlertClick()
                Case "ClassMyTabPageStopAlert"
                    Call ButtonStopAlertClick()
                Case "ClassMyTabPageSleep"
                    Call ButtonSleepClick()
                Case "ClassMyTabPageListen"
                    Call ButtonListenClick()
                Case "ClassMyTabPageReset"
                    Call ButtonResetClick()
                Case "ClassMyTabPageTakePhoto"
                    If .ManualTakePhoto Then
                        Call ButtonTakePhotoClick()
                    Else
                        MsgBox(stepTitle)
                        Exit Sub
                    End If
                Case "ClassMyTabPageReadPhoto"
                    Call ButtonReadPhotoClick()
                Case "ClassMyTabPageLight"
                    Call ButtonLightClick()
                Case "ClassMyTabPageContrast"
                    Call ButtonContrastClick()
                Case "ClassMyTabPageSaturation"
                    Call ButtonSaturationClick()
                Case "ClassMyTabPagePhotoColor"
                    Call ButtonPhotoColorClick()
                Case "ClassMyTabPagePhotoTest"
                    Call ButtonPhotoTestClick()
                Case "ClassMyTabPagePosition"
                    Call ButtonPositionClick()
                Case "ClassMyTabPageCompressMode"
                    Call ButtonCompressOkClick()
                Case "ClassMyTabPageMsg"
                    Call ButtonMsgClick()
                Case "ClassMyTabPageAutoTake"
                    If .AutoTakePhoto Then
                        Call ButtonAutoTakeOkClick()
                    Else
                        MsgBox(stepTitle)
                        Exit Sub
                    End If
                Case "ClassMyTabPageTTS"
                    Call ButtonTTSClick()
                Case "ClassMyTabPageACCAlert"
                    Call ButtonACCAlertClick()
                Case "ClassMyTabPageTransMode"
                    Call ButtonTransModeOkClick()
                Case "ClassMyTabPageDistance"
                    Call ButtonDistanceOkClick()
                Case "ClassMyTabPageUpdate"
                    Call ButtonUpdateClick()
                Case "ClassMyTabPagePhoneSet"
                    Call ButtonPhoneSetOkClick()
                Case "ClassMyTabPageChannelAlert"
                    Call ButtonChannelAlertClick()
                Case "ClassMyTabPageOilAlert"
                    Call ButtonOilAlertClick()
                Case "ClassMyTabPageWeiYiAlert"
                    Call ButtonAreaAlertClick()
                Case "ClassMyTabPageDriveLongTime"
                    Call ButtonDriveLongTimeClick()
                Case "ClassMyTabPageLowSpeedAlert"
                    Call ButtonLowSpeedAlertClick()
                Case "ClassMyTabPageSetDistance"
                    Call ButtonSetDistanceOkClick()
                Case "ClassMyTabPageComControl"
                    Call ButtonComControlClick()
                Case "ClassMyTabPageTaxiMsg"
                    Call ButtonTaxiMsgOkClick()
                Case "TabPageGuaiDian"
                    Call ButtonGuaiDianClick()
                Case "TabPageSendSms"
                    Call ButtonSendSmsClick()
                Case "TabPageCorrectTime"
                    Call ButtonCorrectTimeClick()
                Case "TabPageWorkSheetSet"
                    Call ButtonWorkSheetSetClick()
                Case "TabPageLongTimeWorkMode"
                    Call ButtonLongTimeWorkModeClick()
                Case "TabPageLedAlert"
                    Call ButtonLedAlertClick()
                Case Else
                    Exit Sub
            End Select

            End With
        If _paraCmdFailed Then Exit Sub
        ' Reached when the command was handled. A refused permission, a tab with no Case, or a
        ' failed check in a handler that sets _paraCmdFailed leaves the dialog open.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Sends one query sub-command to each checked vehicle, passing the vehicle id as its own
    ''' argument rather than inside a comma string. queryStr is only text appended to the log line.
    ''' An exception ends the loop, so vehicles after the failing one are skipped, and the error is
    ''' logged without a message box.
    ''' </summary>
    Public Sub QuerySend(subCmd As Integer, queryStr As String)
        Try
            Dim list = GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.CarNode)
            For Each vehicleNode In list
                Dim vid = vehicleNode.NodeName
                frmMain.SendMsgToComm("cmdquery", subCmd.ToString, vid)
                _frmGisClientNew.CmdLogWrite("向" & vehicleNode.NodeText & queryStr)
            Next

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "QuerySend")

        End Try
    End Sub

    Private Sub btnintervalClick()
        ' Set before validation so that any early Exit Sub, or an exception caught below, keeps
        ' the dialog open.
        _paraCmdFailed = True
        Try
        Dim isBatch = CheckBoxBatch.Checked
        Dim inter3 As Integer
        ' The batch count is read only in batch mode; otherwise inter3 keeps its default of 0.
        ' Non-numeric text in any box makes CInt throw, which the Catch reports with the suffix
        ' "SetTime".
        If isBatch Then
            If TextBoxBatch.Text.Length = 0 Then
                MsgBox("请输入批数量!", MsgBoxStyle.Critical, appDisplayTitle)
                Exit Sub
            End If
            inter3 = CInt(Trim(TextBoxBatch.Text))
        End If
            Dim interval1 As Integer = CInt(Trim(TextBoxGPRS.Text))
            Dim interval2 As Integer = CInt(Trim(TextBoxGSM.Text))
            Dim interval4 As Integer = CInt(Trim(TextBoxNet.Text))
        Dim interval5 = CInt(MaskedTextBoxDriverNotLoginInterval.Text)
        Dim interval6 = CInt(MaskedTextBoxEmergencyInterval.Text)
        Dim accWorkTempControl = CheckBoxTempControl.Checked
        ' The checks run in order: ignition, engine-off or sleep, heartbeat, driver not logged in,
        ' emergency. The first failure shows its message and stops, so one click shows at most one
        ' error. The ignition value is checked even when every selected vehicle is a video type
        ' and never receives it.
        Dim isIntervalOk = Me.IsIntervalOk(interval1, "点火")
        If Not isIntervalOk Then Exit Sub
        isIntervalOk = Me.IsIntervalOk(interval2, "熄火或休眠")
        If Not isIntervalOk Then Exit Sub
        isIntervalOk = Me.IsIntervalOk(interval4, "心跳")
        If Not isIntervalOk Then Exit Sub
        isIntervalOk = Me.IsIntervalOk(interval5, "驾驶员未登录")
        If Not isIntervalOk Then Exit Sub
        isIntervalOk = Me.IsIntervalOk(interval6, "紧急报警")
        If Not isIntervalOk Then Exit Sub
            Dim list = GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.CarNode)
            For Each mynote In list
                Dim vid = mynote.NodeName
            ' The vehicle type comes from the node's tooltip text, so the payload layout depends
            ' on how the tree was populated.
            Dim vehicleType = GetNodeTypeFromToolTipText(mynote)
            Select Case vehicleType
                Case EnumCarTypeCn.视频
                    Dim item1 = ComboBoxMobileInterval.SelectedItem
                    If item1 Is Nothing Then
                        MsgBox("必须选择一个值！", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                    ' Video vehicles get the combo box value in place of the ignition interval and
                    ' a seven-field payload with no driver or emergency intervals. For example,
                    ' vid 1001, combo 15, interval2 60, heartbeat 120, node "A", no batch and
                    ' temperature control off give "1001,15,60,120,A,0,False". An empty combo
                    ' exits mid-loop: vehicles already processed keep their command and the dialog
                    ' stays open.
                    Dim videoInterval1 = CInt(item1)
                    frmMain.SendMsgToComm("cmdinterval",
                        vid & "," & videoInterval1 & "," & interval2 & "," & interval4 & "," & Trim(mynote.NodeText) & "," & inter3 & "," & accWorkTempControl)
                Case Else
                    ' Other vehicles get nine fields. The batch count is sent only in batch mode,
                    ' otherwise a literal 0, which equals inter3's default. For example,
                    ' "1002,30,60,120,B,0,30,10,True".
                    If isBatch Then
                            frmMain.SendMsgToComm("cmdinterval",
                        vid & "," & interval1 & "," & interval2 & "," & interval4 & "," & Trim(mynote.NodeText) & "," & inter3 & "," & interval5 & "," & interval6 & "," & accWorkTempControl)
                        Else
                            frmMain.SendMsgToComm("cmdinterval",
                        vid & "," & interval1 & "," & interval2 & "," & interval4 & "," & Trim(mynote.NodeText) & ",0," & interval5 & "," & interval6 & "," & accWorkTempControl)
                    End If
            End Select

                _frmGisClientNew.CmdLogWrite("向" & mynote.NodeText & "车台,设置间隔")
                ' The sleep spaces the commands by delayTime for each vehicle. DoEvents lets the
                ' form repaint between sends, which also means it can handle other input while the
                ' loop runs.
                Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
            _paraCmdFailed = False
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message & "SetTime", MsgBoxStyle.Critical, appDisplayTitle)

        End Try
    End Sub


    ''' <summary>
    '''  true 有效范围
    ''' </summary>
    Public Function IsIntervalOk(interval As Integer, tipsStr As String) As Boolean
        Try
            ' Without SetInterval permission, any value under 30 seconds gets the permission
            ' message, and this check catches zero and negatives before the range check does. For
            ' example, 20 is refused for such a user but accepted for a permitted one; 0 gives the
            ' permission message to the first and the range message to the second.
            If Not UserInfo.SetInterval Then
                If interval < 30 Then
                    MsgBox("无权限设置低于30秒", MsgBoxStyle.Critical, appDisplayTitle)
                    Return False
                End If
            End If
            If interval <= 0 Then
                MsgBox(tipsStr + "时间间隔设置错误", MsgBoxStyle.Critical, appDisplayTitle)
                Return False
            End If
            ' The valid range is 1 to 65535, the largest value an unsigned 16-bit field holds.
            If interval > 65535 Then
                MsgBox(tipsStr + "时间间隔设置错误", MsgBoxStyle.Critical, appDisplayTitle)
                Return False
            End If
            Return True
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "IsIntervalOk")

        End Try
        ' Reached only after an exception, so a failure inside the checks counts as an invalid
        ' interval.
        Return False
    End Function


    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking. The guard lets only the newly checked
    ''' button switch the tab; the other radio handlers follow the same pattern.
    ''' </summary>
    Private Sub RadioButtonOverSpeed_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonOverSpeed.CheckedChanged
        If RadioButtonOverSpeed.Checked Then
            ShowTab("ClassMyTabPageOverSpeed")
        End If
    End Sub

    Private Sub btnOverSpeedOKClick()
        _paraCmdFailed = True
        Try
            ' Accepts 0..255 inclusive. CDbl allows decimals such as 80.5, which are sent as typed
            ' after trimming. Non-numeric text throws, is logged and is shown to the user.
            If CDbl(TextBoxOverSpeed.Text) >= 0 And CDbl(TextBoxOverSpeed.Text) <= 255 Then
            Else
                MsgBox("超速值设置错误", MsgBoxStyle.Critical, appDisplayTitle)
                Exit Sub
            End If
            Dim list = GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.CarNode)
            ' Empty or non-numeric masked text throws here and goes to the Catch. A duration of 0
            ' is sent as 1.
            Dim continueTime = CInt(MaskedTextBoxContinueTime.Text)
            If continueTime = 0 Then
                continueTime = 1
            End If
            For Each mynote In list
                Dim vid = mynote.NodeName
                ' The speed is sent as the trimmed text, not the parsed number, so "080" reaches
                ' the vehicle unchanged.
                frmMain.SendMsgToComm("cmdoverspeed", vid & "," & Trim(TextBoxOverSpeed.Text) & "," & continueTime)
                _frmGisClientNew.CmdLogWrite("向" & mynote.NodeText & "车台,设置超速值")
                Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
            _paraCmdFailed = False
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
            WriteException(ex, TraceEventType.Critical, "btnOverSpeedOK_Click")

        End Try
    End Sub

    Private Sub RadioButtonSendMsg_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSendMsg.CheckedChanged
        If RadioButtonSendMsg.Checked Then
            ShowTab("ClassMyTabPageSendMsg")
        End If
    End Sub

    Private Sub btnSendMsgOKClick()
        _paraCmdFailed = True
        Try
            ' Only empty text is refused. Whitespace-only text passes and becomes an empty field
            ' after Trim.
            If TextBoxSendMsg.Text.Length = 0 Then
                MsgBox("信息长度错误", MsgBoxStyle.Critical, appDisplayTitle)
                Exit Sub
            End If
            Dim list = GetCheckedTreeNode(TreeViewVehicleControl, EnumCheckedNodeType.CarNode)
            For Each mynote In list
                Dim vid = mynote.NodeName
                Dim text = TextBoxSendMsg.Text
                ' The payload joins its fields with commas, so semicolons and commas are replaced
                ' first; an unreplaced comma would add fields. For example, "hi, go;now" becomes
                ' "hi\\ go//now". The log line keeps the original text.
                text = text.Replace(";", "//")
                text = text.Replace(",", "\\")
                ' The third field is always the literal "False".
                frmMain.SendMsgToComm("cmdsendmsg", vid & "," & Trim(text) & ",False")
                _frmGisClientNew.CmdLogWrite("向" & mynote.NodeText & "车台,发送消息：" & TextBoxSendMsg.Text)
                Threading.Thread.Sleep(delayTime)
                Application.DoEvents()
            Next
            _paraCmdFailed = False
            Me.Close()
        Catch ex As Exception
            ' Exceptions here are only logged, with no message box. The flag stays set, so the
            ' dialog remains open.
            WriteException(ex, TraceEventType.Critical, "btnSendMsgOK_Click")

        End Try
    End Sub

    Private Sub RadioButtonCut_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCut.CheckedChanged
        If RadioButtonCut.Checked Then
            ShowTab("ClassMyTabPageCut")
        End If
    End Sub

    Private Sub RadioButtonModifyMsg_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonModifyMsg.CheckedChanged
        If RadioButtonModifyMsg.Checked Then ShowTab("ClassMyTabPageModifyMsg")
    End Sub


    Private Sub RadioButtonModifyID_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonModifyID.CheckedChanged
        If RadioButtonModifyID.Checked Then
            ShowTab("ClassMyTabPageModifyID")
        End If
    End Sub

    Private Sub RadioButtonModifyIP_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonModifyIP.CheckedChanged
        If RadioButtonModifyIP.Checked Then
            ShowTab("ClassMyTabPageModifyIP")
        End If
    End Sub

End Class
