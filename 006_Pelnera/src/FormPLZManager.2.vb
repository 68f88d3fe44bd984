' Lets the user manage map points, lines or regions, choosing the kind by MyShowType, and bind
' them with alert settings to vehicles. The Pts setter fills the geometry list. RefreshData takes
' the shared manager from FrmMain and rebuilds the vehicle tree. Checked geometries get their
' alert settings from ButtonSetOK_Click and are attached to checked vehicles by
' ButtonMoveIn_Click. OnTreeViewClick lists one vehicle's sets and records that vehicle in
' shownTidValue for later selection handling. ButtonMoveOut_Click, ButtonSave_Click and
' ButtonDel_Click turn local changes into messages through SendMsgToComm.
Imports CommonDll

Public Class FormPLZManager
    ''' <summary>
    ''' Starts as a new manager of its own, but RefreshData replaces it with FrmMain.plzManager, so
    ''' edits after loading go to the shared instance.
    ''' </summary>
    Private plzManagerValue As New WindowsControlLibrary.ClassPLZManager
    ''' <summary>
    ''' 多边形区域管理器
    ''' </summary>
    Public Property plzManager() As WindowsControlLibrary.ClassPLZManager
        Get
            Return Me.plzManagerValue
        End Get
        Set(ByVal value As WindowsControlLibrary.ClassPLZManager)
            Me.plzManagerValue = value
        End Set
    End Property

    Private Sub FormPLZManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        HasBatchingInfo(e)
    End Sub

    Private Sub FormPLZManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' MyShowType should already be set before the form loads, because RefreshData reads it to
        ' build the group box caption.
        Call Me.RefreshData()
    End Sub

    Public Sub RefreshData()
        Try
            ' Runs again on every refresh, so a manager given through the plzManager property is
            ' dropped in favour of FrmMain's.
            Me.plzManager = FrmMain.plzManager
            Dim str As String = String.Empty
            ' A type outside the three cases leaves str empty, and the caption then reads only
            ' "列表：".
            Select Case Me.MyShowType
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePoint
                    str = "点"
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePline
                    str = "线"
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypeRegion
                    str = "区域"
            End Select
            Me.GroupBoxPointList.Text = String.Format("{0}列表：", str)
            ' Rebuilds the vehicle tree from the global group list and vehicle list, so nodes
            ' highlighted or checked earlier are gone after a refresh.
            WindowsControlLibrary.ModuleGroupTree.GroupTreeNewHash(Me.TreeViewVehicleList, Me, publicModule.GroupManager.GroupList, publicModule.vehiclelist)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FormPLZManager_Load")
        End Try
    End Sub
    ''' <summary>
    ''' Backs both the list view and GetPtByPtName; it stays Nothing until Pts is assigned.
    ''' </summary>
    Private ptsValue As List(Of NetLibrary.Mapx.MMapPoint)
    ''' <summary>
    ''' 点，线，区域的列表
    ''' </summary>
    Public Property Pts() As List(Of NetLibrary.Mapx.MMapPoint)
        Get
            Return ptsValue
        End Get
        Set(ByVal value As List(Of NetLibrary.Mapx.MMapPoint))
            Try
                ' The field is stored before the list is filled, so a Nothing value is kept even
                ' though the For Each below then throws and is logged.
                ptsValue = value
                With Me.ListViewPointList
                    ' Clear removes columns as well as items, which is why the single name column
                    ' has to be added again here.
                    .Clear()
                    Dim myPoint = New NetLibrary.Mapx.MMapPoint
                    .Columns.Add("名称")

                    .CheckBoxes = True
                    ' The MMapPoint created above is replaced by the first element, and each point
                    ' adds one item whose text is its PtName.
                    For Each myPoint In value
                        .Items.Add(myPoint.PtName)
                    Next
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "Pts")
            End Try

        End Set
    End Property
    ''' <summary>
    ''' 根据ptname查找point
    ''' </summary>
    Public Function GetPtByPtName(ByVal ptname As String) As NetLibrary.Mapx.MMapPoint
        Try
            ' A linear scan in which the first match wins, so with duplicate names later points
            ' cannot be found. If Pts was never set, the loop throws, the error is logged and
            ' Nothing is returned.
            For Each pt As NetLibrary.Mapx.MMapPoint In ptsValue
                If pt.PtName = ptname Then
                    Return pt
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPtByPtName")
        End Try
        Return Nothing
    End Function
    Private showTypeValue As WindowsControlLibrary.Mapx.EnumMapxObjectType
    ''' <summary>
    ''' picture点，line线，region区域
    ''' </summary>
    Public Property MyShowType() As WindowsControlLibrary.Mapx.EnumMapxObjectType
        Get
            Return showTypeValue
        End Get
        Set(ByVal value As WindowsControlLibrary.Mapx.EnumMapxObjectType)
            Try
                ' The value is stored before Text is changed, so a type outside the three cases
                ' keeps the value but leaves the caption as it was.
                Me.showTypeValue = value
                Select Case value
                    Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePoint
                        Me.Text = "点管理器"
                    Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePline
                        Me.Text = "线管理器"
                    Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypeRegion
                        Me.Text = "区域管理器"
                End Select
                ' TabText copies the caption just set, so the tab and the window title match.
                Me.TabText = MyBase.Text
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "MyShowType")
            End Try
        End Set
    End Property

    Private Sub ButtonDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDel.Click
        Try
            ' The three branches differ only in the command code: normal, line or area control,
            ' each with the PointDel sub-command. Only a message is sent, and the local lists are
            ' left unchanged.
            Select Case Me.MyShowType
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePoint
                    For Each lv As ListViewItem In Me.ListViewPointList.Items
                        If lv.Checked = True Then
                            Dim geoName As String = lv.SubItems.Item(0).Text
                            ' The name comes from the first sub-item, and empty names are skipped
                            ' so that no delete goes out without a target.
                            If geoName.Length > 0 Then
                                FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.gpsCarControlByNormal, WindowsControlLibrary.EnumSubCmdType.PointDel, geoName)
                            End If
                        End If
                    Next
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypePline
                    For Each lv As ListViewItem In Me.ListViewPointList.Items
                        If lv.Checked = True Then
                            Dim geoName As String = lv.SubItems.Item(0).Text
                            If geoName.Length > 0 Then
                                FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.gpsCarControlByLine, WindowsControlLibrary.EnumSubCmdType.PointDel, geoName)
                            End If
                        End If
                    Next
                Case WindowsControlLibrary.Mapx.EnumMapxObjectType.miObjectTypeRegion
                    For Each lv As ListViewItem In Me.ListViewPointList.Items
                        If lv.Checked = True Then
                            Dim geoName As String = lv.SubItems.Item(0).Text
                            If geoName.Length > 0 Then
                                FrmMain.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.gpsCarControlByArea, WindowsControlLibrary.EnumSubCmdType.PointDel, geoName)
                            End If
                        End If
                    Next

            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDel_Click")
        End Try
    End Sub

    Private Sub FormPLZManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The layout depends on the show type, and the same call runs when SplitContainer2's
        ' splitter moves.
        Call Functions.MyResize(Me, Me.MyShowType)
    End Sub

    Private Sub ListViewPointList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewPointList.ItemChecked
        ' Setting is possible only while at least one geometry is checked. The check-all box also
        ' passes through here, once for each item.
        If Me.ListViewPointList.CheckedItems.Count > 0 Then
            Me.ButtonSetOK.Enabled = True
        Else
            Me.ButtonSetOK.Enabled = False
        End If
    End Sub

    Private Sub ListViewPointList_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewPointList.ItemSelectionChanged
        Try
            ' Deselection events are ignored, so each change of selection is handled once, for the
            ' newly selected item.
            If e.IsSelected Then
                Dim geoName As String = e.Item.SubItems.Item(0).Text
                Dim pt As NetLibrary.Mapx.MMapPoint = Me.GetPtByPtName(geoName)
                If Not pt Is Nothing Then
                    Dim X As Decimal = pt.X, Y As Decimal = pt.Y
                    ' A point found in Pts centres the main map on its coordinates. An unknown
                    ' name only writes a message to the status strip.
                    Functions.MapCenter(X, Y, publicModule._frmGisClientNew.GMapMain, True)
                Else
                    Me.StatusStripMain.Text = String.Format("{0}没有找到", geoName)
                End If

                ' Properties are shown by name even when the point was not found in Pts.
                ShowMVPPropertyByName(geoName, Me.MyShowType, Me, Me.plzManager, "")
                Dim vnList As New List(Of Integer)
                ' Vehicles bound to the point are looked up through its LineSn. A missing point
                ' leaves the list empty, so only the colour reset below happens.
                If Not pt Is Nothing Then vnList = Me.plzManager.GetVehiclesnListByLinesn(pt.LineSn)
                ' Tree colours are reset before highlighting, so vehicles from the previous
                ' selection do not stay light blue.
                WindowsControlLibrary.ModuleGroupTree.InitTreeNodeColor(Me.TreeViewVehicleList.Nodes)
                Dim cList As New List(Of WindowsControlLibrary.ClassVehicleInfo)
                For Each sn As Integer In vnList
                    ' Serial numbers with no matching entry in publicModule.vehiclelist are
                    ' dropped.
                    Dim c As WindowsControlLibrary.ClassVehicleInfo = WindowsControlLibrary.ModuleOther.GetVehicleInfoByVsn(sn, publicModule.vehiclelist)
                    If Not c Is Nothing Then
                        cList.Add(c)
                    End If
                Next
                Dim nList As New List(Of TreeNode)
                For Each c As WindowsControlLibrary.ClassVehicleInfo In cList
                    Dim bVno As TreeNode = Nothing
                    ' bVno is filled by reference with the node whose key matches the plate
                    ' number. It stays Nothing when no node matches.
                    WindowsControlLibrary.ModuleGroupTree.SetTreeNodeColorByKeys(Me.TreeViewVehicleList.Nodes, c.VehicleNO, Color.LightBlue, bVno)
                    If Not bVno Is Nothing Then
                        nList.Add(bVno)
                    End If
                Next
                ' Expanding happens after all nodes are coloured, so every highlighted vehicle
                ' becomes visible inside its collapsed groups.
                For Each bVno As TreeNode In nList
                    ExpandParentNode(bVno)
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ListViewPointList_ItemSelectionChanged")
        End Try
    End Sub
    Public Sub ExpandParentNode(ByVal node As TreeNode)
        ' The recursion climbs through Parent. At a root, Parent is Nothing, TypeOf Nothing Is
        ' TreeNode is False, and the recursion stops there. A Nothing argument does nothing.
        If TypeOf (node) Is TreeNode Then
            node.Expand()
            ExpandParentNode(node.Parent)
        End If
    End Sub
    Private Sub TreeViewVehicleList_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewVehicleList.AfterCheck
        WindowsControlLibrary.ModuleGroupTree.TreeViewAfterCheck(e.Node)
    End Sub

    Private Sub ButtonMoveIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonMoveIn.Click
        Try
            Dim checkedList As New List(Of WindowsControlLibrary.ClassCheckedNode)
            ' Every checked vehicle is paired with every checked geometry. For example, 2 vehicles
            ' and 3 geometries give up to 6 Add calls.
            checkedList = WindowsControlLibrary.ModuleGroupTree.GetCheckedTreeNode(Me.TreeViewVehicleList, WindowsControlLibrary.EnumCheckedNodeType.CheckedNodeVehicle)
            For Each node As WindowsControlLibrary.ClassCheckedNode In checkedList
                For Each item As ListViewItem In Me.ListViewPointList.CheckedItems
                    Dim geoname As String = item.SubItems.Item(0).Text
                    ' A geometry is attached only if the manager returns a set for its name and
                    ' the current type. Otherwise that pairing is skipped without any message.
                    Dim myset = Me.plzManager.IsContainsMapInTmp(geoname, Me.showTypeValue)
                    If Not myset Is Nothing Then
                        Me.plzManager.Add(node.NodeName, myset)
                        ' Repaints the vehicle's list after each add, so when the loops finish the
                        ' right-hand list shows the last vehicle processed.
                        Me.OnTreeViewClick(node.NodeName)
                    End If
                Next
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonMoveIn_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Records which vehicle's sets ListViewVehiclePointList is showing.
    ''' ListViewVehiclePointList_ItemSelectionChanged reads it in place of the tree's check marks.
    ''' </summary>
    Private shownTidValue As String
    Public Sub OnTreeViewClick(ByVal tid As String)
        Try
            ' Stored before the lookup, so the tid is recorded even when the vehicle has no sets
            ' and the list stays empty.
            Me.shownTidValue = tid
            Me.ListViewVehiclePointList.Items.Clear()
            Dim vmap As WindowsControlLibrary.ClassVehicleMoveAlertProperty = Me.plzManager.GetVMAPByTid(tid)
            If Not vmap Is Nothing Then
                With Me.ListViewVehiclePointList
                    ' The Items.Clear above already emptied the list for the no-vehicle case. This
                    ' full Clear also drops the columns, so the 400-pixel name column is added
                    ' again.
                    .Clear()
                    .Columns.Add("名称", 400)
                    .CheckBoxes = True
                    For Each myset As WindowsControlLibrary.ClassZoneAlertSet In vmap.MAP
                        ' A vehicle can hold points, lines and regions together, and only sets of
                        ' the kind this form manages are listed.
                        If myset.Type = Me.showTypeValue Then
                            .Items.Add(myset.Name)
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "OnTreeViewClick")
        End Try
    End Sub

    Private Sub ButtonSetOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetOK.Click
        Try
            ' One ClassZoneAlertSet is built for each checked geometry, and all of them get the
            ' same values from the form's inputs.
            For Each lviPoint As ListViewItem In Me.ListViewPointList.CheckedItems
                Dim name As String = lviPoint.SubItems.Item(0).Text
                Dim dis As Integer = Nothing
                Dim str As String = String.Empty
                Try
                    str = Trim(Me.TextBoxAlertDistance.Text)
                    ' Unparsable or empty distance text, for example "" or "abc", falls back to
                    ' 20.
                    dis = Convert.ToInt32(str)
                Catch ex As Exception
                    dis = 20
                End Try

                Dim alertTime As String = Me.RichTextBoxAlertTime.Text
                Dim overSpeed As Integer = Nothing
                Try
                    str = Trim(Me.TextBoxOverspeed.Text)
                    ' The length is converted implicitly to Boolean, so any non-empty text is
                    ' parsed. Empty text leaves overSpeed at 0, which is what Nothing means for an
                    ' Integer, and a failed parse also gives 0.
                    If str.Length Then
                        overSpeed = Convert.ToInt32(str)
                    End If
                Catch ex As Exception
                    overSpeed = Nothing
                End Try
                ' Each line feed becomes "//", so "08:00:00-12:00:00" and "13:00:00-18:00:00" on
                ' separate lines are stored as "08:00:00-12:00:00//13:00:00-18:00:00//".
                alertTime = alertTime.Replace(vbLf, "//")
                Dim myset As New WindowsControlLibrary.ClassZoneAlertSet
                With myset
                    .AlertTimeStr = alertTime
                    .Distance = dis
                    .Name = name
                    .Type = Me.showTypeValue
                    .OverSpeed = overSpeed
                    ' The stay time and timeout text are stored as entered, with no trimming or
                    ' parsing.
                    .ZoneStayTime = Me.TextBoxRunTime.Text
                    .ZoneTimeOutAlert = Me.TextBoxStayTimeOut.Text
                    .ZoneIn = Me.CheckBoxZoneIn.Checked
                    .ZoneOut = Me.CheckBoxZoneOut.Checked
                    .IsZoneSort = Me.CheckBoxZoneSort.Checked
                    .IsShiGUQU = Me.CheckBoxShiGuQu.Checked
                    .IsBusStation = Me.CheckBoxIsBusStation.Checked
                    myset.AlertToPhone = Me.CheckBoxAlertToPhone.Checked

                End With
                Me.StatusStripMain.Text = String.Format("{0}设置", name)
                ' The sets are only written into the manager here, and nothing is sent. Attaching
                ' them is left to ButtonMoveIn_Click and sending to ButtonSave_Click.
                Me.plzManager.UpdateMapInTmp(myset)
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonSetOK_Click")
        End Try
    End Sub

    Private Sub CheckBoxCheckAllPoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxCheckAllPoint.CheckedChanged
        Try
            ' Each item's Checked assignment raises ItemChecked, so ButtonSetOK follows the
            ' check-all box.
            Dim bol As Boolean = Me.CheckBoxCheckAllPoint.Checked
            For Each item As ListViewItem In Me.ListViewPointList.Items
                item.Checked = bol
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckBoxCheckAllPoint_CheckedChanged")
        End Try
    End Sub

    Private Sub CheckBoxCheckAllVehicle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxCheckAllVehicle.CheckedChanged
        Try
            Dim bol As Boolean = Me.CheckBoxCheckAllVehicle.Checked
            ' Only root nodes and their direct children are set, and deeper levels are not
            ' touched. Each assignment also raises AfterCheck, which passes the node to
            ' TreeViewAfterCheck.
            For Each Node As TreeNode In Me.TreeViewVehicleList.Nodes
                Node.Checked = bol
                For Each CNode As TreeNode In Node.Nodes
                    CNode.Checked = bol
                Next
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CheckBoxCheckAllVehicle_CheckedChanged")
        End Try
    End Sub

    Private Sub ButtonMoveOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonMoveOut.Click
        Try
            Dim checkedList As New List(Of WindowsControlLibrary.ClassCheckedNode)
            checkedList = WindowsControlLibrary.ModuleGroupTree.GetCheckedTreeNode(Me.TreeViewVehicleList, WindowsControlLibrary.EnumCheckedNodeType.CheckedNodeVehicle)
            For Each checkedNode As WindowsControlLibrary.ClassCheckedNode In checkedList
                For Each lvi As ListViewItem In Me.ListViewVehiclePointList.CheckedItems
                    ' The tree node's NodeName is used as the vehicle's tid, which is both the key
                    ' into publicModule.vehiclelist and the key for the manager's maps.
                    Dim tid As String = checkedNode.NodeName
                    Dim geoName As String = lvi.Text
                    Dim myset As WindowsControlLibrary.ClassZoneAlertSet = Me.plzManager.GetMap(tid, Me.showTypeValue, geoName)
                    If Not myset Is Nothing Then
                        ' A vehicle missing from vehiclelist keeps its set, because no delete
                        ' message and no local removal happen for it.
                        If publicModule.vehiclelist.ContainsKey(tid) Then
                            Dim vinfo As WindowsControlLibrary.ClassVehicleInfo = CType(publicModule.vehiclelist.Item(tid), WindowsControlLibrary.ClassVehicleInfo)
                            Dim plzType As WindowsControlLibrary.Mapx.EnumMapxObjectType = myset.Type
                            Dim plzName As String = myset.Name
                            ' The message is the vehicle serial, the type's integer value and the
                            ' geometry name, separated by commas. For serial 15 and region "Depot"
                            ' it reads "15,<CInt of the region type>,Depot".
                            Dim msg As String = vinfo.vehiclesn & "," & CInt(plzType) & "," & plzName
                            ModuleSendMsgToComm.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.DeleteVmap, msg)
                            ' The delete message goes out before the set is removed locally, and
                            ' the list is then reloaded for that vehicle.
                            Me.plzManager.RemoveMap(tid, Me.showTypeValue, geoName)
                            Me.OnTreeViewClick(tid)
                        End If
                    End If

                Next
            Next
            ' RestartGStar is sent once after all removals, even if nothing was removed.
            ModuleSendMsgToComm.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.RestartGStar, "")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonMoveOut_Click")
        End Try
    End Sub

    Private Sub TreeViewVehicleList_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewVehicleList.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Clicking a node with children shows the sets of its first child. A leaf node shows
            ' its own. The node's Name is passed as the tid.
            If e.Node.Nodes.Count > 0 Then
                Me.OnTreeViewClick(e.Node.Nodes(0).Name)
            Else
                Me.OnTreeViewClick(e.Node.Name)
            End If
        End If
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            ' Only vehicles the manager reports as changed for the current type are sent.
            Dim vmapList As List(Of WindowsControlLibrary.ClassVehicleMoveAlertProperty) = Me.plzManager.GetChangedVmap(Me.showTypeValue)
            For Each vmap As WindowsControlLibrary.ClassVehicleMoveAlertProperty In vmapList
                Dim tid As String = vmap.Tid
                For Each myset As WindowsControlLibrary.ClassZoneAlertSet In vmap.MAP
                    ' The serial number is looked up from the tid and written into each set before
                    ' ToString serialises it for UpdateVmap. One message goes out for each set,
                    ' followed by a single RestartGStar.
                    Dim vsn As Integer = WindowsControlLibrary.ModuleOther.GetVsnByTid(tid, publicModule.vehiclelist)
                    myset.Vsn = vsn
                    ModuleSendMsgToComm.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.UpdateVmap, myset.ToString)
                Next
            Next
            ModuleSendMsgToComm.SendMsgToComm(WindowsControlLibrary.EnumCommCmd.RestartGStar, "")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonSave_Click")
        End Try
    End Sub

    Private Sub ButtonTimeAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTimeAdd.Click
        Try
            Dim timeStart As Date = Me.DateTimePickerStart.Value
            Dim timeEnd As Date = Me.DateTimePickerEnd.Value
            ' The check compares the full Date values, but only the time of day is written into
            ' the range below.
            If timeStart >= timeEnd Then
                MsgBox("时间选择不正确！开始时间必须小于结束时间", MsgBoxStyle.Critical)
                Exit Sub
            End If
            With Me.RichTextBoxAlertTime
                ' The all-day range "00:00:01-23:59:59" is removed before any specific range is
                ' added, so the two never appear together.
                .Text = .Text.Replace("00:00:01-23:59:59", "")
                Dim str As String = timeStart.ToString("HH:mm:ss") & "-" & timeEnd.ToString("HH:mm:ss")
                ' The same range is appended only once. Each entry ends with a line break, which
                ' ButtonSetOK_Click later turns into "//".
                If Me.RichTextBoxAlertTime.Text.Contains(str) = False Then
                    Me.RichTextBoxAlertTime.AppendText(str & vbNewLine)
                End If
            End With

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonTimeAdd_Click")
        End Try
    End Sub

    Private Sub ListViewVehiclePointList_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewVehiclePointList.ItemSelectionChanged
        Try
            If e.IsSelected Then
                ' The tid is the one whose sets are currently listed, not from the checked nodes.
                If Not Me.shownTidValue Is Nothing Then
                    Dim tid As String = Me.shownTidValue
                    If Not tid Is Nothing Then
                        Dim geoName As String = e.Item.SubItems(0).Text
                        ShowVMVPPropertyByName(geoName, tid, Me.MyShowType, Me, Me.plzManager)
                    End If
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ListViewVehiclePointList_ItemSelectionChanged")
        End Try
    End Sub

    Private Sub ButtonDelLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDeleteLast.Click
        Try
            Dim lineCount As Integer = Me.RichTextBoxAlertTime.Lines.Length
            If lineCount > 0 AndAlso Me.RichTextBoxAlertTime.Lines(lineCount - 1).Length = 0 Then lineCount -= 1
            ' A trailing empty line is not counted. With fewer than two lines the box is cleared.
            ' Otherwise every line except the last is kept, followed by a line break.
            If lineCount < 2 Then
                Me.RichTextBoxAlertTime.Clear()
            Else
                ' VB array bounds are inclusive, so strArr has lineCount slots. For "a","b","c",""
                ' the count becomes 3, "a" and "b" are copied and the third slot stays empty,
                ' which leaves "a" and "b" each followed by a line break.
                Dim strArr(lineCount - 1) As String
                Array.Copy(Me.RichTextBoxAlertTime.Lines, 0, strArr, 0, lineCount - 1)
                strArr(lineCount - 1) = String.Empty
                Me.RichTextBoxAlertTime.Lines = strArr
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDelLast_Click")
        End Try
    End Sub

    Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        Functions.MyResize(Me, Me.MyShowType)
    End Sub

    Private Sub CheckBoxShiGuQu_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxShiGuQu.CheckedChanged

    End Sub

    Private Sub TextBoxSearchVno_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSearchVno.TextChanged
        Try
            With Me.TreeViewVehicleList
                ' Every keystroke searches for the trimmed text. A match is selected and scrolled
                ' to the top, and no match leaves the selection as it was.
                Dim tn As TreeNode = WindowsControlLibrary.ModuleGroupTree.FindTreeNodeByKeys(.Nodes, Trim(Me.TextBoxSearchVno.Text))
                If Not tn Is Nothing Then
                    .SelectedNode = tn
                    .TopNode = tn
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TextBoxSearchVno_TextChanged")
        End Try
    End Sub

    Private Sub ButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRefresh.Click
        ' Reloads the shared manager and the vehicle tree only. The geometry list from Pts and the
        ' per-vehicle list are left as they are.
        RefreshData()
    End Sub

End Class
