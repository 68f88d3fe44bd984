Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports WindowsControlLibrary

''' <summary>
''' The members of the monitor window that FrmMain and the other windows call and that no other
''' piece holds: the logs and lists at the bottom, the vehicles' positions and alerts that the
''' service center pushes (DoRecStrByThread), the vehicle tree, the saved views and the map tools.
''' </summary>
Partial Public Class FrmGisClientNew

    Private Delegate Sub DelegateLogWrite(ByVal logStr As String, ByVal logTime As DateTime)
    Private Delegate Sub DelegateObjectInvoke(ByVal o As Object)
    Private Delegate Sub DelegateStringsInvoke(ByVal mySplit() As String)

    ''' <summary>The tool the next map click uses (navistartpoint, naviendpoint, ...).</summary>
    Public Property GMapCursorName As String = String.Empty

#Region "日志"
    ''' <summary>Adds a line to the system log at the bottom (newest first).</summary>
    Public Sub SystemLogWrite(ByVal logStr As String)
        LogWrite(DataGridViewSystemLog, logStr, Now)
    End Sub

    ''' <summary>Adds a line to the command log at the bottom (newest first).</summary>
    Public Sub CmdLogWrite(ByVal logStr As String)
        LogWrite(DataGridViewCmdLogList, logStr, Now)
    End Sub

    ''' <summary>Adds a line with its own time to the command log (downloaded operation logs).</summary>
    Public Sub CmdLogWriteDoInvokeOnly(ByVal logStr As String, ByVal logTime As DateTime)
        LogWrite(DataGridViewCmdLogList, logStr, logTime)
    End Sub

    Private Sub LogWrite(ByVal dgv As DataGridView, ByVal logStr As String, ByVal logTime As DateTime)
        Try
            If dgv Is Nothing OrElse Not Me.IsHandleCreated Then Exit Sub
            If dgv.InvokeRequired Then
                dgv.BeginInvoke(New Action(Of DataGridView, String, DateTime)(AddressOf LogWrite), dgv, logStr, logTime)
                Exit Sub
            End If
            dgv.Rows.Insert(0, logTime, logStr)
            ' The log keeps the newest 1000 lines.
            If dgv.Rows.Count > 1000 Then dgv.Rows.RemoveAt(dgv.Rows.Count - 1)
        Catch ex As Exception
            ' The log grids are the log: a line that cannot be shown is only traced.
            Debug.WriteLine("LogWrite: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Shows a short notice beside the clock (the tray icon's balloon).</summary>
    Public Sub PopNotify(ByVal msg As String)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateObjectInvoke(Sub(o) PopNotify(CStr(o))), New Object() {msg})
                Exit Sub
            End If
            Me.NotifyIconGis.BalloonTipText = msg
            Me.NotifyIconGis.ShowBalloonTip(3000)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "PopNotify")
        End Try
    End Sub

    ''' <summary>Plays the sound of an alert type (EnumALertSoundType), from the program's resources.</summary>
    Public Sub AlertPlaySound(ByVal soundType As Byte)
        Try
            Dim s As IO.Stream = Nothing
            Select Case CType(soundType, EnumALertSoundType)
                Case EnumALertSoundType.moving : s = My.Resources.moving
                Case EnumALertSoundType.onLine : s = My.Resources.Online
                Case EnumALertSoundType.offLine : s = My.Resources.Offline
                Case EnumALertSoundType.overspeed : s = My.Resources.overspeed
                Case EnumALertSoundType.powerCutOff : s = My.Resources.powercutoff
                Case EnumALertSoundType.无 : Exit Sub
                Case Else : s = My.Resources.Warn
            End Select
            If s Is Nothing Then Exit Sub
            Using player As New Media.SoundPlayer(s)
                player.Play()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Warning, "AlertPlaySound")
        End Try
    End Sub
#End Region

#Region "列表"
    ''' <summary>Adds a driver's sign-in or sign-out to the driver log.</summary>
    Public Sub AddDataGridviewDWL(ByVal driverName As String, ByVal vno As String, ByVal logDate As DateTime, ByVal state As Byte)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String, String, DateTime, Byte)(AddressOf AddDataGridviewDWL), driverName, vno, logDate, state)
            Exit Sub
        End If
        Me.DataGridViewDriverWorkLog.Rows.Insert(0, vno, driverName, logDate, If(state = 1, "签到", "签退"))
    End Sub

    ''' <summary>Adds a message a vehicle sent to the message list.</summary>
    Public Sub AddMsgList(ByVal msgContent As String, ByVal vno As String, ByVal recTime As DateTime)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String, String, DateTime)(AddressOf AddMsgList), msgContent, vno, recTime)
            Exit Sub
        End If
        Me.DataGridViewMsgList.Rows.Insert(0, vno, msgContent, recTime)
    End Sub

    ''' <summary>A thread-pool entry (WaitCallback) that lists downloaded alerts.</summary>
    Public Sub AddAlertMsgListDoInvoke(ByVal alertMsgs As Object)
        AddAlertMsgListDoInvokeOnly(CType(alertMsgs, List(Of ClassAlertMsg)))
    End Sub

    ''' <summary>Lists alerts in the alert grid, newest first.</summary>
    Public Sub AddAlertMsgListDoInvokeOnly(ByVal alertMsgs As List(Of ClassAlertMsg))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateObjectInvoke(AddressOf AddAlertMsgListDoInvoke), New Object() {alertMsgs})
            Exit Sub
        End If
        Try
            For Each a As ClassAlertMsg In alertMsgs.ToList()
                Me.DataGridViewAlertMsg.Rows.Insert(0, a.Vno, a.MsgContent, a.AlertTime, a.Longtitude, a.Latitude, a.IsBatched, a.WhoBatch, a.BatchDate, a.BatchDetails, a.BatchCsn, a.WhyAlert)
            Next
        Catch ex As Exception
            SystemLogWrite("AddAlertMsgList:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Lists the vehicles offline in the period of 离线统计 (the center's "cmdoflc") in its grid.</summary>
    Public Sub AddOfflineCar(ByVal cars As Dictionary(Of Int32, ClassSendMsg))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateObjectInvoke(Sub(o) AddOfflineCar(CType(o, Dictionary(Of Int32, ClassSendMsg)))), New Object() {New Dictionary(Of Int32, ClassSendMsg)(cars)})
            Exit Sub
        End If
        Me.DataGridViewOfflineReport.Rows.Clear()
        For Each sm As ClassSendMsg In cars.Values
            Dim v As ClassVehicleInfo = GetVehicleInfoByTId(sm.MyTerminalID, vehiclelist)
            Me.DataGridViewOfflineReport.Rows.Add(If(v Is Nothing, sm.MyTerminalID, v.VehicleNO), "离线", sm.MyRecDate)
        Next
    End Sub

    ''' <summary>Lists the offline records; with the batch right their handling columns show too.</summary>
    Public Sub GpsOfflineLogWrite(ByVal offLineList As List(Of ClassOffline), ByVal isBatch As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of List(Of ClassOffline), Boolean)(AddressOf GpsOfflineLogWrite), New List(Of ClassOffline)(offLineList), isBatch)
            Exit Sub
        End If
        For Each o As ClassOffline In offLineList
            Me.DataGridViewOffline.Rows.Insert(0, o.Vno, "离线", o.OfflineDate, o.WhyOffline, o.IsBatched, o.Csn, o.BatchDate, o.BatchDetails)
        Next
        BatchGpsLiXianDisplay(isBatch)
    End Sub

    ''' <summary>The offline handling columns show only with the right to handle offline vehicles.</summary>
    Public Sub BatchGpsLiXianDisplay(ByVal isBatch As Boolean)
        For Each c As String In {"ColumnWhyOffline", "ColumnIsBatched", "ColumnCsn", "ColumnBatchDate", "ColumnBatchDetails", "ColumnOfflineBatch"}
            If Me.DataGridViewOffline.Columns.Contains(c) Then Me.DataGridViewOffline.Columns(c).Visible = isBatch
        Next
    End Sub

    ''' <summary>The alert handling columns show only with the right to handle alerts.</summary>
    Public Sub BatchAlertDisplay(ByVal isBatch As Boolean)
        For Each c As String In {"ColumnAlertIsBatched", "ColumnAlertWhoBatch", "ColumnAlertBatchDate", "ColumnAlertBatchDetails", "ColumnAlertCsn", "ColumnWhyAlert", "ColumnAlertBatch"}
            If Me.DataGridViewAlertMsg.Columns.Contains(c) Then Me.DataGridViewAlertMsg.Columns(c).Visible = isBatch
        Next
    End Sub

    ''' <summary>The maintenance (保养) page shows only with the right to set distance tips.</summary>
    Public Sub BatchGpsBaoYang(ByVal isBatch As Boolean)
        For Each c As String In {"ColumnIsBatch", "ColumnBatchCmd"}
            If Me.DataGridViewBaoYang.Columns.Contains(c) Then Me.DataGridViewBaoYang.Columns(c).Visible = isBatch
        Next
    End Sub
#End Region

#Region "车辆"
    ''' <summary>
    ''' Sets the cells of a row of the monitor grid; a tid or memo of Nothing keeps the cell.
    ''' </summary>
    Public Sub SetRowValues(ByVal row As DataGridViewRow, ByVal recNow As Boolean, ByVal groupName As String, ByVal vno As String, ByVal speed As Object,
                            ByVal lng As Object, ByVal lat As Object, ByVal fangXiang As Object, ByVal addr As Object, ByVal interval As Object,
                            ByVal recDate As DateTime, ByVal valide As String, ByVal online As String, ByVal loadOn As String, ByVal powerOn As String,
                            ByVal other As String, ByVal weight As Object, ByVal tid As String, ByVal memo As String)
        With row
            .Cells("ColRecNow").Value = recNow
            .Cells("ColGroupName").Value = groupName
            .Cells("colVehicleName").Value = vno
            .Cells("colVehicleSpeed").Value = speed
            .Cells("colAngle").Value = fangXiang
            .Cells("ColAreaName").Value = addr
            .Cells("colInterval").Value = interval
            .Cells("colDate").Value = recDate
            .Cells("colIsValide").Value = valide
            .Cells("colIsOnline").Value = online
            .Cells("ColumnIsLoadOn").Value = loadOn
            .Cells("ColumnIsPowerOn").Value = powerOn
            .Cells("ColumnWeight").Value = weight
            .Cells("ColumnOther").Value = other
            .Cells("colLongtitude").Value = lng
            .Cells("colLatitude").Value = lat
            If tid IsNot Nothing Then .Cells("ColumnTerminalID").Value = tid
            If memo IsNot Nothing Then .Cells("ColumnMemo").Value = memo
        End With
        ' The status list (状态列表), once open, follows the row.
        If FormVehicleStatus.IsHandleCreated Then FormVehicleStatus.ModiStatusOnlineDo(row)
    End Sub

    ''' <summary>The last position in a terminal's row of the monitor grid, when the message has none.</summary>
    Public Sub GetLngLatFromDataGridDisp(ByRef lng As Double, ByRef lat As Double, ByVal tid As String)
        Dim r As Integer = dataGridDispManager.GetRowNum(tid)
        If r < 0 OrElse r >= Me.DataGridViewDisp.Rows.Count Then Exit Sub
        With Me.DataGridViewDisp.Rows(r)
            lng = CDbl(.Cells("colLongtitude").Value)
            lat = CDbl(.Cells("colLatitude").Value)
        End With
    End Sub

    ''' <summary>Empties the monitor grid, the vehicle markers and the vehicles of the last login.</summary>
    Public Sub ClearAllVehicles()
        Try
            Me.DataGridViewDisp.Rows.Clear()
            If dataGridDispManager IsNot Nothing Then dataGridDispManager.Clear()
            If lyrMyLayer IsNot Nothing Then lyrMyLayer.Markers.Clear()
            If vArray IsNot Nothing Then vArray.Clear()
        Catch ex As Exception
            SystemLogWrite("ClearAllVehicles:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A thread-pool entry (WaitCallback, FrmMain.DoVehicleListEnd): puts the downloaded vehicles in
    ''' the monitor grid and the vehicle lists and builds the vehicle tree.
    ''' </summary>
    Public Sub LoadVehicleTree(ByVal vl As Object)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateObjectInvoke(AddressOf LoadVehicleTree), New Object() {vl})
            Exit Sub
        End If
        Try
            Dim vh As Hashtable = CType(vl, Hashtable)
            Me.VehicleList = vh
            CmdVehicleListAddDisp(vh)
            If FormVehicleTree.IsHandleCreated Then FormVehicleTree.LoadTree()
            If FrmSearchList.IsHandleCreated Then FrmSearchList.ShowList(String.Empty)
        Catch ex As Exception
            SystemLogWrite("LoadVehicleTree:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Checks every vehicle of the monitor grid (appShowCheckAll off).</summary>
    Public Sub SelectAllGroup()
        For Each r As DataGridViewRow In Me.DataGridViewDisp.Rows
            r.Cells("ColRecNow").Value = True
        Next
    End Sub

    ''' <summary>Scrolls the monitor grid back to its first row.</summary>
    Public Sub ScrollDisplay()
        If Me.DataGridViewDisp.Rows.Count > 0 Then Me.DataGridViewDisp.FirstDisplayedScrollingRowIndex = 0
    End Sub

    ''' <summary>Centres the map on a vehicle's marker; with zoomIn the map also zooms to street level.</summary>
    Public Sub SetMapCenterByTid(ByVal tid As String, ByVal zoomIn As Boolean)
        Dim lng As Double, lat As Double
        GetLngLatFromDataGridDisp(lng, lat, tid)
        If lng = 0 AndAlso lat = 0 Then Exit Sub
        If zoomIn Then
            MapCenter(lng, lat, GMapMain, CSng(Math.Max(GMapMain.Zoom, 15)))
        Else
            MapCenter(lng, lat, GMapMain, False)
        End If
    End Sub

    ''' <summary>Shows the tracked vehicle's number in the status line.</summary>
    Public Sub ShowVehicleNoForTrAck()
        If String.IsNullOrEmpty(trAckVID) Then
            PopNotify("取消跟踪")
        Else
            PopNotify("正在跟踪" & trAckVID)
        End If
    End Sub

    ''' <summary>
    ''' Handles what the service center pushes after login and DoRecStr does not list: field 0 is
    ''' the kind (AckInfo: 17 a position at the terminal's interval, 23 an alert, 19 a message),
    ''' the position follows from field 1 (ClassSendMsg.FromStr). The vehicle's row and marker
    ''' move; an alert is listed and sounded (CmdAlertInvoke); a message goes to the message list.
    ''' </summary>
    Public Sub DoRecStrByThread(ByVal mySplit() As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateStringsInvoke(AddressOf DoRecStrByThread), New Object() {mySplit})
            Exit Sub
        End If
        Try
            Dim kind As Integer
            If Not Integer.TryParse(mySplit(0), kind) Then Exit Sub
            Dim sm As New ClassSendMsg
            If Not sm.FromStr(mySplit, 1) Then Exit Sub
            sm.MyProtocolNo = kind
            sm.SystemTime = Now
            Dim v As ClassVehicleInfo = GetVehicleInfoByTId(sm.MyTerminalID, vehiclelist)
            If v Is Nothing Then Exit Sub
            sm.Vno = v.VehicleNO
            ' Tag is the position's address, the grid's 所在地 (as 001's reports keep it): the center's position carries none.
            sm.Tag = String.Empty
            Select Case CType(kind, AckInfo)
                Case AckInfo.RecMessage
                    CmdRecMsg(sm)
                    Exit Sub
                Case AckInfo.RecAlert
                    CmdAlertInvoke(sm)
            End Select
            ' The vehicle's latest record by plate, which the nearby-vehicle search (GetVehicleListByDistance) reads.
            SyncLock vArray.SyncRoot
                If Not vArray.ContainsKey(v.VehicleNO) Then vArray(v.VehicleNO) = New ClassMonitor
                CType(vArray(v.VehicleNO), ClassMonitor).FromSendMsg(sm)
            End SyncLock
            DataGridDispAddDoInvoke(New Object() {v, sm})
            If lyrMyLayer IsNot Nothing Then
                DrawCar(sm, v.VehicleNO, lyrMyLayer, kind = AckInfo.RecAlert, GMapMain, trAckVID, isVnoAlwaysDisplayed, v.VehicleType, CType(CUShort(sm.MyRecBytesTotal), EnumGBAlarm))
            End If
            DoSingleMonitor(v, sm)
        Catch ex As Exception
            SystemLogWrite("DoRecStrByThread:" & ex.Message)
        End Try
    End Sub
#End Region

#Region "地图"
    ''' <summary>Shows the whole of China.</summary>
    Public Sub ShowEntireMap()
        MapCenter(105.0, 35.0, GMapMain, 4.0!)
    End Sub

    ''' <summary>Clears the routes of the temporary layer (route previews).</summary>
    Public Sub ClrTempLyrRoutes()
        If myTempPointLyr IsNot Nothing Then myTempPointLyr.Routes.Clear()
    End Sub

    ''' <summary>Saves the current map view under a name the user gives, in the view list file.</summary>
    Public Sub SaveView()
        Try
            Dim name As String = Trim(InputBox("请输入视野名称", GetDisplayTitle()))
            If name.Length = 0 OrElse name.Contains(",") OrElse name.Contains(";") Then Exit Sub
            viewList.RemoveAll(Function(x) x.ViewName = name)
            Dim v As New PublicClass.ViewList
            v.ViewName = name
            v.Zoom = CSng(GMapMain.Zoom)
            v.X = CSng(GMapMain.Position.Lng)
            v.Y = CSng(GMapMain.Position.Lat)
            viewList.Add(v)
            WriteViewList()
        Catch ex As Exception
            SystemLogWrite("SaveView:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Deletes the view chosen in the view list.</summary>
    Public Sub DeleteView()
        Try
            Dim name As String = Me.ComboBoxViewList.Text
            If viewList.RemoveAll(Function(x) x.ViewName = name) > 0 Then WriteViewList()
        Catch ex As Exception
            SystemLogWrite("DeleteView:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Writes the views as "name,zoom,x,y;" records, the form ViewListInit reads.</summary>
    Private Sub WriteViewList()
        Dim sb As New Text.StringBuilder
        For Each v As PublicClass.ViewList In viewList
            sb.Append(String.Format(provider, "{0},{1},{2},{3};", v.ViewName, v.Zoom, v.X, v.Y))
        Next
        My.Computer.FileSystem.WriteAllText(viewListFile, sb.ToString(), False)
        ViewListInit()
    End Sub

    ''' <summary>Selects a rectangle on the map for a search (vehicles in an area, the pass-here query).</summary>
    Public Sub SearchRect(ByVal cursorType As EnumCursorType)
        GMapMain.Cursor.Tag = WindowsControlLibrary.ModulePublicFunction.GetCursorTagStr(cursorType)
        GMapCursorName = [Enum].GetName(GetType(EnumCursorType), cursorType)
    End Sub

    ''' <summary>The navigation route between two points of FormNavigation, drawn on the temporary layer.</summary>
    Public Sub SetNavigateValue(ByVal startPoint As PointLatLng, ByVal endPoint As PointLatLng, ByVal isAvoidHighway As Boolean, ByVal isWalking As Boolean)
        Try
            CreateTempLyr(GMapMain, myTempPointLyr)
            ClrTempLyrRoutes()
            Dim r As New GMapRoute(New List(Of PointLatLng) From {startPoint, endPoint}, "navigate")
            myTempPointLyr.Routes.Add(r)
            GMapMain.ZoomAndCenterRoute(r)
        Catch ex As Exception
            SystemLogWrite("SetNavigateValue:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Opens the navigation window for the vehicle chosen in the monitor grid (一键导航).</summary>
    Public Sub OneKeyNavi()
        With FormNavigation
            If Not .Visible Then .Show(FrmMain)
        End With
    End Sub

    ''' <summary>
    ''' Asks the address of a report point on the address link (统计报表, the report's column in IndexID); the answer goes
    ''' to FormMutiReport.SetAddr. Returns the point's coordinates meanwhile.
    ''' </summary>
    Public Function GetAreaNameForReport(ByVal lng As Double, ByVal lat As Double, ByVal src As EnumReportSrcAddr) As String
        AskAddr(lng, lat, EnumAddrReqCmdSrc.统计报表, src)
        Return String.Format("{0:f5},{1:f5}", lng, lat)
    End Function

    ''' <summary>Asks the address of a place on the address link; the answer comes back with the same source and index.</summary>
    Public Sub AskAddr(ByVal lng As Double, ByVal lat As Double, ByVal cmdSrc As EnumAddrReqCmdSrc, ByVal indexId As Integer)
        Using addrReq As New ClassAddrReq With {.AddrCmd = EnumAddrCmd.请求地址, .CmdSrc = cmdSrc, .Lng = CSng(lng), .Lat = CSng(lat), .SocketID = -1, .IndexID = indexId}
            SendAddr(addrReq.ToBytes)
        End Using
    End Sub

    ''' <summary>Sends an address request, framed as the answers come, on the address link (TcpClientAddr).</summary>
    Public Sub SendAddr(ByVal data() As Byte)
        If TcpClientAddr Is Nothing Then Exit Sub
        If addrManager Is Nothing Then addrManager = New ClassPacketManager
        TcpClientAddr.Send(addrManager.GetEscap(data))
    End Sub

    ''' <summary>
    ''' Lists the addresses found (the GaoDe tips of the search box, or the center's "cmdqueryaddr")
    ''' in the search box of the map, by name; choosing one hands its tip to BatchGaoDeSearch.
    ''' </summary>
    Public Sub DoAddAddrManagerInvoke(ByVal tips As List(Of NetLibrary.GaoDe.ClassGaoDeTip))
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateObjectInvoke(Sub(o) DoAddAddrManagerInvoke(CType(o, List(Of NetLibrary.GaoDe.ClassGaoDeTip)))), New Object() {tips})
            Exit Sub
        End If
        If tips Is Nothing Then Exit Sub
        With Me.ToolStripTextBoxSearch.ComboBox
            .DataSource = tips
            .DisplayMember = "name"
        End With
    End Sub

    Private Sub gaodeAddrManager_recGaoDeTips(o As Object, GaoDeTipsResult As NetLibrary.GaoDe.ClassGaoDeTipsResult, recStr As String) Handles gaodeAddrManager.recGaoDeTips
        If GaoDeTipsResult IsNot Nothing Then
            DoAddAddrManagerInvoke(GaoDeTipsResult.tips)
        End If
    End Sub

    ''' <summary>
    ''' Opens the vehicle command window on a command page (tabName) with its radio button checked,
    ''' for the vehicles checked in the monitor grid.
    ''' </summary>
    Public Sub CallSubFunction(ByVal tabName As String, ByVal rd As RadioButton, ByVal rdMenu As RadioButton)
        With FrmVehicleCtrl
            rd.Checked = True
            rdMenu.Checked = True
            .ShowTab(tabName)
            For Each r As DataGridViewRow In Me.DataGridViewDisp.Rows
                If CBool(If(r.Cells("ColRecNow").Value, False)) Then .TreeViewVehicleCtrlSel(CStr(r.Cells("colVehicleName").Value))
            Next
            .Show(FrmMain)
        End With
    End Sub

    ''' <summary>Opens the vehicle command window on a menu page and a command page for one vehicle.</summary>
    Public Sub CallSubFunction(ByVal tabName As String, ByVal rd As RadioButton, ByVal menuTabName As String, ByVal vno As String)
        With FrmVehicleCtrl
            .ShowTabForMenu(menuTabName)
            .ShowTab(tabName)
            rd.Checked = True
            .TreeViewVehicleCtrlSel(vno)
            .Show(FrmMain)
        End With
    End Sub
#End Region
#Region "地图与监控的补充"
    Private flashVno As String = String.Empty

    ''' <summary>A message list downloaded from the center ({log name, terminal id, text, time}).</summary>
    Public Sub CmdRecMsg(ByVal mystr() As String)
        Try
            Dim sm As New ClassSendMsg
            sm.MyTerminalID = If(mystr.Length > 1, mystr(1), "")
            sm.MyRemoteHostIP = If(mystr.Length > 2, mystr(2), "")
            Dim recDate As DateTime
            If mystr.Length > 3 AndAlso DateTime.TryParse(mystr(3), recDate) Then sm.MyRecDate = recDate
            CmdRecMsg(sm)
        Catch ex As Exception
            SystemLogWrite("CmdRecMsg:" & ex.Message)
        End Try
    End Sub

    ''' <summary>The interval shown for a vehicle when its own is not shown: the last one it reported.</summary>
    Public Function ReturnInterval(ByVal vno As String) As String
        If vArray IsNot Nothing AndAlso vArray.ContainsKey(vno) Then
            Dim m As ClassMonitor = CType(vArray(vno), ClassMonitor)
            If m IsNot Nothing Then Return CStr(m.MyRecInterval)
        End If
        Return String.Empty
    End Function

    ''' <summary>Lists alerts that arrive one by one (CmdAlertInvoke) in the alert grid.</summary>
    Public Sub AddAlertMsgByThread(ByVal alerts As List(Of ClassAlertMsg))
        AddAlertMsgListDoInvokeOnly(alerts)
    End Sub

    ''' <summary>Saves a picture of the map when an alert comes (appAutoSaveAlertImage), under AlertImage beside the program.</summary>
    Public Sub SubAutoSaveAlertImage(ByVal vno As String, ByVal alert As EnumGBAlarm, ByVal content As String)
        Try
            Dim dir As String = IO.Path.Combine(Application.StartupPath, "AlertImage")
            IO.Directory.CreateDirectory(dir)
            Using img As Image = GMapMain.ToImage()
                img.Save(IO.Path.Combine(dir, String.Format("{0}_{1}_{2:yyyyMMddHHmmss}.png", vno, CInt(alert), Now)), Drawing.Imaging.ImageFormat.Png)
            End Using
        Catch ex As Exception
            SystemLogWrite("SubAutoSaveAlertImage:" & ex.Message)
        End Try
    End Sub

    ''' <summary>A vehicle renamed: its row of the monitor grid is found under the new number.</summary>
    Public Sub ChangeDatagridviewRowVehicleno(ByVal tid As String, ByVal vno As String)
        dataGridDispManager.ChangeVno(tid, vno)
    End Sub

    ''' <summary>Centres the map on a vehicle's marker and lets it flash (TimerFlash).</summary>
    Public Sub SetFlash(ByVal vno As String)
        Try
            If lyrMyLayer Is Nothing Then Exit Sub
            Dim gm As GMap.NET.WindowsForms.Markers.GMarkerGoogle = GetGMarkerIndex(vno, lyrMyLayer)
            If gm Is Nothing Then Exit Sub
            flashVno = vno
            GMapMain.Position = gm.Position
            TimerFlash.Enabled = True
        Catch ex As Exception
            SystemLogWrite("SetFlash:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Thread-pool entry of the batch refresh: draws one vehicle ({vehicle, position}) on the form's thread.</summary>
    Public Sub DrawCarInvoke(ByVal o As Object)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New DelegateObjectInvoke(AddressOf DrawCarInvoke), New Object() {o})
            Exit Sub
        End If
        Try
            Dim vi As ClassVehicleInfo = o(0)
            Dim sm As ClassSendMsg = o(1)
            If lyrMyLayer IsNot Nothing Then DrawCar(sm, vi.VehicleNO, lyrMyLayer, False, GMapMain, trAckVID, isVnoAlwaysDisplayed, vi.VehicleType, EnumGBAlarm.AllandAngleAlarm)
        Catch ex As Exception
            SystemLogWrite("DrawCarInvoke:" & ex.Message)
        End Try
    End Sub

    ''' <summary>Marks a found address ({text, position, zoom}) on the search layer and centres the map on it.</summary>
    Public Sub CreateSearchAddr(ByVal para As Object)
        Try
            CreateSearchLyr(GMapMain, searchLyr)
            Dim p As PointLatLng = CType(para(1), PointLatLng)
            Dim m As New GMap.NET.WindowsForms.Markers.GMarkerGoogle(p, GMap.NET.WindowsForms.Markers.GMarkerGoogleType.red_pushpin)
            m.ToolTipText = CStr(para(0))
            m.ToolTipMode = MarkerTooltipMode.Always
            searchLyr.Markers.Add(m)
            GMapMain.Position = p
        Catch ex As Exception
            SystemLogWrite("CreateSearchAddr:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The address queries go to the service center on a second connection (TcpClientAddr), at the
    ''' serverIP/serverPort of pelnera.ini.
    ''' </summary>
    Public Sub ConnectForAddr()
        Try
            Dim ip As String = iniManager.ReadIniValue(ClassIniManager.EnumINI.serverIP)
            Dim port As Integer
            If ip.Length = 0 OrElse Not Integer.TryParse(iniManager.ReadIniValue(ClassIniManager.EnumINI.serverPort), port) Then Exit Sub
            If TcpClientAddr Is Nothing Then TcpClientAddr = New ClassTcpClient
            TcpClientAddr.Connect(ip, port, True)
        Catch ex As Exception
            SystemLogWrite("ConnectForAddr:" & ex.Message)
        End Try
    End Sub
#End Region
End Class
