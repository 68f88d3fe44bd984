' Routes the main window's menu clicks to map tools on FrmGisClientNew, opens report, manager and
' query forms as panes in DockPanelMain, and handles the TCP link to the server. Outgoing commands
' are formatted by SendMsgToCommSave into the sendCmdSyn queue, and TimerSendCmdSyn drains that
' queue one entry per tick while TcpClientMain is connected. Connection-state events are
' marshalled to the UI thread with BeginInvoke. A connect starts a heartbeat and then either logs
' in again or starts the first login, and any other state updates the status text and disposes the
' heartbeat. Complete photos from photoManager go through the thread pool, come back to the UI
' thread and are shown in FrmPhoto against the vehicle found in vehiclelist. Status text goes to
' the logon dialog until isHasLogin is set, and after that to the map form's link label.
Imports System.IO.Ports
Imports System.Threading
Imports WindowsControlLibrary
Imports System.Data.OleDb
Imports WeifenLuo.WinFormsUI.Docking

Partial Public Class FrmMain
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent


    ''' <summary>
    ''' Each map-menu handler from here down forwards straight to a tool method on FrmGisClientNew,
    ''' which holds all the drawing and view state.
    ''' </summary>
    Private Sub 增加线ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 增加线ToolStripMenuItem.Click
        FrmGisClientNew.AddLine()
    End Sub

    Private Sub 增加点ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 增加点ToolStripMenuItem.Click
        FrmGisClientNew.AddPoint()
    End Sub

    Private Sub 测距ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 测距ToolStripMenuItem.Click
        FrmGisClientNew.Distance()
    End Sub

    Private Sub 加文字ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 加文字ToolStripMenuItem.Click
        FrmGisClientNew.AddText()
    End Sub

    Private Sub 选择ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        FrmGisClientNew.SelectTool()
    End Sub

    Private Sub 图层配置ToolStripMenuItem_Click(sender As Object, e As EventArgs)
        FrmGisClientNew.ShowMapDialog()
    End Sub

    Private Sub 显示全图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 显示全图ToolStripMenuItem.Click
        FrmGisClientNew.ShowEntireMap()
    End Sub

    Private Sub 导出地图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出地图ToolStripMenuItem.Click
        FrmGisClientNew.ExportMap()
    End Sub

    Private Sub 打印地图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打印地图ToolStripMenuItem.Click
        FrmGisClientNew.PrintMap()
    End Sub

    Private Sub 区域查车ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 区域查车ToolStripMenuItem.Click
        ' EnumCursorType.SearchVehicle selects the vehicle search for the rectangle that the user
        ' drags next.
        FrmGisClientNew.SearchRect(EnumCursorType.SearchVehicle)
    End Sub

    Private Sub 保存视图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存视图ToolStripMenuItem.Click
        FrmGisClientNew.SaveView()
    End Sub

    Private Sub 删除视图ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除视图ToolStripMenuItem.Click
        FrmGisClientNew.DeleteView()
    End Sub

    Private Sub 实时监控工具条ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemGisMonitor.Click
        ' The toolbar's visibility follows the menu item's Checked state as it stands when the
        ' click is handled.
        FrmGisClientNew.ToolStripGisMonitor.Visible = ToolStripMenuItemGisMonitor.Checked
    End Sub

    Private Sub 扩展统计ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 扩展统计ToolStripMenuItem.Click
        Try
            With FormOilReport
                ' IsHandleCreated is false only before the pane has first been shown, so the first
                ' click sets the dock position and docks it. Later clicks do nothing while the
                ' form's handle exists.
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(扩展统计ToolStripMenuItem_Click))
        End Try
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        With FormVehicleStatus
            If Not .IsHandleCreated Then
                .ShowHint = DockState.DockLeft
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemModiUserName_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemModiUserName.Click
        Try
            ' The password-change dialog is reused for entering a user name. Using disposes it
            ' once ShowDialog returns.
            Using frm As New FrmChangePwd
            frm.Text = "修改用户名"
            frm.LabelChangePWD.Text = "请输入新用户名："
            ' Turning off the system password character lets the new user name be read while it is
            ' typed.
            frm.MaskedTextBoxNewPWD.UseSystemPasswordChar = False
            frm.ShowDialog()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ToolStripMenuItemModiUserName_Click))
        End Try
    End Sub

    ''' <summary>
    ''' Send exceptions are caught and written to the system log, so a caller such as the send timer
    ''' sees no failure.
    ''' </summary>
    Public Sub SendToCommSyn(sendCmdStr As String)
        Try
            SendToCommInvoke(sendCmdStr)
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message + "SendToComm")
        End Try
    End Sub

    Public Sub SendMsgToCommSave(sendCmd As String, sendStr As String)
        Dim tmp As String
        ' Example: sendCmd "A", CenterSN 5 and sendStr "x" produce "A,5,x;". The centre number is
        ' placed between the command and its payload, and the semicolon ends the entry.
        tmp = sendCmd + "," + CStr(UserInfo.CenterSN) + "," + sendStr + ";"
        ' sendCmdSyn must already hold a list before this call, because this line appends to it
        ' without a check.
        sendCmdSyn.Add(tmp)
        ' Enabling the timer starts the drain. The timer turns itself off again once the queue is
        ' empty.
        TimerSendCmdSyn.Enabled = True
    End Sub

    Private Sub TimerSendCmdSyn_Tick(sender As Object, e As EventArgs) Handles TimerSendCmdSyn.Tick
        Try
            ' Only one queued command is sent per tick, which paces the sends at the timer's
            ' interval.
            If sendCmdSyn.Count > 0 Then
                ' While disconnected, the head entry stays in the queue and is tried again on the
                ' next tick, so order is kept.
                If TcpClientMain.IsConnected Then
                    Dim str As String = sendCmdSyn(0)
                    SendToCommSyn(str)
                    ' Remove drops the first entry equal to str, which is the one just read from
                    ' index 0. SendToCommSyn swallows its own errors, so the entry is removed even
                    ' if that send failed.
                    sendCmdSyn.Remove(str)
                Else
                    FrmGisClientNew.SystemLogWrite("网络连接失败")
                End If
            Else
                ' An empty queue disables the timer. SendMsgToCommSave turns it back on.
                TimerSendCmdSyn.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception in the tick, for example from a missing queue, is logged as a network
            ' failure. The timer keeps running.
            FrmGisClientNew.SystemLogWrite("网络连接失败")
        End Try
    End Sub

    Private Sub 扩展统计ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 扩展统计ToolStripMenuItem1.Click
        Try
            With FormExtendReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(扩展统计ToolStripMenuItem1_Click))
        End Try
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        With FormNavigation
            If Not .IsHandleCreated Then
                .ShowHint = DockState.DockRight
                .Show(DockPanelMain)
            End If
        End With
    End Sub

    Private Sub 点管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 点管理ToolStripMenuItem.Click
        Try
            With PntManager
                ' The three manager panes set HideOnClose, so closing one hides it and keeps its
                ' handle. The Else branch calls Show again to bring a hidden pane back.
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    ' MyShowType is what makes this FormPLZManager instance the point manager.
                    ' LnManager and ZoneManager use the same class with the line and polygon
                    ' types.
                    .MyShowType = Mapx.EnumMapxObjectType.miPointFeature
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "点管理")
        End Try
    End Sub

    Private Sub 线管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 线管理ToolStripMenuItem.Click
        Try
            With LnManager
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    .MyShowType = Mapx.EnumMapxObjectType.miLineFeature
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "线管理")
        End Try
    End Sub

    Private Sub 区域管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 区域管理ToolStripMenuItem.Click
        Try
            With ZoneManager
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .HideOnClose = True
                    .MyShowType = Mapx.EnumMapxObjectType.miPolygonFeature
                    .Show(DockPanelMain)
                Else
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "区域管理")
        End Try
    End Sub

    ''' <summary>
    ''' WritePLZLog uses these three instances to send status text to the manager that matches a
    ''' feature type.
    ''' </summary>
    Public Property PntManager As FormPLZManager
        Get
            Return pntManagerValue
        End Get
        Set(ByVal value As FormPLZManager)
            pntManagerValue = value
        End Set
    End Property

    Public Property LnManager As FormPLZManager
        Get
            Return lnManagerValue
        End Get
        Set(ByVal value As FormPLZManager)
            lnManagerValue = value
        End Set
    End Property

    Public Property ZoneManager As FormPLZManager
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
        Set(ByVal Value As EnumCommCmd)
            cmdTypeValue = Value
        End Set
    End Property

    ''' <summary>
    ''' This is the outgoing command queue. SendMsgToCommSave appends to it, and the TimerSendCmdSyn
    ''' tick reads and removes entries at index 0.
    ''' </summary>
    Public Property sendCmdSyn As List(Of String)
        Get
            Return sendCmdSynValue
        End Get
        Set(ByVal value As List(Of String))
            sendCmdSynValue = value
        End Set
    End Property

    ''' <summary>
    ''' ShowPhotoInvoke searches this table through GetVehicleInfoByTId to turn a terminal id into a
    ''' vehicle, and SynVehicleList hands it to other forms.
    ''' </summary>
    Public Property vehiclelist As Hashtable
        Get
            Return Me.vehiclelistValue
        End Get
        Set(ByVal Value As Hashtable)
            Me.vehiclelistValue = Value
        End Set
    End Property

    Public Property vehicleRegInfolist As Hashtable
        Get
            Return Me.vehicleRegInfolistValue
        End Get
        Set(ByVal Value As Hashtable)
            Me.vehicleRegInfolistValue = Value
        End Set
    End Property

    Public Sub SynVehicleList()
        ' The map form always gets the table. FrmRegVehicle gets it only when it has already been
        ' created, so a form that is opened later must fetch the table itself.
        FrmGisClientNew.VehicleList = vehiclelist
        With FrmRegVehicle
            If .Created Then
                .VehicleList = vehiclelist
            End If
        End With
    End Sub

    Private Sub ToolStripMenuItemUserManager_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemUserManager.Click
        ' The dialog is modal and owned by the main form, so the main window is blocked until it
        ' closes.
        FormUserManager.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' The point, line and area alarm handlers all open the same FormAlertReport pane with the same
    ''' docking steps.
    ''' </summary>
    Private Sub 点报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 点报警ToolStripMenuItem.Click
        Try
            With FormAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(点报警ToolStripMenuItem_Click))
        End Try
    End Sub

    Private Sub 线报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 线报警ToolStripMenuItem.Click
        Try
            With FormAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(线报警ToolStripMenuItem_Click))
        End Try
    End Sub

    Private Sub 区域报警ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 区域报警ToolStripMenuItem.Click
        Try
            With FormAlertReport
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(区域报警ToolStripMenuItem_Click))
        End Try
    End Sub

    Private Sub ToolStripMenuItemSortTable_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSortTable.Click
        Try
            With FormSortTable
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ToolStripMenuItemSortTable_Click))
        End Try
    End Sub

    Public Property TangCi As List(Of TangCI)
        Get
            Return tangCiValue
        End Get
        Set(ByVal value As List(Of TangCI))
            tangCiValue = value
        End Set
    End Property

    Public Property TangCiSql As List(Of TangCISql)
        Get
            Return tangCiSqlValue
        End Get
        Set(ByVal value As List(Of TangCISql))
            tangCiSqlValue = value
        End Set
    End Property

    Public Property TangCiDetails As List(Of TangCIDetails)
        Get
            Return tangCiDetailsValue
        End Get
        Set(ByVal value As List(Of TangCIDetails))
            tangCiDetailsValue = value
        End Set
    End Property

    Private Sub ToolStripMenuItemTangCiSql_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemTangCiSql.Click
        Try
            With FormTangCiQuery
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ToolStripMenuItemTangCiSql_Click))
        End Try
    End Sub

    Private Sub ToolStripMenuItemTangCi_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemTangCi.Click
        Try
            With FormTangCI
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ToolStripMenuItemTangCi_Click))
        End Try
    End Sub

    ''' <summary>
    ''' The text always goes to the system log. It appears in FormTangCI's status bar only if that
    ''' form has been created.
    ''' </summary>
    Public Sub WriteTangCiLog(ByVal s As String)
        Try
            FrmGisClientNew.SystemLogWrite(s)
            With FormTangCI
                If .Created Then
                    .ToolStripStatusLabel.Text = s
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(WriteTangCiLog))
        End Try
    End Sub

    ''' <summary>
    ''' Status text is logged and also shown on the manager pane whose MyShowType matches the given
    ''' type.
    ''' </summary>
    Public Sub WritePLZLog(ByVal s As String, ByVal type As Mapx.EnumMapxObjectType)
        FrmGisClientNew.SystemLogWrite(s)
        ' Any feature type other than line, point or polygon is only logged.
        Select Case type
            Case Mapx.EnumMapxObjectType.miLineFeature
                With LnManager
                    If .Created Then
                        .ToolStripStatusLabel.Text = s
                    End If
                End With
            Case Mapx.EnumMapxObjectType.miPointFeature
                With PntManager
                    If .Created Then
                        .ToolStripStatusLabel.Text = s
                    End If
                End With
            Case Mapx.EnumMapxObjectType.miPolygonFeature
                With ZoneManager
                    If .Created Then
                        .ToolStripStatusLabel.Text = s
                    End If
                End With
        End Select
    End Sub

    ''' <summary>
    ''' The single Object parameter lets one delegate type carry packed arguments for both
    ''' WriteStatusInvoke and DoTCPClientConnectdState through BeginInvoke.
    ''' </summary>
    Delegate Sub DelegateWriteStatus(ByVal o As Object)
    Public Sub WriteStatus(ByVal s As String, ByVal c As Color)
        Dim o As Object
        ' The text and the colour are packed into one array so they fit the delegate's single
        ' parameter.
        o = New Object() {s, c}
        If Me.InvokeRequired Then
            ' o is wrapped in a further array. BeginInvoke spreads its argument array over the
            ' target's parameters, so passing o directly would try to supply two arguments.
            Me.BeginInvoke(New DelegateWriteStatus(AddressOf WriteStatusInvoke), New Object() {o})
        Else
            WriteStatusInvoke(o)
        End If
    End Sub

    Public Sub WriteStatusInvoke(ByVal o As Object)
        Dim s As String
        Dim ts As ToolStripLabel
        Dim c As Color
        Try
            ' The elements are read back in the order they were packed, text first and then
            ' colour.
            s = o(0)
            c = o(1)
            ' Before login finishes the main status label is not in use, so the message goes to
            ' the logon dialog.
            If isHasLogin Then
                ts = FrmGisClientNew.ToolStripStatusLabelLinkStatus
                ts.ForeColor = c
                ts.Text = s
            Else
                UserLogonDialog.WriteStatus(s)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(WriteStatusInvoke))
        End Try
    End Sub

    Private Sub TcpClientMain_ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState) Handles TcpClientMain.ConnectedState
        If Me.InvokeRequired Then
            ' connectState goes into an Object array so it matches DelegateWriteStatus.
            ' DoTCPClientConnectdState then receives it as its typed parameter on the UI thread.
            Me.BeginInvoke(New DelegateWriteStatus(AddressOf DoTCPClientConnectdState), New Object() {connectState})
        Else
            DoTCPClientConnectdState(connectState)
        End If
    End Sub

    Public Sub DoTCPClientConnectdState(ByVal connectState As TcpClientConnState)
        Dim connstateMsg As String
        Dim ts As System.Windows.Forms.ToolStripLabel
        Try
            ' The enum member's name is used as the display text for the state, both in the retry
            ' message and in the log entry below.
            connstateMsg = [Enum].GetName(GetType(EnumConnectState), connectState.SocketConnState)
            Select Case connectState.SocketConnState
                Case EnumConnectState.已连接
                    Try
                        Using clientInfo As New ClassHeart()
                            With clientInfo
                                .ConnectType = EnumConnectType.Vehicles
                                .Name = UserInfo.UserName
                            End With
                            ' A heartbeat is started on each successful connect, bound to the live
                            ' client socket and to the current user. The other branch disposes it.
                            hearManager = New ClassHeartManager(TcpClientMain.Client, clientInfo, 30000, False)
                        End Using

                        ts = FrmGisClientNew.ToolStripStatusLabelLinkStatus
                        ts.ForeColor = Color.Black
                        ts.Text = My.Resources.strConnectServer    '连接

                        ' After a reconnect, a user who has already logged in is logged in again.
                        ' Otherwise the first login check starts.
                        If isHasLogin Then
                            Relogin()
                        Else
                            WriteStatus(My.Resources.strConnectServer, Color.Blue)
                            CheckLogin(True)
                        End If

                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "tcpClientMain_OnConnected")
                    End Try
                ' Every state except the connected one is treated as a disconnection.
                Case Else
                    Try
                        If isHasLogin Then
                            WriteStatus(My.Resources.strDisconnectServer, Color.Red)
                        Else
                            ' Example: for a state whose name is X the label shows "X，正在重试..." in
                            ' red, and another login check starts.
                            WriteStatus(connstateMsg + "，正在重试...", Color.Red)
                            ' isRealClose stops these login retries when the connection is being
                            ' closed on purpose.
                            If Not isRealClose Then
                                CheckLogin(True)
                            End If

                        End If
                        ' The null check covers a disconnect that arrives before any connect has
                        ' created the heartbeat.
                        If hearManager IsNot Nothing Then
                            hearManager.Dispose()
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "tcpClientMain_OnDisconnected")
                    End Try

            End Select

            ' Every state change, connected or not, is recorded in the application log with the
            ' current time.
            My.Application.Log.WriteEntry(CStr(Now) & "--:" & connstateMsg, TraceEventType.Information)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(TcpClientMain_ConnectedState))
        End Try
    End Sub

    Private Sub TcpClientMain_dataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte) Handles TcpClientMain.DataArrival
        Try
            ' recDataDate keeps the time of the most recent data received from the server.
            recDataDate = Now
            ' Raw bytes go to dataManager with the connection's Itcp value for batch parsing, so
            ' no parsing happens here.
            dataManager.BatchRecData(data, ar.Itcp, False)
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message + "DataArrival")
        End Try
    End Sub


    Private Sub photoManager_NeedResendEvent(ByVal sender As Object, ByVal c As ClassCamera) Handles photoManager.NeedResendEvent


    End Sub

    Private Sub photoManager_RecDataError(ByVal sender As Object, ByVal c As ClassCamera) Handles photoManager.RecDataError
        Try
            Dim data() As Byte = c.GetEntirePhotoData
            ' sender is converted with CDate to get the receive time. A sender that cannot be
            ' converted throws here, and the error is logged.
            Dim ar() As Object = {c.Terminalid, c.CameraNo, data, CDate(sender)}
            ' The array keeps the order terminal id, camera number, data, date. ShowPhotoInvoke
            ' depends on that order when it unpacks the values.
            System.Threading.ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf ShowPhotoThread), ar)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(photoManager_RecDataError))
        End Try
    End Sub

    Private Sub photoManager_RecEntirePhotoData(ByVal sender As Object, ByVal c As ClassCamera) Handles photoManager.RecEntirePhotoData
        Try
            Dim data() As Byte = c.GetEntirePhotoData
            Dim ar() As Object = {c.Terminalid, c.CameraNo, data, CDate(sender)}
            System.Threading.ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf ShowPhotoThread), ar)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(photoManager_RecEntirePhotoData))
        End Try
    End Sub

    Public Sub ShowPhotoThread(ob As Object)
        Try
            If Me.InvokeRequired Then
                ' On a thread-pool thread InvokeRequired is true, so the photo is shown through
                ' BeginInvoke on the UI thread. ob is wrapped so it arrives as the single
                ' argument.
                Me.BeginInvoke(New DelegateShowPhoto(AddressOf ShowPhotoInvoke), New Object() {ob})
            Else
                ShowPhotoInvoke(ob)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(photoManager_RecEntirePhotoData))
        End Try
    End Sub

    Public Sub ShowPhotoInvoke(ob As Object)
        Try
            Dim tId As String = ob(0)
            Dim cameraNo As Byte = ob(1)
            Dim data() As Byte = ob(2)
            Dim recDate As Date = ob(3)
            With FrmPhoto
                ' The photo pane is docked before any vehicle check, so it opens even when the
                ' terminal id matches no vehicle.
                If Not .IsHandleCreated Then
                    .ShowHint = DockState.Document
                    .Show(DockPanelMain)
                End If
            End With
            Dim vInfo As ClassVehicleInfo = GetVehicleInfoByTId(tId, vehiclelist)
            ' A photo from a terminal that is not in vehiclelist is dropped without any log entry.
            If vInfo IsNot Nothing Then
                WriteLog(String.Format("收到{0}的完整图片包,recDate:{1}, cameraNo:{2}", vInfo.VehicleNO, recDate, cameraNo))
                FrmPhoto.ShowPhoto(data, vInfo.VehicleNO, recDate, cameraNo)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, NameOf(ShowPhotoInvoke))
        End Try
    End Sub


    Public Property ShowPhotoDetails As Boolean
        Get
            Return showPhotoDetailsValue
        End Get
        Set(value As Boolean)
            showPhotoDetailsValue = value
        End Set
    End Property

End Class
