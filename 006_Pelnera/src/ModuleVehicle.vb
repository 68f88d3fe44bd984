' Helpers that fill and drive the vehicle-search and group combo boxes of the main form. A label's
' Tag holds the current search field as a ComboxDisplayTypeCn value. GetComboxDisplayName moves
' the Tag to the next field. ComboxVehicleRefresh fills a combo with that field's values.
' SelectChange then lists the plate numbers that match the chosen value, selects the first one,
' scrolls the grid to its row and can center the map on it. GroupItemsRefresh binds groups from
' FrmMain.GroupManager. Exceptions are logged or shown in a message box rather than rethrown.
Imports Pelnera.PublicClass
Imports WindowsControlLibrary
Imports WindowsControlLibrary.ClassVehicleInfo
Imports WindowsControlLibrary.ModuleFuctions

Module ModuleVehicle
    ''' <summary>
    ''' Only the ASCII comma and semicolon are swapped for their full-width forms, and every other
    ''' character comes back unchanged. This keeps typed text from carrying the ASCII separators,
    ''' such as the comma that GetGroupCmdStr puts between fields.
    ''' </summary>
    Function VerifyKeyChar(ByVal c As Char)
        If c = "," Then
            c = "，"
        End If
        If c = ";" Then
            c = "；"
        End If
        Return c
    End Function
    ''' <summary>
    ''' 刷新车组下拉列表数据 Refresh when changed combobox
    ''' </summary>
    Public Sub GroupItemsRefresh(ByRef groupComboBox As ComboBox, ByVal isLocal As Boolean, ByVal isContainsAllGroup As Boolean)
        Try
            With groupComboBox
                .Sorted = True
                ' The box is first bound to an empty list so earlier items disappear before the
                ' new binding is applied.
                .DataSource = New List(Of ClassGroup)
                If isLocal Then
                    Dim l As New List(Of ClassGroup)
                    For Each v As ClassGroup In My.Forms.FrmMain.GroupManager.GroupList
                        ' In local mode only groups whose Centersn equals the logged-in user's
                        ' CenterSN are kept.
                        If v.Centersn = My.Forms.FrmMain.UserInfo.CenterSN Then
                            If isContainsAllGroup Then
                                l.Add(v)
                            Else
                                ' Without the all-group option, groups with a negative groupID are
                                ' dropped: a groupID of -1 is skipped, while 0 is kept.
                                If v.groupID >= 0 Then
                                    l.Add(v)
                                End If
                            End If

                        End If
                    Next
                    .DataSource = l
                Else
                    ' The non-local branch binds the shared GroupList itself, with no center or ID
                    ' filter.
                    .DataSource = My.Forms.FrmMain.GroupManager.GroupList
                End If
                ' DisplayMember makes each ClassGroup show its GroupName property.
                .DisplayMember = "GroupName"
            End With
        Catch ex As Exception
            MsgBox(ex.Message + "CGroupName", MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Function GetGroupCmdStr(ByVal cmd As String, ByVal subcmd As String, Optional ByVal result As String = "") As String
        ' The three parts are joined with commas. For example, ("A","B") gives "A,B," with a
        ' trailing comma when result is omitted.
        Return cmd & "," & subcmd & "," & result
    End Function
    ''' <summary>
    ''' 将车辆ID赋值至车牌号码下拉列表
    ''' </summary>
    Public Sub SelectChange(ByVal lab As Label, ByVal searchBox As ComboBox _
                            , ByRef dgvl As DataGridView _
                            , ByVal g As GMap.NET.WindowsForms.GMapControl _
                            , ByVal vl As List(Of ClassVehicleInfo), addBox As ComboBox, ByVal needAdd As Boolean)
        Try
            With addBox
                .Items.Clear()
                ' If nothing is selected, SelectedItem is Nothing and the ToString call throws.
                ' That exception lands in the Catch and is only logged.
                Dim searchStr As String = searchBox.SelectedItem.ToString()
                ' The label's Tag decides which vehicle field searchStr is matched against. A Tag
                ' outside these five cases leaves addBox empty.
                Select Case lab.Tag
                    Case ComboxDisplayTypeCn.sim卡号
                        Dim l As List(Of String) = GetVNoListBySimNoFromVehiclelist(vl, searchStr)
                        If Not l Is Nothing Then
                            .Items.AddRange(l.ToArray())
                        End If
                    Case ComboxDisplayTypeCn.车辆型号
                        Dim l As List(Of String) = GetVNoListByCarModelFromVehiclelist(vl, searchStr)
                        If Not l Is Nothing Then
                            .Items.AddRange(l.ToArray())
                        End If
                    Case ComboxDisplayTypeCn.车辆颜色
                        Dim l As List(Of String) = GetVNoListByCarColorFromVehiclelist(vl, searchStr)
                        If Not l Is Nothing Then
                            .Items.AddRange(l.ToArray())
                        End If
                    Case ComboxDisplayTypeCn.车牌号
                        Dim l As List(Of String) = GetVNoListByVnoFromVehiclelist(vl, searchStr)
                        If Not l Is Nothing Then
                            .Items.AddRange(l.ToArray())
                        End If
                    Case ComboxDisplayTypeCn.终端号
                        Dim l As List(Of String) = GetVNoListByTidFromVehiclelist(vl, searchStr)
                        If Not l Is Nothing Then
                            .Items.AddRange(l.ToArray())
                        End If
                End Select
                .Update()
            End With
            ' When any plate matched, the first one is selected, and its text is used to locate
            ' the grid row.
            If addBox.Items.Count > 0 Then
                addBox.SelectedIndex = 0
                Dim sVn As String = Trim(addBox.Text)
                ' Rows are found by comparing the trimmed plate text with the colVehicleName
                ' column. Only the first matching row is used.
                Dim drl = GetDataGridViewRowListByVno(sVn, dgvl, "colVehicleName")
                If drl.Count > 0 Then
                    ' The row is made visible first, because WinForms refuses to set
                    ' FirstDisplayedScrollingRowIndex to a hidden row.
                    If Not drl(0).Visible Then
                        drl(0).Visible = True
                    End If
                    dgvl.FirstDisplayedScrollingRowIndex = drl(0).Index
                    ' Full-row mode makes the following Selected = True highlight the whole row.
                    dgvl.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    With drl(0)
                        .Visible = True
                        .Selected = True
                        ' needAdd only controls map centering. The row's longitude and latitude
                        ' cells are converted to Single and passed to MapCenter.
                        If needAdd Then
                            Dim lon As Single = CSng(.Cells("colLongtitude").Value)
                            Dim lat As Single = CSng(.Cells("colLatitude").Value)
                            MapCenter(lon, lat, g, True)
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectChange")
        End Try
    End Sub

    Public Sub GetComboxDisplayName(ByRef lab As Label)
        ' The fields rotate in a fixed cycle: sim卡号 → 终端号 → 车牌号 → 车辆型号 → 车辆颜色 → sim卡号. For
        ' example, a Tag of 车牌号 becomes 车辆型号.
        Dim ltag As ComboxDisplayTypeCn = CType(lab.Tag, ComboxDisplayTypeCn)
        With lab
            Select Case ltag
                Case ComboxDisplayTypeCn.sim卡号
                    .Tag = ComboxDisplayTypeCn.终端号
                Case ComboxDisplayTypeCn.终端号
                    .Tag = ComboxDisplayTypeCn.车牌号
                Case ComboxDisplayTypeCn.车牌号
                    .Tag = ComboxDisplayTypeCn.车辆型号
                Case ComboxDisplayTypeCn.车辆型号
                    .Tag = ComboxDisplayTypeCn.车辆颜色
                Case ComboxDisplayTypeCn.车辆颜色
                    .Tag = ComboxDisplayTypeCn.sim卡号
            End Select
            ltag = CType(.Tag, ComboxDisplayTypeCn)
            ' The label text becomes the enum member's name, so the field names shown to the user
            ' are the Chinese enum identifiers themselves.
            .Text = [Enum].GetName(GetType(ComboxDisplayTypeCn), ltag)
        End With
    End Sub

    ''' <summary>
    ''' Returns the vehicles whose field, chosen by lbl.Tag, matches val. An unmatched Tag yields an
    ''' empty list, while an exception yields Nothing, so callers must handle both.
    ''' </summary>
    Public Function GetComboxVehicleRefresh(ByVal vl As List(Of ClassVehicleInfo), ByVal val As String, ByVal lbl As Label) As List(Of ClassVehicleInfo)
        Try
            Dim ltag As ComboxDisplayTypeCn = CType(lbl.Tag, ComboxDisplayTypeCn)
            Dim levList As New List(Of ClassVehicleInfo)
            Select Case ltag
                Case ComboxDisplayTypeCn.sim卡号
                    levList = GetVehicleInfoListBySimNoFromVehiclelist(vl, val)
                Case ComboxDisplayTypeCn.车辆型号
                    levList = GetVehicleInfoListByCarModelFromVehiclelist(vl, val)
                Case ComboxDisplayTypeCn.车辆颜色
                    levList = GetVehicleInfoListByCarColorFromVehiclelist(vl, val)
                Case ComboxDisplayTypeCn.车牌号
                    levList = GetVehicleInfoListByVnoFromVehiclelist(vl, val)
                Case ComboxDisplayTypeCn.终端号
                    levList = GetVehicleInfoListByTerminalidFromVehiclelist(vl, val)
            End Select
            Return levList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboxVehicleRefresh")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 刷新车辆下拉列表数据 Refresh when changed combobox
    ''' </summary>
    ''' <param name="t">comboxtype</param>
    Public Sub ComboxVehicleRefresh(ByVal vl As List(Of ClassVehicleInfo), ByVal cmb As ComboBox, ByVal t As ComboxDisplayTypeCn)
        Try
            With cmb
                .Items.Clear()
                '1.sim号;2.车牌号;3.终端号;4.车辆型号;5.车辆颜色;6car_type
                Dim slist As New List(Of String)
                ' t picks which field's value list fills the combo. Any other value leaves slist
                ' empty, so the combo ends up cleared.
                Select Case t
                    Case ComboxDisplayTypeCn.sim卡号
                        slist = GetSimListFromVehiclelist(vl, True)
                    Case ComboxDisplayTypeCn.车辆型号
                        slist = GetCarModelListFromVehiclelist(vl, True)
                    Case ComboxDisplayTypeCn.车辆颜色
                        slist = GetCarColorListFromVehiclelist(vl, True)
                    Case ComboxDisplayTypeCn.车牌号
                        slist = GetVNoListFromVehiclelist(vl, True)
                    Case ComboxDisplayTypeCn.终端号
                        slist = GetTidListFromVehiclelist(vl, True)
                End Select
                If Not slist Is Nothing Then
                    ' Null entries are skipped because ComboBox item collections reject Nothing,
                    ' and a single null would abort the whole AddRange.
                    Dim a = New List(Of String)
                    For Each s As String In slist
                        If Not s Is Nothing Then
                            a.Add(s)
                        End If
                    Next
                    .Items.AddRange(a.ToArray())
                End If

                .Update()
            End With
        Catch ex As Exception
            ' The exception is written to the application log under the name
            ' "ComboxVehicleRefresh", and the combo keeps whatever items were added before the
            ' failure.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComboxVehicleRefresh")
        End Try
    End Sub
End Module
