' Handles the vehicle side of the monitoring form: incoming alert and message commands, the
' monitor list of vehicles, the right-click vehicle commands, the download buttons, the
' status-line timers and the answers from the address service. An alert goes through
' CmdAlertInvoke, which filters it by the display settings, records it in alertMsgList, plays a
' sound, marks the vehicle's monitor entry and marker, and then fills the alert grid, the
' notification and the status line. The monitor grid DataGridViewDisp is kept in step with
' dataGridDispManager, which maps terminal IDs to row indexes, so rows must only be added or
' rebuilt through the methods here that update both. Timer events from System.Timers run off the
' form's thread and hand their work to it with BeginInvoke, and the address answers are marshalled
' the same way.
Imports CommonDll
Imports WindowsControlLibrary
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders
Imports System.Web
Imports System.Drawing
Imports System.Threading
Imports System.Drawing.Imaging
Imports NetLibrary
Imports WeifenLuo
Imports System.Data.OleDb
Imports GMap.NET.WindowsForms.ToolTips
Imports System.Net.Sockets
Imports NetLibrary.Mapx
Imports NetLibrary.GpsUnit

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent


    ''' <summary>
    ''' Turns one alert command into a map, sound and list update. The vehicle is found by terminal
    ''' ID, and an unknown terminal is ignored. The inner and outer Try blocks log failures under
    ''' different tags, so a failure after the alert is built is logged as "AddAlertMsgList" and one
    ''' before it as "CmdAlert".
    ''' </summary>
    Public Sub CmdAlertInvoke(ByVal sendmsg As WindowsControlLibrary.ClassSendMsg)
        Try
            Dim v As ClassVehicleInfo = GetVehicleInfoByTId(sendmsg.MyTerminalID, vehiclelist)
            If v Is Nothing Then Exit Sub
            ' The alarm code travels in MyRecBytesTotal: a value of "5" becomes 5. A value above
            ' 65535 overflows CUShort and is logged by the outer Catch as "CmdAlert".
            Dim curalert As EnumGBAlarm = CUShort(Convert.ToInt64(sendmsg.MyRecBytesTotal, provider))
            Dim alertstr As String = GetAlertStr(curalert, sendmsg.MyRemoteHostIP) & sendmsg.MySendInfoSeq
            ' Each display flag that is switched off drops one kind of alarm before anything is
            ' recorded or shown.
            If Not appDisplayGateway Then
                If curalert = EnumGBAlarm.盗警 Then Exit Sub
            End If
            If Not appDisplayOverspeed Then
                If curalert = EnumGBAlarm.超速报警 Then Exit Sub
            End If
            If Not appDisplayPowerCut Then
                If curalert = EnumGBAlarm.紧急报警 Then Exit Sub
            End If
            If Not appDisplayEmergent Then
                If curalert = EnumGBAlarm.碰撞侧翻报警 Then Exit Sub
            End If
            Try
                ' A longitude whose text is shorter than three characters, such as "0", counts as
                ' having no position, so the last position shown in the monitor grid for this
                ' terminal is used instead.
                If sendmsg.MyRecLongtitude.ToString.Length < 3 Then
                    Me.GetLngLatFromDataGridDisp(sendmsg.MyRecLongtitude, sendmsg.MyRecLatitude, sendmsg.MyTerminalID)
                End If
                ' The position is corrected for the kind of map in use before it is stored in the
                ' alert and used to centre the map.
                CorrectLngLat(IsGoogleMap(GMapMain), sendmsg.MyRecLongtitude, sendmsg.MyRecLatitude)
                Dim alertmsg As ClassAlertMsg = New ClassAlertMsg()
                With alertmsg
                    .AlertTime = sendmsg.MyRecDate
                    .IsBatched = False
                    .Latitude = sendmsg.MyRecLatitude
                    .Longtitude = CSng(sendmsg.MyRecLongtitude)
                    .MsgContent = alertstr
                    .Vno = v.VehicleNO
                    .Vsn = v.vehiclesn
                    .AlertType = curalert
                    .GroupName = v.groupName
                    .Owner = v.Owner
                    .Tid = sendmsg.MyTerminalID
                End With
                ' The alert is recorded before the sound and marker steps, so it stays in
                ' alertMsgList even if those steps fail.
                alertMsgList.Add(alertmsg)
                Try
                    ' The alarm code is compared with the codes held in the settings. The first
                    ' matching Case wins, so if two settings hold the same code, only the earlier
                    ' branch's sound plays. Codes that match no setting play sound1.
                    Select Case curalert
                        Case CUShort(appEmergent)
                            AlertPlaySound(EnumALertSoundType.warn)
                            ' Only the emergency branch can open the pop-up box and centre the
                            ' map, and only when the pop-up setting is on.
                            If appIsPopupEmergencyAlert Then
                                Dim alertBox As FormAlertBox = New FormAlertBox(v.VehicleNO, v.TerminalID)
                                alertBox.Show(FrmMain)
                                Dim x As Decimal = alertmsg.Longtitude
                                Dim y As Decimal = alertmsg.Latitude
                                MapCenter(x, y, GMapMain, True)
                            End If
                        Case CUShort(appOverspeed)
                            AlertPlaySound(CByte(appOverspeedWave))
                        Case CUShort(appPowerCut)
                            AlertPlaySound(CByte(appPowerCutWave))
                        Case CUShort(appMoving)
                            AlertPlaySound(CByte(appMovingWave))
                        Case CUShort(appOnline)
                            AlertPlaySound(CByte(appOnLineWave))
                        Case CUShort(appOffline)
                            AlertPlaySound(CByte(appOfflineWave))
                        Case Else
                            AlertPlaySound(EnumALertSoundType.sound1)
                    End Select
                    If vArray.ContainsKey(v.VehicleNO) Then
                        Dim vhash As ClassMonitor = CType(vArray(v.VehicleNO), ClassMonitor)
                        If vhash IsNot Nothing Then
                            ' The alert flag and its start time are written under the table's
                            ' SyncRoot, because vArray is also read and written by other code.
                            SyncLock vArray.SyncRoot
                                With vhash
                                    .AlertBeginTime = Now
                                    .IsAlert = True
                                End With
                            End SyncLock
                            Dim gm As GMarkerGoogle = GetGMarkerIndex(v.VehicleNO, lyrMyLayer)
                            ' Exit Sub leaves the whole method, not just this block, so for a
                            ' vehicle without a marker on lyrMyLayer the alert grid, notification,
                            ' status label, image save and centring steps below are all skipped.
                            If gm Is Nothing Then Exit Sub
                            ' The marker is redrawn with the alert code, together with the tracked
                            ' vehicle (trAckVID) and the setting for always showing the plate.
                            DrawCar(sendmsg, v.VehicleNO, lyrMyLayer, True, GMapMain, trAckVID, isVnoAlwaysDisplayed, v.VehicleType, curalert)
                        End If
                    End If
                Catch ex As Exception
                    ' A failure while playing the sound or redrawing the marker is only logged, so
                    ' the grid and notification steps below still run.
                    SystemLogWrite(ex.Message & "alert")
                End Try
                ' AddAlertMsgByThread takes a list, so the single alert is wrapped in a one-item
                ' list.
                Dim list As List(Of ClassAlertMsg) = New List(Of ClassAlertMsg)
                list.Add(alertmsg)
                AddAlertMsgByThread(list)
                PopNotify(alertmsg.Vno & "报警：" & Chr(13) & Chr(10) & alertmsg.MsgContent)
                With Me.ToolStripStatusLabelAlert
                    .ForeColor = Color.Red
                    .Text = "有新报警"
                End With
                If isShowAlertBox Then
                    ShowAlertMsgBox(alertmsg.Vno & "报警：" & Chr(13) & Chr(10) & alertmsg.MsgContent, "车辆报警")
                End If
                If appAutoSaveAlertImage Then
                    SubAutoSaveAlertImage(v.VehicleNO, curalert, alertmsg.MsgContent)
                End If
                If appAutoCenterWhenAlert Then
                    ' The map is centred automatically only when the fix is 高精度, so an unreliable
                    ' position does not move the view.
                    If sendmsg.IsValideGpsInfo = EnumIsValideGps.高精度 Then
                        Center(GMapMain, Convert.ToSingle(sendmsg.MyRecLatitude), Convert.ToSingle(sendmsg.MyRecLongtitude))
                    End If
                End If
            Catch ex As Exception
                Me.SystemLogWrite(ex.Message & "AddAlertMsgList")
            End Try
        Catch ex As Exception
            Me.SystemLogWrite(ex.Message & "CmdAlert")
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the eight alert counter labels from the counters carried by alertMsgList's
    ''' TerminalAlert event. Each label is preLabel followed by its count.
    ''' </summary>
    Private Sub alertMsgList_terminalAlert(ByVal sender As Object, ByVal at As ClassAlertCounter) Handles alertMsgList.TerminalAlert
        Try
            Me.LabelCutOff.Text = preLabel & at.LabelCutOffCount
            Me.LabelLongTimeStop.Text = preLabel & at.LabelLongTimeStopCount
            Me.LabelLowSpeed.Text = preLabel & at.LabelLowSpeedCount
            Me.LabelOverSpeed.Text = preLabel & at.LabelOverSpeedCount
            Me.LabelPathAway.Text = preLabel & at.LabelPathAwayCount
            Me.LabelPilaojiashi.Text = preLabel & at.LabelPilaojiashiCount
            Me.LabelZoneIn.Text = preLabel & at.LabelZoneInCount
            Me.LabelZoneOut.Text = preLabel & at.LabelZoneOutCount
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "alertMsgList_terminalAlert")
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Lists a received message with its sender, vehicle number and date. A terminal ID that gives
    ''' an empty vehicle number is not listed.
    ''' </summary>
    Public Sub CmdRecMsg(ByVal sendMsg As ClassSendMsg)
        Try
            Dim vno As String = GetVNoByTid(sendMsg.MyTerminalID, vehiclelist)
            If vno.Length = 0 Then Exit Sub
            Dim recdate As String = CStr(sendMsg.MyRecDate)
            Me.AddMsgList(sendMsg.MyRemoteHostIP, vno, recdate)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "CmdRecMsg")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Callers on other threads are marshalled to the form's thread with BeginInvoke, which returns
    ''' before the grid is rebuilt. Callers already on that thread rebuild the grid at once.
    ''' </summary>
    Public Sub CmdVehicleListAddDispDo(ByVal vl As Hashtable)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateVehicleListAddDisp(AddressOf Me.CmdVehicleListAddDisp), vl)
            Else
                Me.CmdVehicleListAddDisp(vl)
            End If
        Catch ex As Exception
            Me.SystemLogWrite(ex.Message & "CmdVehicleListAddDispDo")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the monitor grid from a vehicle table.
    ''' </summary>
    Public Sub CmdVehicleListAddDisp(ByVal vh As Hashtable)
        Try
            ' The row map and the rows are both cleared before anything is added again, so the
            ' indexes held by dataGridDispManager match the new rows.
            Me.dataGridDispManager.Clear()
            Me.DataGridViewDisp.Rows.Clear()
            Dim vlist As List(Of ClassVehicleInfo) = ConvertHashtableToList(vh)
            For Each v As ClassVehicleInfo In vlist
                Me.AddVehicleToDisp(v)
            Next
            ' When the check-all setting is off and there are fewer than 100 vehicles, every row
            ' is checked and the check box and check column are hidden. Setting Checked raises
            ' CheckedChanged, which writes the state into the rows. The layout then moves the view
            ' selector left into the check box's place.
            If Not My.Settings.appShowCheckAll And vehiclelist.Count < 100 Then
                Me.CheckBoxCheckAll.Checked = True
                Me.CheckBoxCheckAll.Visible = False
                Me.DataGridViewDisp.Columns("ColRecNow").Visible = False
                Me.LabelViewSelect.Left = CheckBoxCheckAll.Left
                Me.ComboBoxViewList.Left = CheckBoxCheckAll.Left + 10 + LabelViewSelect.Width
            Else
                Me.CheckBoxCheckAll.Checked = False
                Me.LabelViewSelect.Left = CheckBoxCheckAll.Left + 50
                Me.ComboBoxViewList.Left = CheckBoxCheckAll.Left + 10 + 50 + 70
                Me.SetCheckState()
            End If
        Catch ex As Exception
            Me.SystemLogWrite(ex.Message & "CmdVehicleListAddDispDo1")
        End Try
    End Sub

    ''' <summary>
    ''' Removes a terminal's row if dataGridDispManager knows it. A result of -1 means the terminal
    ''' has no row, and nothing is removed.
    ''' </summary>
    Public Sub RemoveRowFromDataGridViewDisp(ByVal tid As String)
        Try
            With Me.DataGridViewDisp
                Dim r As Integer = Me.dataGridDispManager.GetRowNum(tid)
                If Not r = -1 Then
                    .Rows.RemoveAt(r)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "RemoveRowFromDataGridViewDisp")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds a vehicle's row, or updates it if the row already exists.
    ''' </summary>
    Public Sub AddVehicleToDisp(ByVal v As ClassVehicleInfo)
        Try
            If v Is Nothing Then Exit Sub
            With Me.DataGridViewDisp
                Dim days As Integer = CInt(DateDiff(DateInterval.Day, Now, v.endSerVerTime))
                Dim dandstr As String = String.Format("{0}", days)
                ' The lookup and the add happen under one lock on dataGridDispManager, so two
                ' callers cannot both find -1 for the same terminal and add it twice.
                SyncLock dataGridDispManager
                    Dim rownum As Integer = Me.dataGridDispManager.GetRowNum(v.TerminalID)
                    If rownum = -1 Then
                        ' A vehicle that has not yet reported has no monitor entry. It gets a
                        ' placeholder row with zero values, a 1970 date, "无效" and "离线". Otherwise
                        ' the row starts from the monitor's last speed, position, heading,
                        ' address, interval, date and weight.
                        Dim monitor As ClassMonitor = monitorManager.GetClassMonitor(v.TerminalID)
                        If monitor Is Nothing Then
                            rownum = .Rows.Add
                            Me.SetRowValues(.Rows(rownum), False, v.groupName, v.VehicleNO, 0, 0, 0, 0, 0, 0, New DateTime(1970, 1, 1, 1, 1, 1), "无效", "离线", "否", "否", "", 0, v.TerminalID, "")
                        Else
                            rownum = .Rows.Add
                            Me.SetRowValues(.Rows(rownum), False, v.groupName, v.VehicleNO, monitor.MyRecSpeed, _
                                            Convert.ToDouble(monitor.MyRecLongtitude), _
                                            Convert.ToDouble(monitor.MyRecLatitude), _
                                            monitor.FangXiang, monitor.Addr, _
                                            monitor.MyRecInterval, monitor.MyRecDate, _
                                            monitor.IsValideStr, "离线", "否", "否", "", _
                                            monitor.weight, v.TerminalID, "")
                        End If
                        ' The new row is registered under its index so that later lookups by
                        ' terminal ID find it.
                        dataGridDispManager.Add(Me.DataGridViewDisp.Rows(rownum), rownum)
                    Else
                        With Me.DataGridViewDisp.Rows(rownum)
                            ' For an existing row, only the first three cells are rewritten. The
                            ' check cell keeps its value, and the group and vehicle number are
                            ' refreshed.
                            .SetValues(.Cells("ColRecNow").Value, v.groupName, v.VehicleNO)
                        End With
                        ChangeDatagridviewRowVehicleno(v.TerminalID, v.VehicleNO)
                    End If
                End SyncLock
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "AddVehicleToDisp")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes 1 into the first cell of the vehicle's row, if it has a row, and leaves the other
    ''' cells alone.
    ''' </summary>
    Public Sub SetCheckState(ByVal v As ClassVehicleInfo)
        Try
            With Me.DataGridViewDisp
                Dim rownum As Integer = Me.dataGridDispManager.GetRowNum(v.TerminalID)
                If Not rownum = -1 Then .Rows(rownum).SetValues(1)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "SetCheckState")
            Exit Sub
        End Try
    End Sub

    Private Sub 清空所有车ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClearCar.Click
        Try
            Me.ClearAllVehicles()
        Catch ex As Exception
            Me.SystemLogWrite(ex.Message & "ClearAllVehicle")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the tracked vehicle. trAckVID is what CmdAlertInvoke passes to DrawCar, and the status
    ''' label and a notification show the plate.
    ''' </summary>
    Public Sub SetTrAck(ByVal vno As String)
        Me.trAckVID = vno
        With Me.ToolStripStatusLabelTrAck
            .Text = "跟踪：" & vno
            .ForeColor = Color.Blue
            Me.PopNotify(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Clears tracking by emptying trAckVID and resetting the status label to black.
    ''' </summary>
    Public Sub CancelTrAck()
        Me.trAckVID = String.Empty
        With Me.ToolStripStatusLabelTrAck
            .Text = "跟踪："
            .ForeColor = Color.Black
            Me.PopNotify("取消跟踪")
        End With
    End Sub

    ''' <summary>
    ''' A double-click on a data row flashes that vehicle's marker. The header row (index -1) and
    ''' rows whose position is "无效" are ignored.
    ''' </summary>
    Private Sub DataGridViewDisp_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewDisp.CellDoubleClick
        Try
            If e.RowIndex = -1 Then Exit Sub
            Dim vno As String = CStr((Me.DataGridViewDisp.Rows(e.RowIndex).Cells("colVehicleName").Value))
            If Me.DataGridViewDisp.Rows(e.RowIndex).Cells("colIsValide").Value = "无效" Then Exit Sub
            SetFlash(vno)
        Catch ex As Exception
            SystemLogWrite(ex.Message & "CellDoubleClick")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the vehicle the menu was opened on. A null or empty name does nothing.
    ''' </summary>
    Private Sub ToolStripMenuItemFocusOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemFocusOne.Click
        Dim vno As String = ToolStripMenuVehicleName
        If vno Is Nothing Then Exit Sub
        If vno.Length > 0 Then
            Me.SetFocus(vno)
        End If
    End Sub

    ''' <summary>
    ''' The focus grid is cleared so that rows of the previously focused vehicle do not mix with the
    ''' new one.
    ''' </summary>
    Public Sub SetFocus(ByVal vno As String)
        Me.focusVid = vno
        Me.ClassMyTabPageFocusOne.Text = "集中显示" & Me.focusVid
        Me.DataGridViewFocusOne.Rows.Clear()
    End Sub

    ''' <summary>
    ''' After GetComboxDisplayName updates the label, the vehicle box is refilled from all vehicles,
    ''' using the label's Tag to choose what each entry shows.
    ''' </summary>
    Private Sub LabelVehicle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelVehicle.Click
        Try
            With Me.LabelVehicle
                GetComboxDisplayName(LabelVehicle)
                ComboxVehicleRefresh(ConvertHashtableToList(Me.vehiclelist), Me.ComboBoxVehicleList, .Tag)
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "LabelVehicle_Click")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Calls the sub-function for the parameter-query page, passing the vehicle control form's
    ''' parameter-query radio button in both arguments.
    ''' </summary>
    Private Sub ToolStripMenuItemMoreCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemMoreCmd.Click
        With FrmVehicleCtrl
            Me.CallSubFunction("ClassMyTabPageParaQuery", .RadioButtonParaQuery, .RadioButtonParaQuery)
        End With
    End Sub

    Private Sub ToolStripMenuItemCmdMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemCmdMore.Click
        FrmVehicleCtrl.Show(FrmMain)
    End Sub

    ''' <summary>
    ''' Clears only the grid of the selected bottom tab, chosen by the tab's name. A tab that is not
    ''' listed here is left unchanged.
    ''' </summary>
    Private Sub ToolStripMenuItemClearContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemClearContent.Click
        With Me.TabControlBottom.SelectedTab
            Select Case .Name
                Case "ClassMyTabPageRecMsg"
                    Me.DataGridViewMsgList.Rows.Clear()
                Case "TabPageAlert"
                    Me.DataGridViewAlertMsg.Rows.Clear()
                Case "ClassMyTabPageCmdLogList"
                    Me.DataGridViewCmdLogList.Rows.Clear()
                Case "ClassMyTabPageSystemLog"
                    Me.DataGridViewSystemLog.Rows.Clear()
                Case "ClassMyTabPageOffLine"
                    Me.DataGridViewOffline.Rows.Clear()
                Case "ClassMyTabPageDriverWork"
                    Me.DataGridViewDriverWorkLog.Rows.Clear()
            End Select
        End With
    End Sub

    Private Sub ToolStripMenuItemListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemListen.Click
    End Sub

    ''' <summary>
    ''' Opens track playback for the menu's vehicle.
    ''' </summary>
    Private Sub ToolStripMenuItemTrAck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemTrAck.Click
        Try
            Dim vno As String = Me.ToolStripMenuVehicleName
            If vno Is Nothing Then Exit Sub
            If vno.Length = 0 Then Exit Sub
            ' The playback form receives a synchronized table with the single vehicle, keyed by
            ' its terminal ID. A plate that matches no vehicle leaves v as Nothing, and reading
            ' its TerminalID then fails and is logged.
            Dim tracklist As Hashtable = Hashtable.Synchronized(New Hashtable)
            Dim v As ClassVehicleInfo = WindowsControlLibrary.GetVehicleInfoByVno(vno, Me.vehiclelist)
            tracklist.Add(v.TerminalID, v)
            With FrmTrack
                .InitVehicleList(tracklist)
                .TabText = v.VehicleNO & "轨迹回放"
                .Text = v.VehicleNO
                ' The form is docked only the first time, before its handle exists. Later calls
                ' just reload its list and titles.
                If Not .IsHandleCreated Then
                    .ShowHint = WeifenLuo.WinFormsUI.Docking.DockState.Document
                    .Show(FrmMain.DockPanelMain)
                End If
            End With
            ' The vehicle is selected only after InitVehicleList, so it is already in the form's
            ' list.
            FrmTrack.ComboBoxVehicleList.SelectedItem = v
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ToolStripMenuItemTrAck_Click")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server for the last position of the menu's vehicle, by its serial number, through
    ''' the "cmdlastpos" command.
    ''' </summary>
    Private Sub ToolStripMenuItemLastPosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemLastPosition.Click
        Try
            Dim vno As String = Me.ToolStripMenuVehicleName
            If vno Is Nothing Then Exit Sub
            If vno.Length = 0 Then Exit Sub
            Dim v As ClassVehicleInfo = GetVehicleInfoByVno(vno, Me.vehiclelist)
            If v Is Nothing Then Exit Sub
            FrmMain.SendMsgToComm("cmdlastpos", v.vehiclesn)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ToolStripMenuItemLastPosition_Click")
            Exit Sub
        End Try
    End Sub

    Private Sub CheckBoxCheckAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxCheckAll.CheckedChanged
        Me.SetCheckState()
    End Sub

    ''' <summary>
    ''' Copies the check-all box's state into the ColRecNow cell of every row.
    ''' </summary>
    Public Sub SetCheckState()
        Try
            With Me.DataGridViewDisp
                For Each r As DataGridViewRow In .Rows
                    .Rows(r.Index).Cells("ColRecNow").Value = Me.CheckBoxCheckAll.Checked
                Next
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "SetCheckState")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Shows or hides every row, sets its check to match, and renumbers the row headers from 1.
    ''' When the rows are shown, CopyMsgToQueue runs after the loop.
    ''' </summary>
    Public Sub IsCheckAll(ByVal isShow As Boolean)
        Try
            Dim i As Integer = 1
            For Each row As DataGridViewRow In Me.DataGridViewDisp.Rows
                row.Visible = isShow
                row.Cells("ColRecNow").Value = isShow
                row.HeaderCell.Value = CStr(i)
                i += 1
            Next
            If isShow Then CopyMsgToQueue()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "IsCheckAll")
            Exit Sub
        End Try
    End Sub

#Region "下载"
    ''' <summary>Sets the vehicle chooser for a download of the period and shows it; its 下载 sends the command for each checked vehicle.</summary>
    Private Sub ShowDownload(ByVal cmd As EnumCommCmd, ByVal dtp As Object, ByVal para3 As String)
        ' dtp is read through late binding, so any date picker passed in must expose StartTime and
        ' EndTime, or this fails at run time. The alert fields are emptied so that an earlier
        ' alert download's choices do not carry over.
        With FrmPosition
            .CmdType = cmd
            .StartTime = dtp.StartTime
            .EndTime = dtp.EndTime
            .para3 = para3
            .para4 = String.Empty
            .AlertReportDownloadStr = String.Empty
            .AlertSelected = String.Empty
            ' A hidden form is shown owned by FrmMain. A form that is already visible is only
            ' shown again.
            If .Visible = False Then
                .Show(FrmMain)
            Else
                .Show()
            End If
        End With
    End Sub

    Private Sub ButtonDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownLoad.Click
        Me.DataGridViewOffline.Rows.Clear()
        ' para3 tells the offline download whether to ask for batched records ("1") or not ("0").
        ShowDownload(EnumCommCmd.CmdOfflineDownload, UserControlDateTimePickerOffLine, If(CheckBoxOfflineBatched.Checked, "1", "0"))
    End Sub

    Private Sub ButtonAlertMsgDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAlertMsgDownload.Click
        Me.DataGridViewAlertMsg.Rows.Clear()
        ShowDownload(EnumCommCmd.CmdNormalAlertmsg, UserControlDateTimePickerAlertMsg, String.Empty)
    End Sub

    Private Sub ButtonMsgDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMsgDownload.Click
        Me.DataGridViewMsgList.Rows.Clear()
        ShowDownload(EnumCommCmd.CmdMsgs, UserControlDateTimePickerMsg, String.Empty)
    End Sub

    ''' <summary>The user's operation log of the period ("cmdoprlognew" rows come back into the command log).</summary>
    Private Sub ButtonOprLogDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOprLogDownLoad.Click
        Me.DataGridViewCmdLogList.Rows.Clear()
        ' The period is sent as one string, a start and an end time in yyyy-MM-dd HH:mm:ss form
        ' joined by a comma.
        FrmMain.SendMsgToComm(EnumCommCmd.CmdOprlogNew, EnumSubCmdType.Empty, UserControlDateTimePickerCmdOpr.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & UserControlDateTimePickerCmdOpr.EndTime.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

    ''' <summary>The vehicles offline in the period ("cmdoflc" rows come back into this page's grid).</summary>
    Private Sub ButtonOfflineReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOfflineReport.Click
        Me.DataGridViewOfflineReport.Rows.Clear()
        FrmMain.SendMsgToComm(EnumCommCmd.CmdOfflineBatch, EnumSubCmdType.Empty, UserControlDateTimePickerOfflineReport.StartTime.ToString("yyyy-MM-dd HH:mm:ss") & "," & UserControlDateTimePickerOfflineReport.EndTime.ToString("yyyy-MM-dd HH:mm:ss"))
    End Sub

    Private Sub CheckBoxShowPhotoDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowPhotoDetails.CheckedChanged
        FrmMain.ShowPhotoDetails = CheckBoxShowPhotoDetails.Checked
    End Sub

    Private Sub CheckBoxShowPopupPhoto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowPopupPhoto.CheckedChanged
        My.Settings.appIsPopupPhoto = CheckBoxShowPopupPhoto.Checked
    End Sub
#End Region

#Region "列表"

    ''' <summary>
    ''' Row headers are refreshed after rows are removed, because the numbers of the remaining rows
    ''' shift.
    ''' </summary>
    Private Sub DataGridViewDisp_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridViewDisp.RowsRemoved
        DisplayDatagridViewHeader(DataGridViewDisp)
    End Sub

    ''' <summary>A click on a vehicle's row centres the map on it.</summary>
    Private Sub DataGridViewDisp_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewDisp.CellClick
        ' A header click has row index -1 and is ignored. The clicked vehicle also becomes the one
        ' that the right-click menu acts on.
        If e.RowIndex < 0 Then Exit Sub
        Try
            With DataGridViewDisp.Rows(e.RowIndex)
                ToolStripMenuVehicleName = CStr(.Cells("colVehicleName").Value)
                SetMapCenterByTid(CStr(.Cells("ColumnTerminalID").Value), False)
            End With
        Catch ex As Exception
            SystemLogWrite("DataGridViewDisp_CellClick:" & ex.Message)
        End Try
    End Sub

    ''' <summary>While the wheel scrolls the list, its automatic re-sort waits a full interval.</summary>
    Private Sub DataGridViewDisp_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewDisp.MouseWheel
        ' The timer is restarted only when it is already running, so scrolling never starts a
        ' re-sort by itself.
        If TimerResort.Enabled Then
            TimerResort.Stop()
            TimerResort.Start()
        End If
    End Sub

    ''' <summary>
    ''' Centres the map on the position stored in the alert row.
    ''' </summary>
    Private Sub DataGridViewAlertMsg_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewAlertMsg.CellClick
        If e.RowIndex < 0 Then Exit Sub
        Dim lng As Double, lat As Double
        With DataGridViewAlertMsg.Rows(e.RowIndex)
            ' Both cells must parse as numbers, and a 0,0 position counts as none, so such rows do
            ' not move the map.
            If Double.TryParse(CStr(.Cells("ColumnLongtitude").Value), lng) AndAlso Double.TryParse(CStr(.Cells("ColumnLatitude").Value), lat) AndAlso (lng <> 0 OrElse lat <> 0) Then
                MapCenter(lng, lat, GMapMain, False)
            End If
        End With
    End Sub

    ''' <summary>The 处理 button of an alert opens the handling dialog for it.</summary>
    Private Sub DataGridViewAlertMsg_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewAlertMsg.CellContentClick
        ' Only clicks on the ColumnAlertBatch button cell open the dialog. Clicks on other cells
        ' and on the header are ignored.
        If e.RowIndex < 0 OrElse DataGridViewAlertMsg.Columns(e.ColumnIndex).Name <> "ColumnAlertBatch" Then Exit Sub
        With DataGridViewAlertMsg.Rows(e.RowIndex)
            ShowBatchDialog(DialogBatchOffline.EnumShowType.alert, CStr(.Cells("ColumnVehicleNOAlert").Value), .Cells("ColumnAlertTime").Value, CStr(.Cells("ColumnAlertInfo").Value))
        End With
    End Sub

    Private Sub DataGridViewOffline_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewOffline.CellContentClick
        ' The same handling dialog serves offline records, opened only from the ColumnOfflineBatch
        ' button cell.
        If e.RowIndex < 0 OrElse DataGridViewOffline.Columns(e.ColumnIndex).Name <> "ColumnOfflineBatch" Then Exit Sub
        With DataGridViewOffline.Rows(e.RowIndex)
            ShowBatchDialog(DialogBatchOffline.EnumShowType.offline, CStr(.Cells("ColumnOfflineVno").Value), .Cells("ColumnOfflineDate").Value, CStr(.Cells("ColumnOfflineContent").Value))
        End With
    End Sub

    ''' <summary>
    ''' Opens the handling dialog modally over this form.
    ''' </summary>
    Private Sub ShowBatchDialog(ByVal showType As DialogBatchOffline.EnumShowType, ByVal vno As String, ByVal d As Object, ByVal tips As String)
        Dim dlg As New DialogBatchOffline
        dlg.Vno = vno
        ' A date cell whose value cannot be read as a date leaves OfflineDate unset instead of
        ' failing.
        If IsDate(d) Then dlg.OfflineDate = CDate(d)
        dlg.OfflineTips = tips
        ' The type's setter writes the label from the three values above.
        dlg.ShowTYpe = showType
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>The 处理 button of a maintenance tip marks it handled now.</summary>
    Private Sub DataGridViewBaoYang_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewBaoYang.CellContentClick
        ' Marks the tip handled with the current time and writes the plate to the command log.
        If e.RowIndex < 0 OrElse DataGridViewBaoYang.Columns(e.ColumnIndex).Name <> "ColumnBatchCmd" Then Exit Sub
        With DataGridViewBaoYang.Rows(e.RowIndex)
            .Cells("ColumnIsBatch").Value = True
            .Cells("ColumnBatchTime").Value = Now
            CmdLogWrite(String.Format("{0}保养提示已处理", .Cells("ColumnVno").Value))
        End With
    End Sub

    ''' <summary>The list the common menu was opened on.</summary>
    Private Function GetMenuGrid() As DataGridView
        ' When the menu was not opened on a grid, the monitor grid is used.
        Dim dgv As DataGridView = TryCast(ContextMenuStripCommon.SourceControl, DataGridView)
        If dgv Is Nothing Then dgv = DataGridViewDisp
        Return dgv
    End Function

    Private Sub 保存为EXCELToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为EXCELToolStripMenuItem.Click
        Dim dgv As DataGridView = GetMenuGrid()
        ' The grid's Name is passed to the export together with the window title.
        ExportDataGridViewToExcel(dgv, dgv.Name, GetDisplayTitle())
    End Sub

    Private Sub 保存为文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存为文本ToolStripMenuItem.Click, 保存信息ToolStripMenuItem.Click
        Dim dgv As DataGridView = GetMenuGrid()
        ShowReportTxt(ExportDataGridViewToTxtFile(dgv, dgv.Name), "保存信息")
    End Sub

    Private Sub ShowDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDetailsToolStripMenuItem.Click
        ' Toggles the detail flag and changes the menu text to offer the opposite action.
        showDetails = Not showDetails
        ShowDetailsToolStripMenuItem.Text = If(showDetails, "隐藏详细信息", "显示详细信息")
    End Sub
#End Region

#Region "车辆选择"
    ''' <summary>The vehicles of the chosen group fill the vehicle list.</summary>
    Private Sub ComboBoxGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroup.SelectedIndexChanged
        ' Group membership is an exact match of the group name with the box's text.
        Dim vl As New List(Of ClassVehicleInfo)
        For Each v As ClassVehicleInfo In ConvertHashtableToList(vehiclelist)
            If v.groupName = ComboBoxGroup.Text Then vl.Add(v)
        Next
        ComboxVehicleRefresh(vl, ComboBoxVehicleList, LabelVehicle.Tag)
    End Sub

    ''' <summary>A group chosen by the user leaves only its vehicles in the monitor list.</summary>
    Private Sub ComboBoxGroup_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxGroup.SelectionChangeCommitted
        ' SelectionChangeCommitted fires only for a user's choice, so filling the box from code
        ' does not filter the list. An empty group shows every row again.
        Dim groupName As String = CStr(ComboBoxGroup.SelectedItem)
        For Each r As DataGridViewRow In DataGridViewDisp.Rows
            ' The grid's new-row placeholder is skipped because it cannot be hidden.
            If Not r.IsNewRow Then r.Visible = String.IsNullOrEmpty(groupName) OrElse CStr(r.Cells("ColGroupName").Value) = groupName
        Next
    End Sub

    ''' <summary>Enter in the vehicle box lists the vehicles the text finds (by the kind LabelVehicle shows); one found is shown at once.</summary>
    Private Sub ComboBoxVehicleList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxVehicleList.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' Blank input is ignored. The search list is emptied before each search, so it holds only
        ' the latest results.
        Dim text As String = Trim(ComboBoxVehicleList.Text)
        If text.Length = 0 Then Exit Sub
        Dim found As List(Of ClassVehicleInfo) = GetComboxVehicleRefresh(ConvertHashtableToList(vehiclelist), text, LabelVehicle)
        ComboBoxSearchVehicle.Items.Clear()
        If found Is Nothing Then Exit Sub
        For Each v As ClassVehicleInfo In found
            ComboBoxSearchVehicle.Items.Add(v.VehicleNO)
        Next
        ' An exact single match is shown at once. With several matches, the user picks one from
        ' ComboBoxSearchVehicle.
        If found.Count = 1 Then ShowVehicle(found(0).VehicleNO)
    End Sub

    Private Sub ComboBoxVehicleList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVehicleList.SelectedIndexChanged
        ' A choice from the list only sets the vehicle that the menu acts on. Showing the vehicle
        ' waits for SelectionChangeCommitted.
        Dim found As List(Of ClassVehicleInfo) = GetComboxVehicleRefresh(ConvertHashtableToList(vehiclelist), ComboBoxVehicleList.Text, LabelVehicle)
        If found IsNot Nothing AndAlso found.Count > 0 Then ToolStripMenuVehicleName = found(0).VehicleNO
    End Sub

    Private Sub ComboBoxVehicleList_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxVehicleList.SelectionChangeCommitted
        ' For a user's choice, the first vehicle matching the chosen item is shown.
        Dim found As List(Of ClassVehicleInfo) = GetComboxVehicleRefresh(ConvertHashtableToList(vehiclelist), CStr(ComboBoxVehicleList.SelectedItem), LabelVehicle)
        If found IsNot Nothing AndAlso found.Count > 0 Then ShowVehicle(found(0).VehicleNO)
    End Sub

    Private Sub ComboBoxSearchVehicle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSearchVehicle.SelectedIndexChanged
        ToolStripMenuVehicleName = CStr(ComboBoxSearchVehicle.SelectedItem)
    End Sub

    Private Sub ComboBoxSearchVehicle_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSearchVehicle.SelectionChangeCommitted
        ShowVehicle(CStr(ComboBoxSearchVehicle.SelectedItem))
    End Sub

    ''' <summary>Selects a vehicle's row, centres the map on it and lets its marker flash.</summary>
    Private Sub ShowVehicle(ByVal vno As String)
        ' The name becomes the menu's vehicle before the search, so the menu acts on it even if no
        ' row matches.
        If String.IsNullOrEmpty(vno) Then Exit Sub
        ToolStripMenuVehicleName = vno
        Try
            ' Only the first row with this plate is used.
            For Each r As DataGridViewRow In DataGridViewDisp.Rows
                If CStr(r.Cells("colVehicleName").Value) = vno Then
                    DataGridViewDisp.ClearSelection()
                    r.Selected = True
                    ' The grid scrolls only to visible rows, because a hidden row cannot be the
                    ' first displayed row.
                    If r.Visible Then DataGridViewDisp.FirstDisplayedScrollingRowIndex = r.Index
                    SetMapCenterByTid(CStr(r.Cells("ColumnTerminalID").Value), True)
                    Exit For
                End If
            Next
        Catch ex As Exception
            SystemLogWrite("ShowVehicle:" & ex.Message)
        End Try
        ' The flash runs even when no row matched or the row lookup failed.
        SetFlash(vno)
    End Sub

    ''' <summary>Keeps the alert counters at the right edge of the monitor box.</summary>
    Private Sub GroupBoxMonitor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBoxMonitor.Resize
        If pAlertPanel Is Nothing Then Exit Sub
        ' Math.Max stops the panel from moving past the left edge. With a box 300 wide and a panel
        ' 200 wide, Left is 95. With a box 150 wide, Left is 0.
        pAlertPanel.Left = Math.Max(0, GroupBoxMonitor.Width - pAlertPanel.Width - 5)
    End Sub
#End Region

#Region "车辆命令"
    ''' <summary>The vehicle the right-click menu was opened on, or Nothing.</summary>
    Private Function GetMenuVehicle() As ClassVehicleInfo
        ' An empty menu vehicle returns Nothing without searching.
        If String.IsNullOrEmpty(ToolStripMenuVehicleName) Then Return Nothing
        Return GetVehicleInfoByVno(ToolStripMenuVehicleName, vehiclelist)
    End Function

    ''' <summary>Asks the last position of every vehicle (as 最后位置 does for one).</summary>
    Private Sub RefreshAllPositions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click
        ' One "cmdlastpos" command is sent for each vehicle in the table, in table order.
        For Each v As ClassVehicleInfo In ConvertHashtableToList(vehiclelist)
            FrmMain.SendMsgToComm("cmdlastpos", v.vehiclesn)
        Next
    End Sub

    Private Sub 单窗口监控ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 单窗口监控ToolStripMenuItem.Click
        ' Each vehicle keeps one single-monitor window, found by its Tag. A closed (disposed)
        ' window is passed over and a new one is made and added to singleMonitorId.
        If String.IsNullOrEmpty(ToolStripMenuVehicleName) Then Exit Sub
        Dim f As FormSingleMonitor = singleMonitorId.FirstOrDefault(Function(x) CStr(x.Tag) = ToolStripMenuVehicleName AndAlso Not x.IsDisposed)
        If f Is Nothing Then
            f = New FormSingleMonitor
            f.Tag = ToolStripMenuVehicleName
            f.Text = ToolStripMenuVehicleName
            singleMonitorId.Add(f)
        End If
        f.Show(FrmMain)
    End Sub

    Private Sub ToolStripMenuItem3GMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3GMonitor.Click
        If String.IsNullOrEmpty(ToolStripMenuVehicleName) Then Exit Sub
        With Form3GView
            .Text = ToolStripMenuVehicleName
            ' The vehicle's 3G id, typed in its 邮政编码, or else its plate ends the address (as 参数设置's 3G调用 says).
            Dim v As ClassVehicleInfo = GetMenuVehicle()
            ' app3GCall is the start of the address.
            .SetNavi(My.Settings.app3GCall & If(v Is Nothing OrElse String.IsNullOrEmpty(v.Yzbm), ToolStripMenuVehicleName, v.Yzbm))
            .Show(FrmMain)
        End With
    End Sub

    Private Sub ToolStripMenuItemVehicleNO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemVehicleNO.Click
        ' The registration form is shown even when no vehicle is found, and is filled only when
        ' one is.
        Dim v As ClassVehicleInfo = GetMenuVehicle()
        With FormRegVehicleInfo
            .Show(FrmMain)
            If v IsNot Nothing Then .DisplayInTextBox(v)
        End With
    End Sub
#End Region

#Region "状态栏与定时器"
    Private Sub ToolStripStatusLabelAlert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabelAlert.Click
        ' A click on the alert status label switches to the alert tab.
        TabControlBottom.SelectTab("TabPageAlert")
    End Sub

    Private Sub ToolStripDropDownButtonMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripDropDownButtonMessage.Click
        ' Shows the whole scrolling notice in a box, if there is one.
        If Not String.IsNullOrEmpty(advString) Then MsgBox(advString, MsgBoxStyle.Information, GetDisplayTitle())
    End Sub

    ''' <summary>The marker SetFlash chose blinks ten times.</summary>
    Private Sub TimerFlash_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFlash.Tick
        ' Without a layer, or when the vehicle has no marker, the flash stops on this tick.
        Dim gm As GMarkerGoogle = If(lyrMyLayer Is Nothing, Nothing, GetGMarkerIndex(flashVno, lyrMyLayer))
        ' Ticks 1 to 10 toggle the marker. On tick 11, flashCount is over 10, so the timer stops,
        ' the count resets to 0 and the marker is left visible.
        flashCount += 1
        If gm Is Nothing OrElse flashCount > 10 Then
            TimerFlash.Enabled = False
            flashCount = 0
            If gm IsNot Nothing Then gm.IsVisible = True
            Exit Sub
        End If
        gm.IsVisible = Not gm.IsVisible
    End Sub

    ''' <summary>Every ten seconds the status line shows how many alerts are listed.</summary>
    Private Sub TimerForAlert_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TimerForAlert.Elapsed
        ' This event runs on a pool thread, so the work is posted to the form's thread. The
        ' disposed and handle checks come first because BeginInvoke needs a live handle.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
        Me.BeginInvoke(New MethodInvoker(AddressOf ShowAlertCount))
    End Sub

    ''' <summary>
    ''' The status label shows the number of rows in the alert grid, black for none and red
    ''' otherwise.
    ''' </summary>
    Private Sub ShowAlertCount()
        Dim n As Integer = DataGridViewAlertMsg.Rows.Count
        ToolStripStatusLabelAlert.Text = If(n = 0, "无报警", "报警:" & n)
        ToolStripStatusLabelAlert.ForeColor = If(n = 0, Color.Black, Color.Red)
    End Sub

    ''' <summary>Saves a picture of the map every appAutoTakeScreenInterval minutes, under AutoScreen beside the program.</summary>
    Private Sub autoTakeScreen_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles autoTakeScreen.Elapsed
        ' Like the alert timer, this posts the save to the form's thread only while the form has a
        ' live handle.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
        Me.BeginInvoke(New MethodInvoker(AddressOf SaveScreen))
    End Sub

    Private Sub SaveScreen()
        Try
            ' CreateDirectory does nothing if the folder already exists.
            Dim dir As String = IO.Path.Combine(Application.StartupPath, "AutoScreen")
            IO.Directory.CreateDirectory(dir)
            ' Files are named to the second, so two saves in the same second overwrite each other.
            ' Using disposes the map image after it is saved.
            Using img As Image = GMapMain.ToImage()
                img.Save(IO.Path.Combine(dir, Now.ToString("yyyyMMddHHmmss") & ".png"), Drawing.Imaging.ImageFormat.Png)
            End Using
        Catch ex As Exception
            SystemLogWrite("autoTakeScreen:" & ex.Message)
        End Try
    End Sub

    ''' <summary>The notice in the status line scrolls one letter each tick.</summary>
    Private Sub timerScroll_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerScroll.Elapsed
        ' Scrolling is skipped while there is no notice.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated OrElse String.IsNullOrEmpty(advString) Then Exit Sub
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Dim t As String = ToolStripDropDownButtonMessage.Text
                                             ' Any rotation of the notice is contained in the
                                             ' notice written twice. Text that is not a rotation,
                                             ' such as text left from an earlier notice, restarts
                                             ' from the notice itself.
                                             If String.IsNullOrEmpty(t) OrElse Not (advString & advString).Contains(t) Then t = advString
                                             ' Moves the first character to the end: "abcd"
                                             ' becomes "bcda".
                                             ToolStripDropDownButtonMessage.Text = t.Substring(1) & t.Substring(0, 1)
                                         End Sub))
    End Sub
#End Region

#Region "地址连接"
    Private Sub TcpClientAddr_ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState) Handles TcpClientAddr.ConnectedState
        ' Logs the connection state of the address service by its name in EnumConnectState.
        SystemLogWrite("地址服务:" & [Enum].GetName(GetType(EnumConnectState), connectState.SocketConnState))
    End Sub

    ''' <summary>Address answers arrive framed (5B ... 5D); the packet manager takes each whole answer out of the bytes.</summary>
    Private Sub TcpClientAddr_DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte) Handles TcpClientAddr.DataArrival
        Try
            ' The packet manager is made on the first data that arrives. Because its events are
            ' bound with Handles, assigning the new instance connects RecEntireData.
            If addrManager Is Nothing Then addrManager = New ClassPacketManager
            ' The bytes and their connection go to the packet manager, which gathers them into
            ' whole answers.
            addrManager.BatchRecData(data, ar.Itcp)
        Catch ex As Exception
            SystemLogWrite("TcpClientAddr_DataArrival:" & ex.Message)
        End Try
    End Sub

    ''' <summary>A whole address answer goes, on the form's thread, to who asked it: the manual locate (定位), the report window, the track playback or the pass-here report.</summary>
    Private Sub addrManager_RecEntireData(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP) Handles addrManager.RecEntireData
        ' The handler re-posts itself to the form's thread with the same arguments, because the
        ' labels and forms below must be changed there.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Object, Byte(), TITCP)(AddressOf addrManager_RecEntireData), sender, recBytes, itcp)
            Exit Sub
        End If
        Dim addrRsp As New ClassAddrRsp
        ' An answer that cannot be parsed is dropped.
        If Not addrRsp.FromBytes(recBytes) Then Exit Sub
        ' The answer is routed by the source of the request. An answer from any other source goes
        ' to the pass-here report only while that window is visible, and is dropped otherwise.
        If addrRsp.CmdSrc = EnumAddrReqCmdSrc.手动定位 Then
            LabelRetAddr.Text = addrRsp.Addr
        ElseIf addrRsp.CmdSrc = EnumAddrReqCmdSrc.统计报表 Then
            ' For reports, IndexID says which part of the report the address belongs to.
            FormMutiReport.SetAddr(CType(addrRsp.IndexID, EnumReportSrcAddr), addrRsp)
        ElseIf addrRsp.CmdSrc = EnumAddrReqCmdSrc.轨迹回放 Then
            ' The track playback's pending request that matches this answer is removed from its
            ' address manager.
            FrmTrack.trackAddrManager.Remove(addrRsp)
        ElseIf FrmPassHere.Visible Then
            FrmPassHere.SetAddr(addrRsp)
        End If
    End Sub
#End Region
End Class
