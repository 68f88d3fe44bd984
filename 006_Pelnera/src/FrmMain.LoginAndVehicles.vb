' Handles the main form's startup and shutdown, the server connection and login, and the server
' messages that build and maintain the client's vehicle list. On load it sets up the application
' log, makes sure the INI map key exists and calls ReconnectServer, which resolves the configured
' server and opens TcpClientMain; closing shuts that connection down and may delete cached map
' object files. CheckLogin either shows the logon dialog or calls Relogin, depending on the
' connection state. A vehicle download arrives as begin, list and end commands. CmdVehicleList
' fills the shared vehiclelist dictionary, keyed by TId, and calls DoVehicleListEnd once the
' announced count is reached; recVehicleEnd, guarded by vehicleLock, keeps that call from running
' twice per download. CmdVehicle applies single-vehicle add, update, delete and verify replies to
' the same dictionary and to the registration and display forms.
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary.Mapx
Imports System.Net
Imports System.Net.Sockets.TcpClient
Imports System.Net.Sockets
Imports WindowsControlLibrary
Imports System.Threading
Imports System.Web
Imports Newtonsoft

Partial Public Class FrmMain
    Inherits DockContent

    '打开配置文件工具类
    '车辆信息接收完成标志


    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        '在向MDI容器中加载其他窗体时，如果设置了IsMdiContainer属性，就不要再使用Me.Close()或Me.Dispose()了，
        '否则加载的子窗体不会显示。如果只想隐藏窗体可以使用Me.Hide()。
        Try
            ' isRealClose is set first, so it already holds True while the connection and the
            ' logon dialog are being closed.
            isRealClose = True
            TcpClientMain.CloseConnect(True)
            UserLogonDialog.Close()
            ' Only when the appExitClrObj setting is on are the three cached map object files
            ' (buffer, feature, label) deleted. Each one is checked with FileExists first, so a
            ' missing file is skipped, and an IO error is logged without stopping the close.
            If My.Settings.appExitClrObj Then
                Try

                    With My.Computer.FileSystem
                        Dim kmlfilename As String = plzManagerValue.GetxmlFile(EnumMapxObjectType.objBuffer)
                        If .FileExists(kmlfilename) Then
                            .DeleteFile(kmlfilename)
                        End If
                        kmlfilename = plzManagerValue.GetxmlFile(EnumMapxObjectType.objFeature)
                        If .FileExists(kmlfilename) Then
                            .DeleteFile(kmlfilename)
                        End If
                        kmlfilename = plzManagerValue.GetxmlFile(EnumMapxObjectType.objLabel)
                        If .FileExists(kmlfilename) Then
                            .DeleteFile(kmlfilename)
                        End If
                    End With
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormClosing")
                End Try
            End If

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmMain_FormClosing")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the server address and port from the INI file and connects TcpClientMain. Any failure
    ''' ends in a red status message, so no exception reaches the caller.
    ''' </summary>
    Public Sub ReconnectServer()
        'Connect to server

        Try

            Dim ip As String = iniManager.ReadIniValue(ClassIniManager.EnumINI.serverIP)
            Dim port As Integer = 0
            ' A missing or non-numeric port is swallowed here, which leaves port at 0 and still
            ' lets the connect attempt go ahead.
            Try

                port = iniManager.ReadIniValue(ClassIniManager.EnumINI.serverPort)
            Catch ex As Exception

            End Try
            ' An empty IP setting stops here with the connection-failure status, before any
            ' connect is tried.
            If ip.Length > 0 Then
            Else
                WriteStatus("网络连接失败，请检查网络或检查服务中心配置", Color.Red)
                Exit Sub
            End If

            ' A literal IP is passed straight to Connect. Anything else is treated as a host name
            ' and only the first address DNS returns is used; for example, a name that resolves to
            ' two addresses connects to index 0 only. A name that cannot be resolved throws and
            ' lands in the Catch below.
            If ValideIp(ip) Then
                TcpClientMain.Connect(ip, port, True)
            Else
                Dim hostip = Dns.GetHostAddresses(ip)
                Dim ipstr As String = hostip(0).ToString
                TcpClientMain.Connect(ipstr, port, True)
            End If
        Catch ex As Exception
            WriteStatus("网络连接失败，请检查网络或检查服务中心配置", Color.Red)
        End Try
    End Sub
    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load


        Try
            ' Sends the default file log to the startup folder, with a new file each day that is
            ' appended to and flushed on every write. The WriteEntry and WriteException calls in
            ' this class are written there.
            With My.Application.Log.DefaultFileLogWriter
                .Location = Logging.LogFileLocation.Custom
                .CustomLocation = Application.StartupPath
                .BaseFileName = "UniGPSlog"
                .LogFileCreationSchedule = Logging.LogFileCreationScheduleOption.Daily
                .Append = True
                .AutoFlush = True
                .Delimiter = "---"
                .TraceOutputOptions = TraceOptions.DateTime
            End With
            My.Application.Log.WriteEntry("load")

            Dim vGaodeKey As String = iniManager.ReadIniValue(ClassIniManager.EnumINI.appGaodeKey)
            ' When the INI has no map key, a default value is written first, and the line below
            ' reads the key back into appGaodeKey.
            If vGaodeKey.Length = 0 Then
                iniManager.WriteIni(ClassIniManager.EnumINI.appGaodeKey, "YOUR_GAODE_KEY")

            End If
            ' The taxi-call window's tips ask with this key (publicModule.appGaodeKey).
            appGaodeKey = iniManager.ReadIniValue(ClassIniManager.EnumINI.appGaodeKey)
            ' recDataDate starts at load time, and the form is hidden before ReconnectServer runs.
            recDataDate = Now()
            Me.Visible = False
            ReconnectServer()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try




    End Sub

    ''' <summary>
    ''' The menu item passes False, so CheckLogin goes straight to Relogin when already connected
    ''' and shows the logon dialog only when not connected.
    ''' </summary>
    Private Sub 登陆ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 登陆ToolStripMenuItem.Click
        CheckLogin(False)

    End Sub

    ''' <summary>
    ''' With fromLogin True it runs the logon dialog and acts on the result; with False it checks
    ''' the TCP connection and falls back to the True path when not connected.
    ''' </summary>
    Public Sub CheckLogin(ByVal fromLogin As Boolean)
        '检查登录状态
        Try
            If (fromLogin) Then
                ' If the dialog is already modal, its current DialogResult is used as is;
                ' otherwise it is shown modally over this form and the new result is taken. Cancel
                ' closes the main form only while isHasLogin is False, OK calls Relogin, and any
                ' other result does nothing.
                Dim result As DialogResult = UserLogonDialog.DialogResult
                With UserLogonDialog
                    If Not .Modal Then
                        result = .ShowDialog(Me)
                    End If
                End With
                Select Case (result)
                    Case Windows.Forms.DialogResult.Cancel
                        If Not isHasLogin Then
                            Me.Close()
                        End If
                    Case Windows.Forms.DialogResult.OK
                        Relogin()
                End Select
            Else
                If Me.TcpClientMain.IsConnected Then
                    Relogin()
                Else
                    CheckLogin(True)
                End If

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckLogin")
        End Try
    End Sub

    ''' <summary>
    ''' mystr(1) selects the phase: "begin" carries the expected total in mystr(2), and each "list"
    ''' carries one vehicle whose fields start at index 4.
    ''' </summary>
    Public Sub CmdVehicleList(ByVal mystr As String())
        Try

            Dim cmd As String = mystr(1)

            Select Case cmd
                Case "begin"

                    Try
                        ' The total is parsed with the form's provider. A non-numeric value throws
                        ' before Clear runs and is logged, which leaves the old list and
                        ' recVehicleEnd unchanged.
                        Me.totalVehicle = Convert.ToInt32(mystr(2), provider)
                        vehiclelist.Clear()

                        SynVehicleList()
                        ' recVehicleEnd is reset under vehicleLock, so the new download can again
                        ' trigger DoVehicleListEnd exactly once.
                        SyncLock vehicleLock
                            recVehicleEnd = False
                        End SyncLock
                        ShowDownloadStatus("正在下载车辆信息")
                        FrmGisClientNew.DataGridViewDisp.Rows.Clear()
                    Catch ex As Exception

                        FrmGisClientNew.SystemLogWrite(ex.Message + "VUpdate")
                    End Try
                Case "list"
                    Try

                        Dim vehicle As New ClassVehicleInfo
                        ' A record that fails to parse is dropped, and a TId already in the
                        ' dictionary is ignored. The first copy of a vehicle is kept, so
                        ' duplicates do not raise the count.
                        If vehicle.FromStr(mystr, 4) = False Then
                        Else
                            If vehiclelist.ContainsKey(vehicle.TId) Then
                            Else
                                vehiclelist.Add(vehicle.TId, vehicle)
                            End If


                        End If



                        ' Completion is detected by count as well as by "end". For example, with a
                        ' total of 120, the 120th distinct vehicle calls DoVehicleListEnd at once,
                        ' and the later "end" finds recVehicleEnd already True and returns. Exit
                        ' Sub here also skips the progress status update.
                        If vehiclelist.Count = totalVehicle Then
                            If recVehicleEnd Then Exit Sub
                            Me.DoVehicleListEnd()

                        End If

                        ShowDownloadStatus(String.Format("正在下载车辆信息{0}/{1}", vehiclelist.Count, totalVehicle))

                    Catch ex As Exception

                        FrmGisClientNew.SystemLogWrite(ex.Message + "VL")

                    End Try

                Case "end"
                    ShowDownloadStatus("车辆信息下载完成")
                    ' If "end" arrives with fewer vehicles than announced (say 118 of 120),
                    ' Relogin is called so the list is downloaded again, and the two counts are
                    ' logged.
                    If vehiclelist.Count = totalVehicle Then
                        If Me.recVehicleEnd Then Exit Sub
                        Me.DoVehicleListEnd()


                    Else
                        Relogin()
                        '获取车辆信息失败，重新下载
                        My.Application.Log.WriteEntry(String.Format("下载车辆信息失败，重新下载,vehicleList:{0},total:{1}", vehiclelist.Count, totalVehicle))

                    End If
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdVehicleList")
        End Try
    End Sub

    ''' <summary>
    ''' Marks the download as finished and queues FrmGisClientNew.LoadVehicleTree on a thread-pool
    ''' thread with vehiclelist as its state. Both steps happen under vehicleLock, so the flag
    ''' change and the queueing happen together.
    ''' </summary>
    Public Sub DoVehicleListEnd()
        Try

            SyncLock vehicleLock
                recVehicleEnd = True
                ThreadPool.QueueUserWorkItem(AddressOf FrmGisClientNew.LoadVehicleTree, vehiclelist)

            End SyncLock
            SynVehicleList()


            ' A group view command is sent only while loginOk is False. It is built from
            ' GetGroupCmdStr, followed by a comma, the center serial number and a closing ",;".
            If loginOk = False Then
                Dim tmpCmdStr As String = ModuleVehicle.GetGroupCmdStr("cmdgroup", "view", "")
                Dim cmd As String = tmpCmdStr & "," & UserInfo.CenterSN & ",;"
                SendToCommInvoke(cmd)
            End If
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message + "cmdregvehicleupdateok")
        End Try


    End Sub

    ''' <summary>
    ''' myStr(1) is the operation and myStr(2) its outcome. Where a vehicle record is included, its
    ''' fields start at index 4 and FromStr parses them before the outcome is checked.
    ''' </summary>
    Public Sub CmdVehicle(ByVal myStr As String())
        Try
            Dim cmd2 As String = myStr(1)
            Dim cmd3 = myStr(2)

            Select Case cmd2
                Case "verifyno"
                    Select Case cmd3
                        Case "exist" '查询是否存在
                            ' An existing plate matters only while the registration form is in add
                            ' mode (its button text) or modify mode; the user is then told and the
                            ' form closes. A "no" reply needs no action.
                            If FrmRegVehicle.btnRegNew.Text = "确定" Or FrmRegVehicle.IsMdyClick() Then
                                MsgBox("车牌号已存在", MsgBoxStyle.Critical, GetDisplayTitle())
                                FrmRegVehicle.Close()
                            End If
                        Case "no" '证明不存在，继续执行

                    End Select
                Case "verifyid"
                    Select Case cmd3
                        Case "exist"
                            Dim vehicleinfo1 As New ClassVehicleInfo
                            ' An existing terminal id is passed back to the registration form only
                            ' when the returned record parses.
                            If vehicleinfo1.FromStr(myStr, 4) Then
                                FrmRegVehicle.VerifyTerminalId(vehicleinfo1)
                            End If

                        Case "no"

                    End Select
                Case "add"
                    Dim vehicle As New ClassVehicleInfo
                    ' The record is parsed before the outcome is checked, so its VehicleNO can
                    ' appear in the failure message. On "ok", a TId already in the list is
                    ' reported as a failure and the existing entry is kept.
                    Dim vok As Boolean = vehicle.FromStr(myStr, 4)
                    Select Case cmd3
                        Case "ok" '添加成功

                            If vok Then
                                If vehiclelist.ContainsKey(vehicle.TId) Then
                                    MsgBox("车辆添加失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                Else
                                    vehiclelist.Add(vehicle.TId, vehicle)
                                    FrmRegVehicle.DataGridViewListAdd(vehicle)
                                    With FrmGisClientNew
                                        .AddVehicleToDisp(vehicle)
                                        .SetCheckState(vehicle)
                                    End With
                                    MsgBox("车辆添加成功" + vehicle.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                    SynVehicleList()
                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆添加失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)

                    End Select
                ' A scheduled re-download adds only vehicles with a new TId. Known vehicles are
                ' left unchanged, no message is shown and no check state is set.
                Case "redownload" '定时重新下载
                    Dim vehicleinfo As New ClassVehicleInfo
                    If vehicleinfo.FromStr(myStr, 4) Then
                        If vehiclelist.ContainsKey(vehicleinfo.TId) Then

                        Else
                            vehiclelist.Add(vehicleinfo.TId, vehicleinfo)
                            SynVehicleList()
                            FrmRegVehicle.DataGridViewListAdd(vehicleinfo)
                            With FrmGisClientNew
                                .AddVehicleToDisp(vehicleinfo)
                            End With
                        End If


                    End If
                ' Works like "add", except that an unparsable record returns at once and an
                ' already-listed TId is skipped without a message.
                Case "addexist"
                    Dim vehicle As New ClassVehicleInfo
                    Dim vok As Boolean = vehicle.FromStr(myStr, 4)

                    If vok = False Then
                        Exit Sub
                    End If
                    Select Case cmd3
                        Case "ok" '添加成功
                            If vehicle IsNot Nothing Then
                                If vehiclelist.ContainsKey(vehicle.TId) Then

                                Else
                                    vehiclelist.Add(vehicle.TId, vehicle)
                                    SynVehicleList()
                                    FrmRegVehicle.DataGridViewListAdd(vehicle)
                                    With FrmGisClientNew
                                        .AddVehicleToDisp(vehicle)
                                        .SetCheckState(vehicle)
                                    End With
                                    MsgBox("车辆添加成功" + vehicle.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)

                                End If
                            End If
                        Case "fail"
                            MsgBox("车辆添加失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select

                ' An update replaces the dictionary entry only when the TId is already known, then
                ' refreshes both forms with the same calls used for new vehicles. An unknown TId
                ' is reported as a failed update.
                Case "update"
                    Dim vehicle As New ClassVehicleInfo
                    Dim vok As Boolean = vehicle.FromStr(myStr, 4)

                    If vok = False Then
                        Exit Sub
                    End If
                    Select Case cmd3
                        Case "ok" '更新成功
                            If vehicle IsNot Nothing Then
                                If vehiclelist.ContainsKey(vehicle.TId) Then
                                    vehiclelist(vehicle.TId) = vehicle
                                    SynVehicleList()
                                    FrmRegVehicle.DataGridViewListAdd(vehicle)
                                    FrmGisClientNew.AddVehicleToDisp(vehicle)
                                    FrmGisClientNew.SetCheckState(vehicle)

                                    MsgBox("车辆更新成功" + vehicle.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                Else
                                    MsgBox("车辆更新失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                End If

                            End If

                        Case "fail"
                            MsgBox("车辆更新失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                    End Select
                ' On "ok" the entry is removed from the dictionary, SynVehicleList runs, and the
                ' row is then removed from both grids by TId. An unknown TId is reported as a
                ' failed delete.
                Case "delete"
                    Dim vehicle As New ClassVehicleInfo
                    If vehicle.FromStr(myStr, 4) = False Then
                        Exit Sub
                    End If


                    Select Case cmd3
                        Case "ok" '删除成功
                            If vehicle IsNot Nothing Then
                                If vehiclelist.ContainsKey(vehicle.TId) = False Then
                                    MsgBox("车辆删除失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                Else
                                    vehiclelist.Remove(vehicle.TId)
                                    SynVehicleList()
                                    FrmRegVehicle.RemoveRowFromDataGridView(vehicle.TId)

                                    FrmGisClientNew.RemoveRowFromDataGridViewDisp(vehicle.TId)

                                    MsgBox("车辆删除成功" + vehicle.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                End If
                            End If


                        Case "fail"

                            MsgBox("车辆删除失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)

                    End Select
                ' The client handles this exactly like "delete": same dictionary removal, grid
                ' updates and messages.
                Case "deletedb"
                    Dim vehicle As New ClassVehicleInfo
                    If vehicle.FromStr(myStr, 4) = False Then
                        Exit Sub
                    End If
                    Select Case cmd3
                        Case "ok"
                            If vehicle IsNot Nothing Then
                                If vehiclelist.ContainsKey(vehicle.TId) = False Then
                                    MsgBox("车辆删除失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)
                                Else
                                    vehiclelist.Remove(vehicle.TId)
                                    SynVehicleList()
                                    FrmRegVehicle.RemoveRowFromDataGridView(vehicle.TId)
                                    FrmGisClientNew.RemoveRowFromDataGridViewDisp(vehicle.TId)

                                    MsgBox("车辆删除成功" + vehicle.VehicleNO, MsgBoxStyle.Information, GetDisplayTitle)
                                End If
                            End If


                        Case "fail"

                            MsgBox("车辆删除失败" + vehicle.VehicleNO, MsgBoxStyle.Critical, GetDisplayTitle)

                    End Select

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdVehicle")
        End Try


    End Sub

    ''' <summary>
    ''' Collects report rows between "begin" and "end", and passes the whole batch to
    ''' FormMultiDetailsReport.BatchSMAdd only at "end".
    ''' </summary>
    Public Sub CmdMultiDetailReport(ByVal myStr As String())
        Try
            Dim myCmd As String = myStr(1)


            Select Case myCmd
                Case "begin"
                    FormMultiDetailsReport.ToolStripStatusLabel1.Text = "下载开始"

                    ' "begin" clears the buffer, so a new report never includes rows from the
                    ' previous one.
                    multiDetailsReportList.Clear()
                Case "list"
                    Dim vno As String = myStr(2)
                    Dim idx As Integer = myStr(3)
                    Dim info As New ClassSendMsg
                    ' The vehicle number from myStr(2) replaces whatever FromStr set. Rows that
                    ' fail to parse are skipped, but the status text still changes.
                    If info.FromStr(myStr, 4) Then
                        info.Vno = vno
                        multiDetailsReportList.Add(info)

                    End If
                    FormMultiDetailsReport.ToolStripStatusLabel1.Text = "正在下载" + vno
                Case "end"
                    With FormMultiDetailsReport
                        .ToolStripStatusLabel1.Text = "下载完成"
                        .BatchSMAdd(multiDetailsReportList)
                    End With
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdReport")
        End Try

    End Sub


End Class
