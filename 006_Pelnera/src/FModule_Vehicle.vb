' Provides WinForms helpers for vehicle monitoring: filling a group combo box, joining command
' fields with commas, and a search flow driven by a Label whose Tag holds a ComboxDisplayTypeCn
' value. GetComboxDisplayName moves that Tag to the next search type and shows the type's name.
' ComboxVehicleRefresh fills the search combo with values of that type. SelectChange turns the
' chosen value into matching vehicle numbers, selects the first one, brings its grid row into view
' and can centre the map on it. Group data comes from the shared FrmMain.GroupManager and
' FrmMain.UserInfo, and PublicClass holds the nested enum and record types these helpers use.
Imports CommonDll
Imports System.Windows.Forms.DataVisualization.Charting
Imports WindowsControlLibrary
Imports GMap.NET.WindowsForms
Module ModuleVehicle
    ''' <summary>
    ''' Swaps the ASCII comma and semicolon for their fullwidth forms and returns any other
    ''' character unchanged, so typed text cannot add the ASCII comma that GetGroupCmdStr uses
    ''' between fields.
    ''' </summary>
    Public Function VerifyKeyChar(c As Char)
        If c = "," Then
            c = "，"
        End If
        If c = ";" Then
            c = "；"
        End If
        Return c
    End Function

    ''' <summary>
    ''' 刷新组列表
    ''' </summary>
    Public Sub GroupItemsRefresh(ByRef groupComboBox As ComboBox, isLocal As Boolean, isContainsAllGroup As Boolean)
        Try
            With groupComboBox
                ' The data source is cleared first because the combo box refuses Sorted = True
                ' while it is still bound.
                .DataSource = Nothing
                .Sorted = True
                .DataSource = New List(Of ClassGroup)
                ' In local mode only groups whose Centersn equals the user's CenterSN are kept,
                ' and negative groupIDs are also dropped unless isContainsAllGroup is set. For
                ' example, a group with groupID -1 appears only when isContainsAllGroup is True.
                If isLocal Then
                    Dim ll As New List(Of ClassGroup)
                    For Each G In FrmMain.GroupManager.GroupList
                        If G.Centersn = FrmMain.UserInfo.CenterSN Then
                            If isContainsAllGroup Then
                                ll.Add(G)
                            Else
                                If G.groupID >= 0 Then
                                    ll.Add(G)
                                End If
                            End If
                        End If
                    Next
                    .DataSource = ll
                Else
                    ' Outside local mode the whole GroupList is bound with no filtering, so
                    ' isContainsAllGroup has no effect here.
                    .DataSource = FrmMain.GroupManager.GroupList
                End If
                .DisplayMember = "GroupName"
            End With
        Catch ex As Exception
            MsgBox(ex.Message + "CGroupName", MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' 组监控参数组帧
    ''' </summary>
    Public Function GetGroupCmdStr(cmd As String, subcmd As String, Optional result As String = "") As String
        ' The result field is always appended, so ("A", "B") gives "A,B," with a trailing comma.
        Return cmd + "," + subcmd + "," + result
    End Function

#Region "Vehicle"

    ''' <summary>comboBox搜索下方的通过comboBox搜索的结果选择后,应该调出dataGridView中对应的行</summary>
    ''' <param name="lab">内容为搜索的类型,例如当前搜索条件是车牌号,就可以通过这个的内容来判断</param>
    Public Sub SelectChange(lab As Label, searchBox As ComboBox, ByRef dgvl As DataGridView, g As GMapControl, vl As List(Of ClassVehicleInfo), addBox As ComboBox, needAdd As Boolean)
        '选择一个下拉的车辆后,以下功能
        '1:地图自动定位到车辆位置
        '2:列表框中选中对应车辆行
        '3:当列表中未选择车辆或者选择车辆全部消失的时候,选择第一台车辆执行1和2

        Try
            ' addBox is rebuilt from scratch with the vehicle numbers that match the selected
            ' value, using the lookup chosen by the search type in lab.Tag.
            With addBox
                .Items.Clear()
                ' If nothing is selected, SelectedItem is Nothing and this line throws; the
                ' exception is logged by the outer Catch.
                Dim str As String = searchBox.SelectedItem.ToString
                ' A Tag that matches none of the cases leaves addBox empty, so the row and map
                ' steps below are skipped.
                Select Case lab.Tag
                    Case PublicClass.ComboxDisplayTypeCn.sim卡号
                        Dim l As List(Of String) = Functions.GetVNoListBySimNoFromVehiclelist(vl, str)
                        If l IsNot Nothing Then
                            .Items.AddRange(l.ToArray)
                        End If
                    Case PublicClass.ComboxDisplayTypeCn.车辆型号
                        Dim l As List(Of String) = Functions.GetVNoListByCarModelFromVehiclelist(vl, str)
                        If l IsNot Nothing Then
                            .Items.AddRange(l.ToArray)
                        End If
                    Case PublicClass.ComboxDisplayTypeCn.车辆颜色
                        Dim l As List(Of String) = Functions.GetVNoListByCarColorFromVehiclelist(vl, str)
                        If l IsNot Nothing Then
                            .Items.AddRange(l.ToArray)
                        End If
                    Case PublicClass.ComboxDisplayTypeCn.车牌号
                        Dim l As List(Of String) = Functions.GetVNoListByVnoFromVehiclelist(vl, str)
                        If l IsNot Nothing Then
                            .Items.AddRange(l.ToArray)
                        End If
                    Case PublicClass.ComboxDisplayTypeCn.终端号
                        Dim l As List(Of String) = Functions.GetVNoListByTidFromVehiclelist(vl, str)
                        If l IsNot Nothing Then
                            .Items.AddRange(l.ToArray)
                        End If
                End Select
                .Update()
            End With

            '自动选中一个车辆
            If addBox.Items.Count > 0 Then
                ' Selecting index 0 makes addBox.Text the first matching vehicle number, and that
                ' number drives the grid lookup.
                addBox.SelectedIndex = 0
                Dim vno As String = Trim(addBox.Text)
                ' Rows are matched on the colVehicleName column, and only the first match is used.
                Dim dgvrl As List(Of DataGridViewRow) = Functions.GetDataGridViewRowListByVno(vno, dgvl, "colVehicleName")
                If dgvrl.Count > 0 Then
                    ' The row must be visible before it can become
                    ' FirstDisplayedScrollingRowIndex, because the grid rejects hidden rows there.
                    If dgvrl(0).Visible = False Then
                        dgvrl(0).Visible = True
                    End If
                    dgvl.FirstDisplayedScrollingRowIndex = dgvrl(0).Index
                    dgvl.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    With dgvrl(0)
                        .Visible = True
                        .Selected = True

                        If needAdd Then
                            ' Cell values are converted implicitly to Single, so an empty or
                            ' non-numeric cell throws and is logged. Longitude goes first and
                            ' latitude second into MapCenter.
                            Dim dx As Single = .Cells("colLongtitude").Value
                            Dim dy As Single = .Cells("colLatitude").Value

                            Functions.MapCenter(dx, dy, g, True)
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "SelectChange")
        End Try
    End Sub
    ''' <summary>获取下一个展示类型名</summary>
    ''' <param name="lab"></param>
    ''' <remarks>展示类型的值没有按顺序写,这一点要注意</remarks>
    Public Sub GetComboxDisplayName(ByRef lab As Label)
        ' Cycles the Tag in the order sim卡号 → 终端号 → 车牌号 → 车辆型号 → 车辆颜色 → sim卡号, which is 2 → 0 → 1
        ' → 3 → 4 in enum values. A Nothing Tag converts to 0 (终端号) and so moves on to 车牌号. For
        ' example, Tag sim卡号 becomes 终端号, and the label text becomes "终端号".
        Dim t As PublicClass.ComboxDisplayTypeCn = lab.Tag
        With lab
            Select Case t
                Case PublicClass.ComboxDisplayTypeCn.sim卡号
                    .Tag = PublicClass.ComboxDisplayTypeCn.终端号
                Case PublicClass.ComboxDisplayTypeCn.终端号
                    .Tag = PublicClass.ComboxDisplayTypeCn.车牌号
                Case PublicClass.ComboxDisplayTypeCn.车牌号
                    .Tag = PublicClass.ComboxDisplayTypeCn.车辆型号
                Case PublicClass.ComboxDisplayTypeCn.车辆型号
                    .Tag = PublicClass.ComboxDisplayTypeCn.车辆颜色
                Case PublicClass.ComboxDisplayTypeCn.车辆颜色
                    .Tag = PublicClass.ComboxDisplayTypeCn.sim卡号
            End Select
            ' t is read again because the Select has just replaced the Tag, and the text must show
            ' the new type.
            t = .Tag
            .Text = System.Enum.GetName(GetType(PublicClass.ComboxDisplayTypeCn), t)
        End With
    End Sub
    ''' <summary>获取车辆数量变化后的车辆(所有车辆中,未删除)</summary>
    Public Function GetComboxVehicleRefresh(vl As List(Of ClassVehicleInfo), val As String, lbl As Label) As List(Of ClassVehicleInfo)
        Try
            Dim lt As PublicClass.ComboxDisplayTypeCn = lbl.Tag '车牌号还是终端号还是sim卡号
            ' A Tag that matches no case returns this empty list, while an exception returns
            ' Nothing, so callers must handle both.
            Dim l As New List(Of ClassVehicleInfo)
            Select Case lt
                Case PublicClass.ComboxDisplayTypeCn.sim卡号
                    l = GetVehicleInfoListBySimNoFromVehiclelist(vl, val)
                Case PublicClass.ComboxDisplayTypeCn.车辆型号
                    l = GetVehicleInfoListByCarModelFromVehiclelist(vl, val)
                Case PublicClass.ComboxDisplayTypeCn.车辆颜色
                    l = GetVehicleInfoListByCarColorFromVehiclelist(vl, val)
                Case PublicClass.ComboxDisplayTypeCn.车牌号
                    l = GetVehicleInfoListByVnoFromVehiclelist(vl, val)
                Case PublicClass.ComboxDisplayTypeCn.终端号
                    l = GetVehicleInfoListByTerminalidFromVehiclelist(vl, val)
            End Select
            Return l
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ComboxVehicleRefresh")
        End Try
        Return Nothing
    End Function
    ''' <summary>comboBox下拉车辆刷新</summary>
    ''' <param name="vl">获取这一组需要搜索的vehicleinfo</param>
    ''' <param name="cmb">需要刷新的下拉框</param>
    ''' <param name="t">刷新的类型</param>
    Public Sub ComboxVehicleRefresh(vl As List(Of ClassVehicleInfo), cmb As ComboBox, t As PublicClass.ComboxDisplayTypeCn)
        '清空车辆选择的下拉菜单,按筛选条件选择的数据源
        Try
            ' The search type comes from the t parameter, not from a label, so the caller keeps it
            ' in step with the label's Tag.
            With cmb
                .Items.Clear()
                Dim l As New List(Of String)
                Select Case t
                    Case PublicClass.ComboxDisplayTypeCn.sim卡号
                        l = Functions.GetSimListFromVehiclelist(vl, True)
                    Case PublicClass.ComboxDisplayTypeCn.车辆型号
                        l = Functions.GetCarModelListFromVehiclelist(vl, True)
                    Case PublicClass.ComboxDisplayTypeCn.车辆颜色
                        l = Functions.GetCarColorListFromVehiclelist(vl, True)
                    Case PublicClass.ComboxDisplayTypeCn.车牌号
                        l = Functions.GetVNoListFromVehiclelist(vl, True)
                    Case PublicClass.ComboxDisplayTypeCn.终端号
                        l = Functions.GetTidListFromVehiclelist(vl, True)
                End Select
                ' A Nothing list leaves the combo box empty, and Nothing entries are dropped
                ' because the combo box item collection does not accept them.
                If Not l Is Nothing Then
                    Dim nl As New List(Of String)
                    For Each v In l
                        If v IsNot Nothing Then
                            nl.Add(v)
                        End If
                    Next
                    .Items.AddRange(nl.ToArray)
                End If
                .Update()
            End With
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "ComboxVehicleRefresh")
        End Try
    End Sub

#End Region

End Module


''' <summary>
''' Groups nested types used by the vehicle helpers above.
''' </summary>
Public Class PublicClass
    Public Class CarRunning
        ''' <summary>保存上次停车的时间</summary>
        ''' <remarks>第一次为空,只要为空时在线的都算停车</remarks>
        Public Property preStopTime As Date
        ''' <summary>
        ''' Stores a speed value next to preStopTime for the same vehicle.
        ''' </summary>
        Public Property preSpeed As Integer
    End Class

    '记录最后要显示在comBOX下拉中的数据
    '==================================================注意:这个枚举变量默认值从0开始======================================================
    Public Enum ComboxDisplayTypeCn As Integer
        终端号 = 0
        车牌号 = 1
        ''' <summary>
        ''' The two members after this one take 3 and 4 implicitly. Their numeric order differs from
        ''' the cycle in GetComboxDisplayName, and member names are shown directly as label text.
        ''' </summary>
        sim卡号 = 2
        车辆型号
        车辆颜色
    End Enum

    '记录一个接收到的短信信息
    Structure RecMsgInfo
        Dim MsgContent As String            '消息内容
        Dim VehicleNo As String             '消息所属车辆的车牌号
        Dim recTime As Date                 '消息到达时间
    End Structure

    '记录一个视图的
    Public Class ViewList
        ''' <summary>
        ''' Stores a named view as a zoom level and X/Y values.
        ''' </summary>
        Public Property ViewName As String
        Public Property Zoom As Single
        Public Property X As Single
        Public Property Y As Single
    End Class

    ''' <summary>
    ''' Has a single member, gpsClientV1, whose value is 0.
    ''' </summary>
    Enum LoginVersion
        gpsClientV1

    End Enum
End Class
