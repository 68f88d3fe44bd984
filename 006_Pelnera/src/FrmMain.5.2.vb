' Builds the main form's outgoing command strings and handles its menu clicks. Each send helper
' joins a command name, UserInfo.CenterSN and the caller's fields with commas, ends the string
' with ";", adds it to the shared sendCmdSyn list and switches on TimerSendCmdSyn. Menu handlers
' open other forms in a few repeated ways. Docked forms are shown in DockPanelMain only while
' their handle is not yet created. FrmVehicleCtrl is set to a tab group, a page and a radio button
' before it is shown. Map commands are passed on to _frmGisClientNew and its GMapMain control.
Imports System.Threading
Imports System.Collections.Generic
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Imports CommonDll

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>发送指令
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal myTid As String, ByVal param1 As Integer, ByVal param2 As DateTime, ByVal param3 As String)
        ' Values are joined as they are, with no escaping. A "," or ";" inside any argument adds
        ' or ends fields in the queued string. If sendCmdSyn is Nothing, the Add throws, and the
        ' error goes to the message box below.
        Try
            ' Example: sendCmd "pos", CenterSN "C1", myTid "T9", param1 5, param3 "x" gives
            ' "pos,C1,T9,5,<date>,x;". The Integer and the DateTime are turned into text by VB's
            ' own string conversion. For the date this follows the current culture's format.
            Dim sendCmdstr_TElephoneNum As String = sendCmd & "," & UserInfo.CenterSN & "," & myTid & "," & param1 & "," & param2 & "," & param3 & ";"

            ' The command is only queued here, not sent. Turning the timer on after the Add means
            ' the new entry is already in the list when the timer next ticks.
            sendCmdSyn.Add(sendCmdstr_TElephoneNum)
            Me.TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            ' The "SENDMSGTOCOMM2" suffix tells which overload failed, since all of them show the
            ' same kind of message box.
            MsgBox(ex.Message & "SENDMSGTOCOMM2", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
    ''' <summary>
    ''' 发送指令
    ''' </summary>
    ''' <param name="sendCmd">自定义指令</param>
    ''' <param name="subCmd">指令类型+指令值</param>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal subCmd As String, ByVal sendStr As String)
        ' The fields are written in a different order from the parameters: sendStr comes right
        ' after the center number and subCmd comes last. Example: ("cmd", "3,1", "T9") gives
        ' "cmd,C1,T9,3,1;". Here subCmd carries its own comma, so it makes two fields.
        Try
            Dim sendCmdstr_TElephoneNum As String = sendCmd & "," & UserInfo.CenterSN & "," & sendStr & "," & subCmd & ";"

            sendCmdSyn.Add(sendCmdstr_TElephoneNum)
            Me.TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            ' The "SENDMSGTOCOMM3" suffix marks a failure in the three-string overload.
            MsgBox(ex.Message & "SENDMSGTOCOMM3", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
    ''' <summary>
    ''' 发送指令,不需要TelNum
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal subCmd As Integer, ByVal val As String, ByVal sendStr As String)
        ' Layout is command, center, sendStr, then the Integer subCmd and then val. Example:
        ' ("cmd", 7, "on", "T9") gives "cmd,C1,T9,7,on;".
        Try
            Dim sendCmdstr_TElephoneNum As String = sendCmd & "," & UserInfo.CenterSN & "," & sendStr & "," & subCmd & "," & val & ";"

            sendCmdSyn.Add(sendCmdstr_TElephoneNum)
            Me.TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            ' The "SENDMSGTOCOMM4" suffix marks a failure in the overload that takes an Integer
            ' subCmd.
            MsgBox(ex.Message & "SENDMSGTOCOMM4", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub

    Private Sub ToolStripMenuItemRegVehicle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRegVehicle.Click
        ' Uses the default instance of FrmRegVehicle. ShowDialog is called only when that instance
        ' is not Created, so the dialog is never reopened over itself.
        With FrmRegVehicle
            .StartPosition = FormStartPosition.CenterScreen
            If Not (.Created) Then
                .ShowDialog()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The timer is not stopped here. If closing is cancelled, each later tick tries to close the
    ''' form again.
    ''' </summary>
    Private Sub TimerClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerClose.Tick
        Try
            CloseMe()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
    Private Sub ToolStripMenuItemGroupManager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemGroupManager.Click
        Try
            ' The group manager is shown modeless and owned by this form, so it stays above it.
            ' Errors are logged, not shown.
            frmGroupManager.Show(Me)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemGroupManager_Click")
        End Try
    End Sub

    Private Sub ToolStripMenuItemOnlineUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemOnlineUpdate.Click
        Try
            ' The bare file name is found through the process's working directory and search path.
            ' If it can't be started, the user sees one general message and the exception detail
            ' is dropped.
            Process.Start("AutoUpdate.exe")
        Catch ex As Exception
            MsgBox("升级过程有错误！", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub

    Private Sub 更新日志ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 更新日志ToolStripMenuItem.Click
        With frmUpdateLog
            ' This is the docking pattern used all through this form. Set ShowHint and show the
            ' form in DockPanelMain only the first time. Once the handle exists, a later click
            ' does nothing.
            If Not .IsHandleCreated Then
                .ShowHint = DockState.Document
                .Show(DockPanelMain)
            End If
        End With
    End Sub
    Public Sub CloseMe()
        Try
            Close()
        Catch ex As Exception
            ' A failed Close is written to the GIS client's system log, not shown to the user.
            _frmGisClientNew.SystemLogWrite(ex.Message & "Closeme")
        End Try
    End Sub

    Private Sub ToolStripMenuItemDistanceReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemDistanceReport.Click
        Try
            With FormReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemDistanceReport_Click")
        End Try
    End Sub

    Private Sub 点名ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 点名ToolStripMenuItem.Click
        With FrmPosition
            ' Caption and CmdType are set before Show, so FrmPosition already has the roll-call
            ' command kind when it appears.
            .Text = "点名"
            .CmdType = EnumCommCmd.点名
            .Show(Me)
        End With
    End Sub

    Private Sub 参数查询ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 参数查询ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .Show(Me)
            ' The parameter-query page is chosen only when its radio button is already checked.
            ' Otherwise the form opens on whatever page it had before.
            If .RadioButtonParaQuery.Checked Then
                .ShowTab("ClassMyTabPageParaQuery")
            End If
        End With

    End Sub

    Private Sub 参数设置ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 参数设置ToolStripMenuItem.Click
        With FrmSystemConfig
            .Show(Me)
        End With
    End Sub

    Private Sub 设置时间间隔ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 设置时间间隔ToolStripMenuItem.Click
        ' Same sequence for every custom-command menu item: name the tab group with
        ' ShowTabForMenu, name the page with ShowTab, check the matching radio button, and only
        ' then Show. The form is fully set up before it becomes visible.
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageSetInterval")
            .RadioButtonSetInterval.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 设置超速报警ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 设置超速报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageOverSpeed")
            .RadioButtonOverSpeed.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 取消报警ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageCancelAlert")
            .RadioButtonCancelAlert.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 断油断电ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 断油断电ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageCut")
            .RadioButtonCut.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 修改车台IDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 修改车台IDToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyID")
            .RadioButtonModifyID.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 修改车台IPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 修改车台IPToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyIP")
            .RadioButtonModifyIP.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 发送信息ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 发送信息ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageSendMsg")
            .RadioButtonSendMsg.Checked = True
            .Show(Me)
        End With

    End Sub
    Private Sub 停车报警ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 停车报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageStopAlert")
            .RadioButtonStopAlert.Checked = True
            .Show(Me)
        End With

    End Sub

    ''' <summary>
    ''' Same custom-command sequence, for the page that edits fixed messages.
    ''' </summary>
    Private Sub 修改固定消息ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyMsg")
            .RadioButtonModifyMsg.Checked = True
            .Show(Me)
        End With

    End Sub


    ''' <summary>
    ''' FrmChangePwd is also used to change the user name. The caption, prompt label and
    ''' UseSystemPasswordChar set which one it is. Here the input is masked for a password. A new
    ''' instance is made and shown modally on each click.
    ''' </summary>
    Private Sub ToolStripMenuItemChangePwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemChangePwd.Click
        Try
            Dim frmPWD As New FrmChangePwd

            frmPWD.Text = "修改密码"
            frmPWD.LabelChangePWD.Text = "请输入新密码："
            frmPWD.MaskedTextBoxNewPWD.UseSystemPasswordChar = True
            frmPWD.ShowDialog()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemChangePwd_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Photo viewer is docked as a document the first time only, following the usual
    ''' IsHandleCreated check.
    ''' </summary>
    Private Sub 查看图像ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmPhoto
            If Not .IsHandleCreated Then
                .ShowHint = DockState.Document
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The camera items follow the custom-command sequence, but name the "ClassMyTabPageCameraCmd"
    ''' group. Each one picks its own page and radio button before showing FrmVehicleCtrl.
    ''' </summary>
    Private Sub AAAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageTakePhoto")
            .RadioButtonTakePhoto.Checked = True
            .Show(Me)
        End With

    End Sub

    Private Sub 读取图片ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageReadPhoto")
            .RadioButtonReadPhoto.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 测试ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPagePhotoTest")
            .RadioButtonPhotoTest.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整饱和度ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageSaturation")
            .RadioButtonSaturation.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整色度ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPagePhotoColor")
            .RadioButtonPhotoColor.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整对比度ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageContrast")
            .RadioButtonContrast.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整亮度ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageLight")
            .RadioButtonLight.Checked = True
            .Show(Me)
        End With
    End Sub


    Private Sub ToolStripMenuItemMoreCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMoreCmd.Click
        Try
            With FrmVehicleCtrl
                ' A form that is already visible is shown without an owner. A hidden one is shown
                ' with this form as owner. Any exception is swallowed without notice.
                If .Visible = True Then
                    .Show()
                Else
                    .Show(Me)
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripMenuItemTrAck_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTrAck.Click
        With FrmTrack
            ' InitVehicleList runs on every click with the current vehiclelist, even when the
            ' track form is already open. Only the docking step is limited to the first time.
            .InitVehicleList(vehiclelist)
            If Not .IsHandleCreated Then
                .ShowHint = DockState.Document
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItem1VehicleList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1VehicleList.Click
        With FormVehicleTree
            If Not .IsHandleCreated Then
                ' Vehicle tree goes to the left edge as an auto-hide panel, not as a document tab.
                .ShowHint = DockState.DockLeftAutoHide
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMonitor.Click
        If Not _frmGisClientNew.IsHandleCreated Then
        End If
    End Sub


    Public Sub ClearConfig()
        ' Resets the server IP to an empty string and the port to 0 through iniManager. The third
        ' argument is empty for both entries.
        iniManager.WriteIni(EnumINI.serverIP, "", "")
        iniManager.WriteIni(EnumINI.serverPort, 0, "")
    End Sub


    ''' <summary>
    ''' Each tick queues one advertisement request, so the timer interval sets how often it is asked
    ''' for.
    ''' </summary>
    Private Sub TimerGetAdv_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerGetAdv.Tick
        CmdGetAdv()
    End Sub
    Public Sub CmdGetAdv()
        ' Calls the two-string SendMsgToComm overload with the command name "getadv" and an empty
        ' second field. The console line traces each request.
        SendMsgToComm("getadv", "")
        Console.WriteLine("getadv")

    End Sub

    Private Sub 放大ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 放大ToolStripMenuItem.Click
        ' The zoom-in, zoom-out, pan and distance tools act on the GIS client's GMapMain control,
        ' not on a map owned by this form.
        ZoomInCursor(_frmGisClientNew.GMapMain)
    End Sub

    Private Sub 缩小ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 缩小ToolStripMenuItem.Click
        ZoomOutCursor(_frmGisClientNew.GMapMain)
    End Sub

    Private Sub 平移ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 平移ToolStripMenuItem.Click
        Pan(_frmGisClientNew.GMapMain)

    End Sub

    Private Sub 箭头ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 箭头ToolStripMenuItem.Click

        ' Arrow, line, point, text, select, layer, view, print and export commands are handed
        ' straight to _frmGisClientNew. This form keeps no map state of its own.
        _frmGisClientNew.Arrow()
    End Sub


    Private Sub 居中ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub 增加线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 增加线ToolStripMenuItem.Click
        _frmGisClientNew.AddLine()
    End Sub

    Private Sub 增加点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 增加点ToolStripMenuItem.Click
        _frmGisClientNew.AddPoint()
    End Sub

    Private Sub 测距ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 测距ToolStripMenuItem.Click
        With _frmGisClientNew
            DisDistance(.GMapMain)
        End With
    End Sub

    Private Sub 加文字ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 加文字ToolStripMenuItem.Click
        _frmGisClientNew.AddText()
    End Sub

    Private Sub 选择ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _frmGisClientNew.SelectTool()
    End Sub

    Private Sub 图层配置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _frmGisClientNew.ShowMapDialog()

    End Sub

    Private Sub 显示全图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示全图ToolStripMenuItem.Click
        _frmGisClientNew.ShowEntireMap()
    End Sub

    Private Sub 导出地图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 导出地图ToolStripMenuItem.Click
        _frmGisClientNew.ExportMap()
    End Sub

    Private Sub 打印地图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打印地图ToolStripMenuItem.Click
        _frmGisClientNew.PrintMap()
    End Sub

    Private Sub 区域查车ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 区域查车ToolStripMenuItem.Click
        ' Area vehicle search starts with a rectangle cursor type on the GIS client.
        _frmGisClientNew.SearchRect(EnumCursorType.rectangle)
    End Sub

    Private Sub 保存视图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存视图ToolStripMenuItem.Click
        _frmGisClientNew.SaveView()
    End Sub

    Private Sub 删除视图ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除视图ToolStripMenuItem.Click
        _frmGisClientNew.DeleteView()
    End Sub


    Private Sub 实时监控工具条ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemGisMonitor.Click
        ' The monitor toolbar's visibility follows the menu item's Checked value as it stands when
        ' the click is handled.
        _frmGisClientNew.ToolStripGisMonitor.Visible = ToolStripMenuItemGisMonitor.Checked
    End Sub

    Private Sub 扩展统计ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 扩展统计ToolStripMenuItem.Click
        Try
            ' Fuel report opens as a document tab the first time only. Errors are logged under
            ' this handler's name.
            With FormOilReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "扩展统计ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Vehicle status is docked on the left, fixed rather than auto-hide.
        With FormVehicleStatus
            If Not .IsHandleCreated Then
                .ShowHint = DockState.DockLeft
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemModiUserName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemModiUserName.Click

        Try
            ' Same dialog as the password change, with unmasked input for a user name.
            Dim frmPWD As New FrmChangePwd

            frmPWD.Text = "修改用户名"
            frmPWD.LabelChangePWD.Text = "请输入新用户名："
            frmPWD.MaskedTextBoxNewPWD.UseSystemPasswordChar = False
            frmPWD.ShowDialog()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemModiUserName_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Errors here are written to the GIS client's system log with the "SendToComm" tag.
    ''' </summary>
    Public Sub SendToCommSyn(ByVal sendCmdStr As String)
        Try
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message & "SendToComm")
        End Try
    End Sub


    Public Sub SendMsgToCommSave(ByVal sendCmd As String, ByVal sendStr As String)
        ' Builds "cmd,center,sendStr;". Example: ("save", "abc") gives "save,C1,abc;". Unlike the
        ' SendMsgToComm overloads there is no Try here, so a failure such as a Nothing sendCmdSyn
        ' reaches the caller.
        Dim sendCmdStr As String = sendCmd & "," & UserInfo.CenterSN & "," & sendStr & ";"
        sendCmdSyn.Add(sendCmdStr)
        Me.TimerSendCmdSyn.Enabled = True
    End Sub

    Private Sub 扩展统计ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 扩展统计ToolStripMenuItem1.Click
        Try
            ' Extended statistics report opens as a document tab the first time only. Errors are
            ' logged.
            With FormExtendReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "扩展统计ToolStripMenuItem1_Click")
        End Try
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Navigation panel docks on the right as auto-hide.
        With FormNavigation
            If Not .IsHandleCreated Then
                .ShowHint = DockState.DockRightAutoHide
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub 点管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 点管理ToolStripMenuItem.Click
        Try
            ' Point, line and zone managers are three FormPLZManager instances, and MyShowType
            ' sets which kind of map object each one lists. On first show HideOnClose is set, so
            ' closing hides the form and keeps its handle. Later clicks take the Else branch and
            ' show it again. If the property is Nothing, the error is logged.
            With PntManager
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    .MyShowType = EnumMapxObjectType.TypePoint
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "点管理")
        End Try
    End Sub

    Private Sub 线管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 线管理ToolStripMenuItem.Click
        Try
            ' Line manager follows the same first-show setup, with the line object type.
            With LnManager
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    .MyShowType = EnumMapxObjectType.TypeLine
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "线管理")
        End Try
    End Sub

    Private Sub 区域管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 区域管理ToolStripMenuItem.Click
        Try
            ' Zone manager follows the same first-show setup, with the zone object type.
            With ZoneManager
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    .MyShowType = EnumMapxObjectType.TypeZone
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "区域管理")
        End Try
    End Sub

    ''' <summary>
    ''' These properties only wrap backing fields, with no lazy creation. Each manager must be
    ''' assigned before its menu item is used, or the handler's Try logs a null reference.
    ''' </summary>
    Public Property PntManager() As FormPLZManager
        Get
            Return pntManagerValue
        End Get
        Set(ByVal value As FormPLZManager)
            pntManagerValue = value
        End Set
    End Property
    Public Property LnManager() As FormPLZManager
        Get
            Return lnManagerValue
        End Get
        Set(ByVal value As FormPLZManager)
            lnManagerValue = value
        End Set
    End Property
    Public Property ZoneManager() As FormPLZManager
        Get
            Return zoneManagerValue
        End Get
        Set(ByVal value As FormPLZManager)
            zoneManagerValue = value
        End Set
    End Property
    Public Property CmdType() As EnumCommCmd
        Get
            Return cmdTypeValue
        End Get
        Set(ByVal value As EnumCommCmd)
            cmdTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' Every queuing helper here appends to this list, and a setter call swaps the whole list. It
    ''' must be assigned before any command is queued, or Add fails.
    ''' </summary>
    Public Property sendCmdSyn() As List(Of String)
        Get
            Return sendCmdSynValue
        End Get
        Set(ByVal value As List(Of String))
            sendCmdSynValue = value
        End Set
    End Property

    Private Sub ToolStripMenuItemUserManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUserManager.Click
        ' User manager is shown modally with this form as owner, so the main form is blocked until
        ' it closes.
        FormUserManager.ShowDialog(Me)
    End Sub

    Private Sub 点报警ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 点报警ToolStripMenuItem.Click
        Try
            ' The point-alert and line-alert items both open the same FormAlertReport instance.
            ' While it is open, a click on the other item does nothing.
            With FormAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "点报警ToolStripMenuItem_Click")
        End Try
    End Sub

    Private Sub 线报警ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 线报警ToolStripMenuItem.Click
        Try
            ' Same report form and the same first-show check as the point-alert item. Only the
            ' logged handler name differs.
            With FormAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "线报警ToolStripMenuItem_Click")
        End Try
    End Sub

End Class
