Imports System.Threading

Imports System.Data.SqlClient

Imports System.Net.Mail

Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ModuleFuctions
Imports PelneraServices
Partial Public Class FrmMain
    Inherits DockContent

#Region "字段"


    '历史轨迹信息keep the track info


#End Region


    ''' <summary>
    ''' Shows the weather pane docked as a left auto-hide panel. The IsHandleCreated test means the
    ''' form is set up and shown only the first time. Later calls do nothing and do not bring it
    ''' forward. FormWeather here is the form's default instance, so every call works on the same
    ''' object.
    ''' </summary>
    Public Sub ShowWeatherForm()
        Dim frm As FormWeather = FormWeather
        If frm.IsHandleCreated = False Then
            frm.ShowHint = DockState.DockLeftAutoHide
            frm.Show(DockPanelMain)
        End If
    End Sub

    ''' <summary>
    ''' The property has no declared type, so it returns Object. Callers get the live TrAckInfo
    ''' collection, not a copy, so anything they change is seen by this form.
    ''' </summary>
    Public ReadOnly Property GetTrAckInfo()
        Get
            Return TrAckInfo
        End Get

    End Property

    ''' <summary>
    ''' Empties the shared track collection without touching trAckFlagIn or trackInfoOk.
    ''' </summary>
    Public Sub InitTrAckInfo()
        Me.TrAckInfo.Clear()
    End Sub

    ''' <summary>
    ''' Despite the name, this sets state rather than reading it. It stores the new track flag,
    ''' marks the track data as not yet complete, and empties TrAckInfo. A new track request
    ''' therefore never mixes with rows from an earlier one.
    ''' </summary>
    Public Sub GetTrAckFlag(trAck As String)
        Me.trAckFlagIn = trAck
        Me.trackInfoOk = False
        Me.TrAckInfo.Clear()
    End Sub


    ''' <summary>
    ''' Resends the stored credentials over the main TCP connection. Clearing the alert grid has its
    ''' own Try, so a failure there is only logged and the login attempt still goes ahead.
    ''' </summary>
    Public Sub [Relogin]()
        Try
            Try
                'remove alert form first
                FrmGisClientNew.DataGridViewDisp.Rows.Clear()

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Relogin_Disp")
            End Try

            ' The credentials come from the application settings, not from the logon dialog. A
            ' relogin therefore reuses whatever was saved last.
            Dim userName As String = My.Settings.appUserName
            Dim PassWord As String = My.Settings.appPassword
            Dim reloginKey As String = "crc"

            ' If either stored value is shorter than its configured minimum length, the status
            ' shows the disconnect message and nothing is sent. The Or operator evaluates both
            ' sides.
            If userName.Length < My.Settings.appUserNameLen Or PassWord.Length < My.Settings.appUserPassLen Then
                WriteStatus(My.Resources.strDisconnectServer, Color.Red)
                Exit Sub
            End If
            If userName Is Nothing Or PassWord Is Nothing Or reloginKey Is Nothing Then Exit Sub

            ' With no connection, only a status message is shown. There is no retry here, so a
            ' later call must try again.
            If TcpClientMain.IsConnected Then
                ' The command depends on login state. Before the first successful login it sends
                ' "userlogin", afterwards "relogin". Both use the same field layout. For example,
                ' user1 with password p1 gives "relogin,crc,user1,p1,True;", since CStr(True)
                ' yields "True".
                If Me.isHasLogin = False Then
                    TcpClientMain.Send("userlogin," + reloginKey + "," + userName + "," + PassWord + "," + CStr(True) + ";")
                Else
                    TcpClientMain.Send("relogin," + reloginKey + "," + userName + "," + PassWord + "," + CStr(True) + ";")
                End If
                ' Setting DialogResult on a form closes it if it is shown modally. Retry tells the
                ' code waiting on the logon dialog that a login was resent rather than cancelled.
                UserLogonDialog.DialogResult = System.Windows.Forms.DialogResult.Retry
            Else
                WriteStatus("网络未连接，请等待...", Color.Red)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Relogin")
            WriteStatus(My.Resources.strDisconnectServer, Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the centre-info window without blocking, then queues the request for its data. With
    ''' CenterSN 5 the queued text is "cmdviewcenterinfo,5,;", because the empty payload still
    ''' leaves its comma.
    ''' </summary>
    Private Sub ToolStripMenuItemCenterInfo_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemCenterInfo.Click
        With Pelnera.FrmCenterInfo
            .StartPosition = FormStartPosition.CenterScreen
            .Show(Me)
        End With
        SendMsgToComm("cmdviewcenterinfo", "")
    End Sub

    ''' <summary>
    ''' Formatting of the enum-based command is left to GetSendUpCmdStr. Like every SendMsgToComm
    ''' overload, it only queues the text in sendCmdSyn and switches on TimerSendCmdSyn; nothing is
    ''' written to the socket here. Errors are logged rather than shown.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As EnumCommCmd, ByVal subCmd As EnumSubCmdType, ByVal additional As String)

        Dim sendCmdStr As String
        Try
            sendCmdStr = WindowsControlLibrary.ModulePublicFunction.GetSendUpCmdStr(sendCmd, subCmd, UserInfo.CenterSN, additional)
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToComm")
        End Try
    End Sub

    ''' <summary>
    ''' Queues the string exactly as given. The caller must supply the whole command, including the
    ''' centre number and the ";" terminator.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String)

        Try
            sendCmdSyn.Add(sendCmd)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM1", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' Produces "cmd,CenterSN,payload;". For example, "getadv", centre 7 and an empty payload give
    ''' "getadv,7,;".
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal sendStr As String)
        Dim sendCmdStr As String
        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + sendStr + ";"
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM1", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' Field order follows the parameters: command, centre, terminal id, param1, param2, camera.
    ''' For example, ("cmd", "T1", "a", 2, 1) with centre 7 gives "cmd,7,T1,a,2,1;".
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal myTid As String, param1 As String, param2 As Integer, camera As Integer)
        Dim sendCmdStr As String
        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + myTid + "," + param1 + "," + CStr(param2) + "," + CStr(camera) + ";"
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM2", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub
    ''' <summary>
    ''' CStr on a DateTime uses the current culture. The date text sent therefore depends on the
    ''' machine's regional settings.
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal myTid As String, param1 As Integer, param2 As DateTime, param3 As String)
        Dim sendCmdStr As String

        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + myTid + "," + CStr(param1) + "," + CStr(param2) + "," + (param3) + ";"
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM2", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' The payload comes before subCmd in the output, the reverse of the parameter order. For
    ''' example, ("cmd", "s", "p") with centre 7 gives "cmd,7,p,s;".
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal subCmd As String, ByVal sendStr As String)
        Dim sendCmdStr As String
        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + sendStr + "," + subCmd + ";"
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM3", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as the two-string SendMsgToComm, but it skips the queue and timer. It sends at
    ''' once on the caller's thread, and failures are only logged.
    ''' </summary>
    Public Sub SendMsgToCommDirect(ByVal sendCmd As String, ByVal sendStr As String)
        Dim sendCmdStr As String

        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + sendStr + ";"
            TcpClientMain.Send(sendCmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToComm1")
        End Try
    End Sub

    ''' <summary>
    ''' Binary path for LED commands. dataManager builds the payload bytes from transInfo,
    ''' GetBinarySendBytes wraps them under the "ledcmd" tag, and the result goes straight to the
    ''' socket without the text queue.
    ''' </summary>
    Public Sub SendMsgToCommDirectForLedCmd(ByVal transInfo As StruLedTransInfo)
        Dim sendByte() As Byte
        Dim esapByte As Byte()
        Try
            esapByte = dataManager.GetEsapForLed(transInfo)
            sendByte = NetLibrary.ModuleFuctions.GetBinarySendBytes("ledcmd", esapByte)
            TcpClientMain.Send(sendByte)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SendMsgToCommDirect")
        End Try
    End Sub


    ''' <summary>
    ''' Nothing is sent here. The command text is only recorded in crcList together with the current
    ''' TcpClientMain.Client.
    ''' </summary>
    Public Sub SendToCommInvoke(ByVal sendCmdStr As String)
        crcList.Add(sendCmdStr, TcpClientMain.Client)
    End Sub

    ''' <summary>
    ''' Output order is command, centre, sendStr, subCmd, val. For example, ("cmd", 3, "v", "s")
    ''' with centre 7 gives "cmd,7,s,3,v;".
    ''' </summary>
    Public Sub SendMsgToComm(ByVal sendCmd As String, ByVal subCmd As Integer, ByVal val As String, ByVal sendStr As String)
        Dim sendCmdStr As String
        Try
            sendCmdStr = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + sendStr + "," + CStr(subCmd) + "," + val + ";"
            sendCmdSyn.Add(sendCmdStr)
            TimerSendCmdSyn.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message + "SENDMSGTOCOMM4", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub
    ''' <summary>
    ''' Opens the registration dialog modally, but only if it is not already created. A second click
    ''' while it exists does nothing.
    ''' </summary>
    Private Sub ToolStripMenuItemRegVehicle_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemRegVehicle.Click
        With FrmRegVehicle
            .StartPosition = FormStartPosition.CenterScreen
            If .Created = False Then
                .ShowDialog()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Each tick attempts the full shutdown in CloseMe. Any exception is shown in a message box.
    ''' </summary>
    Private Sub TimerClose_Tick(sender As Object, e As EventArgs) Handles TimerClose.Tick
        Try
            CloseMe()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    Private Sub ToolStripMenuItemGroupManager_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemGroupManager.Click
        Try
            FrmGroupManager.Show(Me)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemGroupManager_Click")
        End Try

    End Sub

    ''' <summary>
    ''' The path is built by plain concatenation, so GetCurrentRunningDir must return a directory
    ''' ending in a separator.
    ''' </summary>
    Private Sub ToolStripMenuItemOnlineUpdate_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemOnlineUpdate.Click
        Try
            ' AutoUpdate.exe sits beside the exe (Mono looks for a bare name in the working directory only).
            System.Diagnostics.Process.Start(GetCurrentRunningDir() & "AutoUpdate.exe")
        Catch ex As Exception
            MsgBox("升级过程有错误！", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' The update log opens as a document tab once. Later clicks leave the existing tab as it is.
    ''' </summary>
    Private Sub 更新日志ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 更新日志ToolStripMenuItem.Click
        Dim frm As FrmUpdateLog = Pelnera.FrmUpdateLog
        If frm.IsHandleCreated = False Then
            frm.ShowHint = DockState.Document
            frm.Show(DockPanelMain)
        End If
    End Sub

    ' Close the connection
    Public Sub CloseMe()
        ' The connection is closed before the form, so no socket activity is left running against
        ' a closing window. Failures go to the monitor form's system log.
        Try
            TcpClientMain.CloseConnect(True)
            Me.Close()
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message + "Closeme")
        End Try

    End Sub

    ''' <summary>
    ''' The report opens as a document tab, and only the first time. Errors are logged instead of
    ''' being shown.
    ''' </summary>
    Private Sub ToolStripMenuItemDistanceReport_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDistanceReport.Click
        Try
            Dim frm As FormReport = FormReport
            If frm.IsHandleCreated = False Then
                frm.ShowHint = DockState.Document
                frm.Show(DockPanelMain)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemDistanceReport_Click")

        End Try
    End Sub

    ''' <summary>
    ''' The title and CmdType are set before Show, so FrmPosition opens already configured to
    ''' request a track (roll call). This is the same form instance reused with other settings.
    ''' </summary>
    Private Sub 点名ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 点名ToolStripMenuItem.Click

        With FrmPosition
            .Text = "点名"
            .CmdType = EnumCommCmd.cmdRequestTrack
            .Show(Me)
        End With
    End Sub

    ''' <summary>
    ''' The form is shown first. Then the parameter-query tab is selected, but only if its radio
    ''' button was already checked.
    ''' </summary>
    Private Sub 参数查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 参数查询ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .Show(Me)
            If .RadioButtonParaQuery.Checked Then
                .ShowTab("ClassMyTabPageParaQuery")
            End If
        End With
    End Sub

    Private Sub 参数设置ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 参数设置ToolStripMenuItem.Click
        With FrmSystemConfig
            .Show(Me)
        End With
    End Sub

    Private Sub 产品说明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 产品说明ToolStripMenuItem.Click
        Try
            Dim frm As FormWord = FormWord
            If frm.IsHandleCreated = False Then
                frm.ShowHint = DockState.Document
                frm.Show(DockPanelMain)
            End If

        Catch ex As Exception
            MsgBox(ex.Message + "说明", MsgBoxStyle.Critical, GetDisplayTitle())
        End Try
    End Sub

    ''' <summary>
    ''' Every command menu item uses the same four steps on the shared FrmVehicleCtrl instance.
    ''' ShowTabForMenu picks the command group page, ShowTab picks the specific page, the matching
    ''' radio button is checked, and only then is the form shown, so it opens on the right command.
    ''' </summary>
    Private Sub 设置时间间隔ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置时间间隔ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageSetInterval")
            .RadioButtonSetInterval.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 设置超速报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 设置超速报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageOverSpeed")
            .RadioButtonOverSpeed.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 取消报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 取消报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageCancelAlert")
            .RadioButtonCancelAlert.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 断油断电ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 断油断电ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageCut")
            .RadioButtonCut.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 修改车台IDToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 修改车台IDToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyID")
            .RadioButtonModifyID.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 修改车台IPToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 修改车台IPToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyIP")
            .RadioButtonModifyIP.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 发送信息ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 发送信息ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageSendMsg")
            .RadioButtonSendMsg.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 停车报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 停车报警ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageStopAlert")
            .RadioButtonStopAlert.Checked = True
            .Show(Me)
        End With
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. It runs only where an AddHandler attaches it.
    ''' </summary>
    Private Sub 修改固定消息ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCustomCmd")
            .ShowTab("ClassMyTabPageModifyMsg")
            .RadioButtonModifyMsg.Checked = True
            .Show(Me)
        End With
    End Sub

    ''' <summary>
    ''' Unlike the default-instance forms, the password dialog is a new instance each time. Using
    ''' disposes it once ShowDialog returns, and the password box masks input with the system
    ''' character.
    ''' </summary>
    Private Sub ToolStripMenuItemChangePwd_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemChangePwd.Click
        Try
            Using frm As FrmChangePwd = New FrmChangePwd()
            frm.Text = "修改密码"
            frm.LabelChangePWD.Text = "请输入新密码："
            frm.MaskedTextBoxNewPWD.UseSystemPasswordChar = True
            frm.ShowDialog()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemChangePwd_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike most panes here, the photo viewer is brought forward with Activate if it already
    ''' exists.
    ''' </summary>
    Private Sub 查看图像ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查看图像ToolStripMenuItem.Click
        Dim frm As FrmPhoto = FrmPhoto
        If frm.IsHandleCreated = False Then
            frm.ShowHint = DockState.Document
            frm.Show(DockPanelMain)
        Else
            frm.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Camera commands use the "ClassMyTabPageCameraCmd" group page instead of the custom command
    ''' group. The steps are otherwise the same as the other command items.
    ''' </summary>
    Private Sub TakePhotoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TakePhotoToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageTakePhoto")
            .RadioButtonTakePhoto.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 读取图片ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 读取图片ToolStripMenuItem.Click
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageReadPhoto")
            .RadioButtonReadPhoto.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 测试ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPagePhotoTest")
            .RadioButtonPhotoTest.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整饱和度ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageSaturation")
            .RadioButtonSaturation.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整色度ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPagePhotoColor")
            .RadioButtonPhotoColor.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整对比度ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageContrast")
            .RadioButtonContrast.Checked = True
            .Show(Me)
        End With
    End Sub

    Private Sub 调整亮度ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        With FrmVehicleCtrl
            .ShowTabForMenu("ClassMyTabPageCameraCmd")
            .ShowTab("ClassMyTabPageLight")
            .RadioButtonLight.Checked = True
            .Show(Me)
        End With
    End Sub

    ''' <summary>
    ''' A visible form just gets Show(). A hidden one is shown with this form as owner. Exceptions
    ''' are swallowed without logging.
    ''' </summary>
    Private Sub ToolStripMenuItemMoreCmd_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMoreCmd.Click
        Try
            Dim frm As FrmVehicleCtrl = FrmVehicleCtrl
            If frm.Visible Then
                frm.Show()
            Else
                frm.Show(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The vehicle list is assigned on every click, even if the track form already exists. Playback
    ''' therefore always uses the current vehiclelist.
    ''' </summary>
    Private Sub ToolStripMenuItemTrAck_Click_1(sender As Object, e As EventArgs) Handles ToolStripMenuItemTrAck.Click
        FrmGisClientNew.ShowVehicleNoForTrAck()
        Dim frm As FrmTrack = FrmTrack
        ' The playback lists the user's vehicles by group to choose the one to download.
        frm.VehicleInfoList = vehiclelist
        If frm.IsHandleCreated = False Then
            frm.ShowHint = DockState.Document
            frm.Show(DockPanelMain)
        End If


    End Sub

    ''' <summary>
    ''' The vehicle tree docks as a left auto-hide panel, and only the first time.
    ''' </summary>
    Private Sub ToolStripMenuItem1VehicleList_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1VehicleList.Click
        Dim frm As FormVehicleTree = FormVehicleTree
        If frm.IsHandleCreated = False Then
            frm.ShowHint = DockState.DockLeftAutoHide
            frm.Show(DockPanelMain)
        End If
    End Sub
    ''' <summary>
    ''' Only brings the monitor forward. If its handle was never created, the click does nothing and
    ''' the monitor is not recreated.
    ''' </summary>
    Private Sub ToolStripMenuItemMonitor_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMonitor.Click
        If FrmGisClientNew.IsHandleCreated Then
            FrmGisClientNew.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Resets the stored server to an empty IP and port "0". No connection is made until new values
    ''' are entered.
    ''' </summary>
    Public Sub ClearConfig()
        iniManager.WriteIni(ClassIniManager.EnumINI.serverIP, "")
        iniManager.WriteIni(ClassIniManager.EnumINI.serverPort, CStr(0))
    End Sub

    ''' <summary>
    ''' Each tick requests advertisements through CmdGetAdv, so the request repeats at the timer's
    ''' interval.
    ''' </summary>
    Private Sub TimerGetAdv_Tick(sender As Object, e As EventArgs) Handles TimerGetAdv.Tick
        CmdGetAdv()
    End Sub

    ''' <summary>
    ''' Queues "getadv,CenterSN,;" and also prints the command to the console.
    ''' </summary>
    Public Sub CmdGetAdv()
        SendMsgToComm("getadv", "")
        Console.WriteLine("getadv")
    End Sub

    ''' <summary>
    ''' Moves handling of received text onto the UI thread. BeginInvoke returns without waiting, so
    ''' DoRecStr may run after the caller has moved on. On the UI thread it runs immediately.
    ''' </summary>
    Public Sub DoRecStrInvoke(ByVal myRecStr As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateDoRecStr(AddressOf DoRecStr), myRecStr)
        Else
            DoRecStr(myRecStr)
        End If
    End Sub


    Private Sub ToolStripMenuItemWeather_Click(sender As Object, e As EventArgs)
        ShowWeatherForm()
    End Sub


    ''' <summary>
    ''' The map tools act directly on the monitor form's GMapMain control. This one switches the
    ''' cursor to zoom-in.
    ''' </summary>
    Private Sub 放大ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 放大ToolStripMenuItem.Click
        ZoomInCursor(FrmGisClientNew.GMapMain)
    End Sub

    ''' <summary>
    ''' Switches the same map control's cursor to zoom-out.
    ''' </summary>
    Private Sub 缩小ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 缩小ToolStripMenuItem.Click
        ZoomOutCursor(FrmGisClientNew.GMapMain)
    End Sub
    ''' <summary>
    ''' Puts the map into pan mode.
    ''' </summary>
    Private Sub 平移ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 平移ToolStripMenuItem.Click
        Pan(FrmGisClientNew.GMapMain)
    End Sub

    ''' <summary>
    ''' Unlike the other three, the arrow mode is delegated to FrmGisClientNew itself rather than to
    ''' a shared helper.
    ''' </summary>
    Private Sub 箭头ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 箭头ToolStripMenuItem.Click
        FrmGisClientNew.Arrow()
    End Sub

    Private Sub 居中ToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub
End Class
