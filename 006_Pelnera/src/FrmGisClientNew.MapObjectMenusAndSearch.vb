' Handles the context menu for whichever map object the cursor is over, map provider switching,
' edits in the vehicle grid, vehicle online/offline events, timed re-sorting of the grid, and an
' address search that collects nearby vehicles. The menu handlers all read the shared
' currentEnterObject, and each acts only when that object is of the type the item expects. Renames
' are sent to the comm layer through FrmMain; the map overlay is not renamed here. The search runs
' in two steps: pressing Enter passes the text to gaodeAddrManager.GetGaoDeTips and to the comm
' layer. Choosing a dropdown entry then runs BatchGaoDeSearch, which widens a radius until enough
' vehicles are found, redraws them, hands them to FormTaxiCall and marks the address on the UI
' thread.
Imports System.Threading
Imports NetLibrary.GaoDe
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders
Imports NetLibrary.Mapx
Imports CommonDll
Imports System.IO.Ports
Imports NetLibrary
Imports WindowsControlLibrary

Partial Public Class FrmGisClientNew
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent


    ''' <summary>
    ''' Only a hovered route is hidden; a hovered marker or polygon, or no hovered object, does
    ''' nothing. Setting IsVisible keeps the route in its overlay, so it can be shown again later.
    ''' </summary>
    Private Sub ToolStripMenuItemHideRoute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideRoute.Click
        If currentEnterObject IsNot Nothing Then
            If TypeOf (currentEnterObject) Is GMapRoute Then
                Dim myRoute As GMapRoute = CType(currentEnterObject, GMapRoute)
                myRoute.IsVisible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like the route handler, but for a hovered polygon.
    ''' </summary>
    Private Sub ToolStripMenuItemHideRegion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideRegion.Click
        If currentEnterObject IsNot Nothing Then
            If TypeOf (currentEnterObject) Is GMapPolygon Then
                Dim myPolygon As GMapPolygon = CType(currentEnterObject, GMapPolygon)
                myPolygon.IsVisible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Markers are compared by ToolTipText, and only markers in myTempPointLyr are scanned. For
    ''' example, if the hovered marker's tooltip is "A" and the layer holds A, B and A, only B is
    ''' hidden. Every marker that shares the hovered tooltip stays visible.
    ''' </summary>
    Private Sub ToolStripMenuItemHideOtherPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideOtherPoint.Click
        If currentEnterObject IsNot Nothing Then
            If TypeOf (currentEnterObject) Is GMapMarker Then
                Dim myMarker As GMapMarker = CType(currentEnterObject, GMapMarker)
                For Each myMarker2 As GMapMarker In myTempPointLyr.Markers
                    If myMarker2.ToolTipText <> myMarker.ToolTipText Then
                        myMarker2.IsVisible = False
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes in myTempPointLyr are compared by Name, so every route that shares the hovered
    ''' route's name stays visible and all others are hidden.
    ''' </summary>
    Private Sub ToolStripMenuItemHideOtherRoute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideOtherRoute.Click
        If currentEnterObject IsNot Nothing Then
            If TypeOf (currentEnterObject) Is GMapRoute Then
                Dim myRoute As GMapRoute = CType(currentEnterObject, GMapRoute)
                For Each myRoute2 As GMapRoute In myTempPointLyr.Routes
                    If myRoute2.Name <> myRoute.Name Then
                        myRoute2.IsVisible = False
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Polygons are compared by Name, in the same way as routes.
    ''' </summary>
    Private Sub ToolStripMenuItemHideOtherRegion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemHideOtherRegion.Click
        If currentEnterObject IsNot Nothing Then
            If TypeOf (currentEnterObject) Is GMapPolygon Then
                Dim myPolygon As GMapPolygon = CType(currentEnterObject, GMapPolygon)
                For Each myzone2 As GMapPolygon In myTempPointLyr.Polygons
                    If myzone2.Name <> myPolygon.Name Then
                        myzone2.IsVisible = False
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The hovered marker is matched to its point record by ToolTipText through
    ''' FrmMain.GetPointByName. The new name is written onto that record, and the record's ToString
    ''' is sent as a ModifyPoint/UpdateProperty command. The marker's own tooltip is not changed
    ''' here.
    ''' </summary>
    Private Sub ToolStripMenuItemModifyPointName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemModifyPointName.Click
        Try
            If currentEnterObject IsNot Nothing Then
                If TypeOf (currentEnterObject) Is GMapMarker Then
                    Dim myNewName As String = InputBox("请输入新点的名称：")
                    ' A cancelled box or an entry of only spaces trims to zero length, so nothing
                    ' is looked up or sent.
                    If Trim(myNewName).Length > 0 Then
                        Dim myMarker As GMapMarker = CType(currentEnterObject, GMapMarker)
                        Dim myPoint As NetLibrary.Mapx.MMapPoint = FrmMain.GetPointByName(myMarker.ToolTipText)
                        ' When no point record matches the tooltip, no command is sent.
                        If myPoint IsNot Nothing Then
                            myPoint.PtName = myNewName
                            FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.ModifyPoint, WindowsControlLibrary.EnumSubCmdType.UpdateProperty, myPoint.ToString)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemModifyPointName_Click")
        End Try
    End Sub


    ''' <summary>
    ''' The route is matched to its line record by Name through FrmMain.GetLineByName. The renamed
    ''' record is serialized with ToStringRoadPointsForTrans and sent as ModifyLine/UpdateProperty.
    ''' </summary>
    Private Sub ToolStripMenuItemModifyRouteName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemModifyRouteName.Click
        Try
            If currentEnterObject IsNot Nothing Then
                If TypeOf (currentEnterObject) Is GMapRoute Then
                    Dim myNewName As String = InputBox("请输入新线的名称：")
                    If Trim(myNewName).Length > 0 Then
                        Dim myRoute As GMapRoute = CType(currentEnterObject, GMapRoute)
                        Dim myMapx As WindowsControlLibrary.Mapx.MMLine = FrmMain.GetLineByName(myRoute.Name)
                        If myMapx IsNot Nothing Then
                            myMapx.infoName = myNewName
                            FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.ModifyLine, WindowsControlLibrary.EnumSubCmdType.UpdateProperty, myMapx.ToStringRoadPointsForTrans)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemModifyRouteName_Click")
        End Try
    End Sub


    ''' <summary>
    ''' The polygon is matched by Name through FrmMain.GetZoneByName, which returns an MMLine. That
    ''' record is renamed, serialized with ToStringRoadPointsForTrans and sent as
    ''' ModifyZone/UpdateProperty.
    ''' </summary>
    Private Sub ToolStripMenuItemModifyRegionName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemModifyRegionName.Click
        Try
            If currentEnterObject IsNot Nothing Then
                If TypeOf (currentEnterObject) Is GMapPolygon Then
                    Dim myNewName As String = InputBox("请输入新的名称：")
                    If Trim(myNewName).Length > 0 Then
                        Dim myPolygon As GMapPolygon = CType(currentEnterObject, GMapPolygon)
                        Dim myZone As WindowsControlLibrary.Mapx.MMLine = FrmMain.GetZoneByName(myPolygon.Name)
                        If myZone IsNot Nothing Then
                            myZone.infoName = myNewName
                            FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.ModifyZone, WindowsControlLibrary.EnumSubCmdType.UpdateProperty, myZone.ToStringRoadPointsForTrans)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripMenuItemModifyRegionName_Click")
        End Try
    End Sub


    ''' <summary>
    ''' Switches GMapMain to the GaoDe street provider through Functions.ResetMap, passing the
    ''' current isGoogleSateMap flag through unchanged.
    ''' </summary>
    Private Sub GaoDeMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaoDeMapToolStripMenuItem.Click
        Functions.ResetMap("GaoDeMap", GMapProviders.MapGaoDe, Me.GMapMain, Functions.isGoogleSateMap)
    End Sub


    ''' <summary>
    ''' Does the same as the street item, but with the GaoDe satellite provider.
    ''' </summary>
    Private Sub GaoDeSateMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaoDeSateMapToolStripMenuItem.Click
        Functions.ResetMap("GaoDeSateMap", GMapProviders.SateGaoDe, Me.GMapMain, Functions.isGoogleSateMap)
    End Sub


    Private Sub CheckBoxShowAlertBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxShowAlertBox.CheckedChanged
        isShowAlertBox = Me.CheckBoxShowAlertBox.Checked
    End Sub


    ''' <summary>
    ''' Dispatches on the changed column's name. Events with a negative row or column index are
    ''' skipped before any cell is read.
    ''' </summary>
    Private Sub DataGridViewDisp_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewDisp.CellValueChanged
        Try
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Select Case Me.DataGridViewDisp.Columns.Item(e.ColumnIndex).Name
                Case "colIsOnline"
                    ' Online state changes are passed to dataGridDispManager only after loginOk is
                    ' set.
                    If loginOk Then
                        With Me.DataGridViewDisp.Rows(e.RowIndex)
                            '修改车辆的在线状态 需要发送到服务器
                            Dim tid As String = .Cells("ColumnTerminalID").Value
                            Dim state As String = .Cells("colIsOnline").Value
                            dataGridDispManager.UpdateOnline(tid, state)
                        End With
                    End If
                ' Recounts over every monitor in vArray, not only the edited row. For example, 3
                ' on, 5 off and 1 alarm shows "3/5/1". Load states other than these three are not
                ' counted.
                Case "ColumnIsLoadOn"
                    Dim driverOn As Integer = 0
                    Dim driverOff As Integer = 0
                    Dim driverAlarm As Integer = 0
                    For Each monitor As ClassMonitor In vArray.Values
                        Select Case monitor.IsLoadOn
                            Case EnumLoadOnState.Off
                                driverOff += 1
                            Case EnumLoadOnState.Alarm
                                driverAlarm += 1
                            Case EnumLoadOnState.正转_半载
                                driverOn += 1
                        End Select
                    Next
                    Me.ToolStripStatusLabelLoadOn.Text = String.Format("{0}/{1}/{2}", driverOn, driverOff, driverAlarm)
                ' Checking ColRecNow adds the terminal ID to monitorTid, once only. Unchecking it
                ' removes the ID and deletes the vehicle's marker from lyrMyLayer, which is found
                ' by its VehicleNO tag. Unchecking an ID that is not in monitorTid leaves the map
                ' untouched.
                Case "ColRecNow"
                    With Me.DataGridViewDisp.Rows(e.RowIndex)
                        Dim myRecState As Boolean = .Cells("ColRecNow").Value
                        Dim tid As String = .Cells("ColumnTerminalID").Value
                        If tid IsNot Nothing Then
                            If myRecState Then
                                If monitorTid.ContainsKey(tid) = False Then
                                    monitorTid.Add(tid, tid)
                                End If
                            Else
                                If monitorTid.ContainsKey(tid) Then
                                    monitorTid.Remove(tid)
                                    Dim myvehicle As ClassVehicleInfo = ModuleOther.GetVehicleInfoByTId(tid, vehiclelist)
                                    If myvehicle IsNot Nothing Then
                                        Dim i As Integer = Functions.GetGMarkerIndexByTag(myvehicle.VehicleNO, Me.lyrMyLayer)
                                        If i <> -1 Then
                                            lyrMyLayer.Markers.RemoveAt(i)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End With
            End Select
        Catch ex As Exception
            ' Any error in this handler is written with SystemLogWrite under a "ValueChange"
            ' suffix and is not rethrown.
            SystemLogWrite(ex.Message & "ValueChange")
        End Try
    End Sub


    ''' <summary>
    ''' Keeps onlineVehicleCount in step with per-vehicle events and recolors that vehicle's node
    ''' under the first tree root. An offline event also plays the offline alert sound.
    ''' </summary>
    Private Sub dataGridDispManager_onlineCountEvent(ByVal sender As Object, ByVal onlineCount As Integer, ByVal isOnline As EnumIsVehicleOnline, ByVal tid As String) Handles dataGridDispManager.onlineCountEvent
        Try
            Select Case isOnline
                Case EnumIsVehicleOnline.在线
                    Interlocked.Add(onlineVehicleCount, 1)
                    ModuleGroupTree.UpdateGroupTreeCountAndColor(FormVehicleTree.TreeViewVehicle.Nodes.Item(0), tid, EnumIsVehicleOnline.在线)
                Case EnumIsVehicleOnline.离线
                    ' The decrement runs only while the count is above zero, so offline events
                    ' cannot push it below zero from here.
                    If onlineVehicleCount > 0 Then
                        Interlocked.Add(onlineVehicleCount, -1)
                    End If
                    ModuleGroupTree.UpdateGroupTreeCountAndColor(FormVehicleTree.TreeViewVehicle.Nodes.Item(0), tid, EnumIsVehicleOnline.离线)
                    AlertPlaySound(EnumALertSoundType.offLine)
            End Select
            ' The arguments are swapped by "{1}/{0}", so the label reads online/total rows; for
            ' example, 12 online out of 40 rows shows "12/40".
            Me.ToolStripStatusLabelOnline.Text = String.Format("{1}/{0}", Me.DataGridViewDisp.RowCount, onlineVehicleCount)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "dataGridDispManager_onlineCountEvent")
        End Try
    End Sub

    ''' <summary>
    ''' Configures the shared FrmPosition with the RecTirePositionInfo command and the picker's
    ''' start and end times, then shows it. A hidden form is shown with FrmMain as its owner.
    ''' </summary>
    Private Sub ButtonDownloadDriverWorkLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDownloadDriverWorkLog.Click
        Try
            With FrmPosition
                .CmdType = WindowsControlLibrary.EnumCommCmd.RecTirePositionInfo
                .StartTime = Me.UserControlDateTimePickerDriverWork.StartTime
                .EndTime = Me.UserControlDateTimePickerDriverWork.EndTime
                If .Visible = False Then
                    .Show(FrmMain)
                Else
                    .Show()
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDownloadDriverWorkLog_Click")
        End Try
    End Sub


    Private Sub CheckBoxAutoSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAutoSort.CheckedChanged
        ' The timer runs, and so re-sorts automatically, only while the checkbox is checked.
        Me.TimerResort.Enabled = Me.CheckBoxAutoSort.Checked
    End Sub


    Private Sub TimerResort_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerResort.Tick
        Try
            ' SortOrder counts None=0, Ascending=1 and Descending=2, while ListSortDirection
            ' counts Ascending=0 and Descending=1. Subtracting 1 therefore maps Ascending to 0 and
            ' Descending to 1, keeping the current direction. With no sorted column, SortedColumn
            ' is Nothing and Sort throws; that error is caught and logged.
            Me.DataGridViewDisp.Sort(Me.DataGridViewDisp.SortedColumn, Me.DataGridViewDisp.SortOrder - 1)
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "TimerResort_Tick")
        End Try
    End Sub

    Private Sub BatchRecRefresh_NeedDisplay(ByVal sender As Object, ByVal displayList() As System.Collections.Generic.KeyValuePair(Of String, Object)) Handles BatchRecRefresh.NeedDisplay
        For Each myItem As KeyValuePair(Of String, Object) In displayList
            ' Each value is queued to the thread pool through DrawCarInvoke, and the keys are
            ' ignored. Items may be drawn in any order and at the same time.
            ThreadPool.QueueUserWorkItem(AddressOf DrawCarInvoke, myItem.Value)
        Next
    End Sub

#Region "菜单事件"

    Private Sub ToolStripTextBoxSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxSearch.Click

    End Sub

    ''' <summary>
    ''' On Enter, non-empty trimmed text goes to GetGaoDeTips with the service address and a space
    ''' in front of it, and is also sent as an InterCmdControl command. The dropdown's DataSource is
    ''' cleared on every Enter, even when the text is empty.
    ''' </summary>
    Private Sub ToolStripTextBoxSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBoxSearch.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim myText As String = Trim(Me.ToolStripTextBoxSearch.Text)
                If myText.Length > 0 Then
                    gaodeAddrManager.GetGaoDeTips(My.Settings.appServiceAddr & " " & myText, My.Settings.appServiceAddr)
                    ModuleSendMsgToComm.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.InterCmdControl, myText)
                End If
                Me.ToolStripTextBoxSearch.ComboBox.DataSource = Nothing
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripTextBoxSearch_KeyUp")
        End Try
    End Sub

    Private Sub ToolStripTextBoxSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxSearch.SelectedIndexChanged
        ' A Nothing selection still reaches BatchGaoDeSearch, which then only clears the previous
        ' search layer and point list.
        BatchGaoDeSearch(CType(Me.ToolStripTextBoxSearch.SelectedItem, ClassGaoDeTip))

    End Sub

    ''' <summary>
    ''' Returns monitors within the given distance of p, holding vArray.SyncRoot for the whole scan.
    ''' Monitors in the 正转_半载 state are always skipped. The comparison is inclusive: a vehicle
    ''' exactly at the distance is kept.
    ''' </summary>
    Public Function GetVehicleListByDistance(p As PointLatLng, distance As Decimal) As List(Of WindowsControlLibrary.ClassMonitor)
        Dim vehicleList As New List(Of WindowsControlLibrary.ClassMonitor)
        SyncLock vArray.SyncRoot
            For Each row2 As DictionaryEntry In vArray
                Dim myMonitor As WindowsControlLibrary.ClassMonitor = CType(row2.Value, WindowsControlLibrary.ClassMonitor)
                If myMonitor.IsLoadOn = EnumLoadOnState.正转_半载 Then Continue For
                ' Both points are built with longitude first and latitude second.
                Dim myDistance As Decimal = NetLibrary.Mapx.ModuleMapx.GetDistance(New MMapPoint(CSng(p.Lng), CSng(p.Lat)), New MMapPoint(Convert.ToSingle(myMonitor.MyRecLongtitude), Convert.ToSingle(myMonitor.MyRecLatitude)))
                ' The GetDistance result is scaled by 1000 before it is compared with the
                ' distance. For example, 0.35 becomes 350, which is kept when the distance is 350
                ' or more.
                myDistance = myDistance * 1000D
                If myDistance > distance Then Continue For
                vehicleList.Add(myMonitor)
            Next
        End SyncLock
        Return vehicleList
    End Function

    ''' <summary>
    ''' Clears the previous search overlay and point list first, so even a Nothing tip removes the
    ''' old result from the map.
    ''' </summary>
    Public Sub BatchGaoDeSearch(ByVal tip As ClassGaoDeTip)
        Try
            Me.searchLyr.Clear()
            Me.searchPointsList.Clear()
            If tip IsNot Nothing Then
                Dim point As New PointLatLng(tip.lat, tip.lng)
                Dim nearVehicleList As New List(Of WindowsControlLibrary.ClassMonitor)
                Dim searchDistanceMax As Decimal = CDec(My.Settings.appSearchRadiusMax)
                Dim searchDistanceMin As Decimal = CDec(My.Settings.appSearchRadiusMin)
                ' The radius starts at appSearchRadiusMin and grows by 50 until more than
                ' appSearchMinVehicleCount vehicles are found or the radius passes the maximum.
                ' For example, with min 100, max 300 and count 3, it tries 100, 150, 200, 250 and
                ' 300, and stops early once 4 or more vehicles are found. If none qualifies, the
                ' 300 result is kept. When min is above max, the loop never runs and the list
                ' stays empty.
                While searchDistanceMin <= searchDistanceMax
                    nearVehicleList = GetVehicleListByDistance(point, searchDistanceMin)
                    If nearVehicleList.Count > CDbl(My.Settings.appSearchMinVehicleCount) Then Exit While
                    searchDistanceMin += 50
                End While
                ' All markers in lyrMyLayer are removed, so only the vehicles found near the
                ' address are drawn afterwards.
                Me.lyrMyLayer.Clear()
                For Each myMonitor As WindowsControlLibrary.ClassMonitor In nearVehicleList
                    Dim vehicleInfo As ClassVehicleInfo = ModuleOther.GetVehicleInfoByVno(myMonitor.Vno, vehiclelist)
                    ' A vehicle no longer in the vehicle list (deleted since its last position) gets no marker.
                    If vehicleInfo Is Nothing Then Continue For
                    Functions.DrawCar(myMonitor, myMonitor.Vno, lyrMyLayer, False, GMapMain, "", True, vehicleInfo.VehicleType, EnumGBAlarm.AllandAngleAlarm)
                Next
                With FormTaxiCall
                    ' FormTaxiCall receives the vehicle list, district plus name, longitude and
                    ' latitude as one object array, in that order.
                    .SetDistanceButtons(New Object() {nearVehicleList, tip.district & tip.name, tip.lng, tip.lat})
                End With
                Dim para As Object() = New Object() {String.Format("地址：{0}", tip.name & "-" & tip.district), point, 0}
                ' CreateSearchAddr is marshalled to the UI thread when this runs off it.
                ' BeginInvoke does not wait, so the address marker may appear after this method
                ' returns. para is wrapped in another array so it arrives as a single argument.
                If InvokeRequired Then
                    BeginInvoke(New DelegateInvoke(AddressOf CreateSearchAddr), New Object() {para})
                Else
                    CreateSearchAddr(para)
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ToolStripTextBoxSearch_SelectedIndexChanged")
        End Try
    End Sub


    Private Sub ToolStripTextBoxSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxSearch.TextChanged

    End Sub

#End Region

#Region "DataGridView复制"
    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Builds text from the grid's selected rows and puts it on the clipboard as plain text,
        ' replacing whatever was there.
        Clipboard.SetData(DataFormats.Text, CopyContentFromDataGridViewSelectedRows(Me.DataGridViewDisp))
    End Sub

#End Region
End Class
