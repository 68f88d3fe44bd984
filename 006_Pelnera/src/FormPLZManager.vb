' Manages one kind of map object (points, polylines or regions, chosen by MyShowType) and the
' per-vehicle alert settings bound to those objects. RefreshData takes the manager shared with
' FrmMain and fills the vehicle tree, and the Pts setter fills the object list. Set OK stores
' alert settings for each checked object in the manager's temporary store. Move In copies those
' stored settings onto every checked vehicle, Move Out removes bindings and sends delete messages,
' and Save sends every changed binding followed by a finished message. MyShowType is read by
' RefreshData and most handlers, so it should be set before the form loads.
Imports WindowsControlLibrary.ModuleFuctions
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Mapx
Public Class FormPLZManager
    ''' <summary>
    ''' Only a placeholder: RefreshData replaces it with FrmMain.plzManager, so the edits made here
    ''' live in the manager the main form also holds.
    ''' </summary>
    Private plzManagerValue As New ClassPLZManager
    Public Property plzManager() As ClassPLZManager
        Get
            Return plzManagerValue
        End Get
        Set(value As ClassPLZManager)
            plzManagerValue = value
        End Set
    End Property


    Private Sub FormPLZManager_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        HasBatchingInfo(e)
    End Sub

    Private Sub FormPLZManager_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub

    ''' <summary>
    ''' Runs on Load and from the Refresh button, so it can be called again at any time to re-read
    ''' the shared manager and rebuild the title and the vehicle tree.
    ''' </summary>
    Public Sub RefreshData()
        Try
            plzManager = FrmMain.plzManager
            Dim Title As String = String.Empty
            ' A show type outside these three cases leaves Title empty, and the group box then
            ' reads just "列表：".
            Select Case Me.MyShowType
                Case EnumMapxObjectType.miMapObjectsPoint
                    Title = "点"
                Case EnumMapxObjectType.miMapObjectsPolyline
                    Title = "线"
                Case EnumMapxObjectType.miMapObjectsRegion
                    Title = "区域"
            End Select
            Me.GroupBoxPointList.Text = Title & "列表："
            ' The group list and vehicle list both come from FrmMain, so the tree matches what the
            ' main form holds when this runs.
            GroupTreeNewHash(Me.TreeViewVehicleList, Me, FrmMain.GroupManager.GroupList, FrmMain.vehiclelist)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FormPLZManager_Load")
        End Try
    End Sub
#Region "点列表"
    ''' <summary>
    ''' Stays Nothing until Pts is assigned; GetPtByPtName relies on it, so selecting an object
    ''' before Pts is set finds nothing.
    ''' </summary>
    Private ptsValue As List(Of MMapPoint)
    Public Property Pts() As List(Of MMapPoint)
        Get
            Return ptsValue
        End Get
        Set(value As List(Of NetLibrary.Mapx.MMapPoint))
            Try
                ptsValue = value
                With Me.ListViewPointList
                    ' ListView.Clear removes columns as well as items, which is why the single
                    ' column is added again on every assignment.
                    .Clear()
                    Dim pt As New MMapPoint
                    .Columns.Add("名称")
                    .CheckBoxes = True
                    For Each pt0 In value
                        pt = pt0
                        ' Only the name is shown. Every other handler uses this text (SubItems(0))
                        ' as the key back to the object, through GetPtByPtName or the manager.
                        .Items.Add(pt.PtName)
                    Next
                End With
            Catch ex As Exception
                ' A Nothing list fails inside the loop and is logged here, with the list view
                ' already cleared.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "Pts")
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Linear scan that returns the first object whose PtName matches exactly, so with duplicate
    ''' names the earlier one wins. It returns Nothing when there is no match, or when ptsValue is
    ''' unset, because that failure is caught and logged.
    ''' </summary>
    Public Function GetPtByPtName(ptname As String) As MMapPoint
        Try
            For Each pt In Me.ptsValue
                If pt.PtName = ptname Then
                    Return pt
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPtByPtName")
        End Try

        Return Nothing
    End Function
#End Region
#Region "基本属性"
    Private showTypeValue As EnumMapxObjectType
    Public Property MyShowType() As EnumMapxObjectType
        Get
            Return showTypeValue
        End Get
        Set(value As EnumMapxObjectType)
            Try
                ' The value is stored before the caption is set, so an unexpected enum value still
                ' takes effect but leaves the old caption.
                showTypeValue = value
                Select Case value
                    Case EnumMapxObjectType.miMapObjectsPoint
                        Me.Text = "点管理器"
                    Case EnumMapxObjectType.miMapObjectsPolyline
                        Me.Text = "线管理器"
                    Case EnumMapxObjectType.miMapObjectsRegion
                        Me.Text = "区域管理器"
                End Select
                ' TabText mirrors the caption so the tab shows the same title as the form.
                Me.TabText = Me.Text
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "MyShowType")
            End Try
        End Set
    End Property
#End Region

    Private Sub ButtonDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDel.Click
        Try
            ' The three branches differ only in the command sent: Map_POINT, Map_LINE or Map_ZONE
            ' for the current kind of object.
            Select Case MyShowType
                Case EnumMapxObjectType.miMapObjectsPoint
                    For Each it As ListViewItem In Me.ListViewPointList.Items
                        If it.Checked Then
                            Dim PointName As String = it.SubItems(0).Text
                            ' Items with an empty name are skipped. Nothing is removed from the
                            ' list view here; only the delete request is sent.
                            If PointName.Length > 0 Then
                                FrmMain.SendMsgToComm(EnumCommCmd.Map_POINT, EnumSubCmdType.Delete, PointName)
                            End If
                        End If
                    Next

                Case EnumMapxObjectType.miMapObjectsPolyline
                    For Each it As ListViewItem In Me.ListViewPointList.Items
                        If it.Checked Then
                            Dim PointName As String = it.SubItems(0).Text
                            If PointName.Length > 0 Then
                                FrmMain.SendMsgToComm(EnumCommCmd.Map_LINE, EnumSubCmdType.Delete, PointName)
                            End If
                        End If
                    Next
                Case EnumMapxObjectType.miMapObjectsRegion
                    For Each it As ListViewItem In Me.ListViewPointList.Items
                        If it.Checked Then
                            Dim PointName As String = it.SubItems(0).Text
                            If PointName.Length > 0 Then
                                FrmMain.SendMsgToComm(EnumCommCmd.Map_ZONE, EnumSubCmdType.Delete, PointName)
                            End If
                        End If
                    Next
            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDel_Click")
        End Try
    End Sub

    Private Sub FormPLZManager_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Layout depends on the show type, so the same call is repeated when the splitter moves.
        MyResize(Me, MyShowType)
    End Sub

#Region "报警设置"

    Private Sub ListViewPointList_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewPointList.ItemChecked
        ' Set OK only makes sense with at least one checked object. The check-all box sets items
        ' one by one, so this runs once per item.
        If ListViewPointList.CheckedItems.Count > 0 Then
            ButtonSetOK.Enabled = True
        Else
            ButtonSetOK.Enabled = False
        End If
    End Sub


    Private Sub ListViewPointList_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewPointList.ItemSelectionChanged
        Try
            ' ItemSelectionChanged also fires for the item losing selection; only the newly
            ' selected item is handled.
            If e.IsSelected Then
                Dim Name As String = e.Item.SubItems(0).Text

                Dim Pt = GetPtByPtName(Name)
                If Not Pt Is Nothing Then
                    Dim X As Decimal = Pt.X
                    Dim Y As Decimal = Pt.Y
                    ' Centres the main map on the object's coordinates, which are converted to
                    ' Decimal for the call.
                    Functions.MapCenter(X, Y, FrmGisClientNew.GMapMain, True)
                Else
                    Me.StatusStripMain.Text = Name & "没有找到"
                End If

                ' Properties are shown even when the object was not found in Pts, because the
                ' lookup there goes by name through the manager.
                Functions.ShowMVPPropertyByName(Name, MyShowType, Me, Me.plzManager, "")

                Dim VehicleNoList As New List(Of Integer)
                ' Vehicles bound to this object are looked up by its LineSn. With no object found
                ' the list stays empty, so the tree is only reset below.
                If Not Pt Is Nothing Then VehicleNoList = plzManager.GetVehiclesnListByLinesn(Pt.LineSn)
                ' Clears earlier highlighting first; otherwise vehicles from a previous selection
                ' would stay light blue.
                InitTreeNodeColor(Me.TreeViewVehicleList.Nodes)
                Dim VehicleList As New List(Of ClassVehicleInfo)
                For Each vsn As Integer In VehicleNoList

                    ' Vehicle numbers with no entry in FrmMain.vehiclelist are dropped silently.
                    Dim vehicleinfo As ClassVehicleInfo = GetVehicleInfoByVsn(vsn, FrmMain.vehiclelist)
                    If Not vehicleinfo Is Nothing Then
                        VehicleList.Add(vehicleinfo)
                    End If
                Next

                Dim TreeNode As System.Windows.Forms.TreeNode
                Dim treeNodeList As New List(Of Windows.Forms.TreeNode)
                For Each vi As ClassVehicleInfo In VehicleList
                    TreeNode = Nothing
                    ' Colours the node matching the vehicle number and returns it through
                    ' TreeNode, which is reset to Nothing each pass so a miss is not mistaken for
                    ' the previous hit.
                    SetTreeNodeColorByKeys(Me.TreeViewVehicleList.Nodes, vi.VehicleNO, Color.LightBlue, TreeNode)
                    If Not TreeNode Is Nothing Then
                        treeNodeList.Add(TreeNode)
                    End If
                Next

                For Each treenode1 In treeNodeList
                    ' Expanding every ancestor makes each highlighted vehicle visible, even inside
                    ' collapsed groups.
                    Me.ExpandParentNode(treenode1)
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ListViewPointList_ItemSelectionChanged")
        End Try
    End Sub

    Sub ExpandParentNode(ByVal node As System.Windows.Forms.TreeNode)
        ' The recursion ends because TypeOf Nothing Is TreeNode is False, so the root's Parent
        ' stops it.
        If TypeOf (node) Is Windows.Forms.TreeNode Then
            node.Expand()
            ExpandParentNode(node.Parent)
        End If
    End Sub
    Private Sub TreeViewVehicleList_AfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewVehicleList.AfterCheck
        TreeViewAfterCheck(e.Node)
    End Sub

    Private Sub ButtonMoveIn_Click(sender As Object, e As System.EventArgs) Handles ButtonMoveIn.Click
        Try
            Dim checkNodes As New List(Of ClassCheckedNode)
            ' Only vehicle nodes are returned, so checked group nodes add nothing by themselves.
            checkNodes = WindowsControlLibrary.ModuleGroupTree.GetCheckedTreeNode(Me.TreeViewVehicleList, EnumCheckedNodeType.Vehicle)
            For Each it0 In checkNodes
                For Each it As System.Windows.Forms.ListViewItem In Me.ListViewPointList.CheckedItems
                    Dim PtName As String = it.SubItems(0).Text
                    ' Takes the settings stored by Set OK for this object name and current type. A
                    ' pair with no stored settings gives Nothing and is skipped.
                    Dim Map As ClassZoneAlertSet = plzManager.IsContainsMapInTmp(PtName, Me.showTypeValue)
                    If Not Map Is Nothing Then
                        ' Each checked vehicle is paired with each checked object. For example, 2
                        ' vehicles and 3 objects make up to 6 Add calls, and the right-hand list
                        ' ends up showing the last vehicle.
                        plzManager.Add(it0.NodeName, Map)
                        Me.OnTreeViewClick(it0.NodeName)
                    End If
                Next
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonMoveIn_Click")
        End Try
    End Sub

    Public Sub OnTreeViewClick(ByVal tid As String)
        Try
            ' Items are cleared first so that an unknown tid leaves an empty list; the full Clear
            ' below, which also drops the columns, runs only when a binding set exists.
            Me.ListViewVehiclePointList.Items.Clear()
            Dim vehicleMap As WindowsControlLibrary.ClassVehicleMoveAlertProperty = plzManager.GetVMAPByTid(tid)
            If Not vehicleMap Is Nothing Then
                With Me.ListViewVehiclePointList
                    .Clear()
                    .Columns.Add("名称", 400)
                    .CheckBoxes = True
                    For Each Map In vehicleMap.MAP
                        ' A vehicle may hold bindings of every kind; only those matching the
                        ' form's show type are listed.
                        If Map.Type = showTypeValue Then
                            .Items.Add(Map.Name)
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OnTreeViewClick")
        End Try
    End Sub


    Private Sub ButtonSetOK_Click(sender As Object, e As System.EventArgs) Handles ButtonSetOK.Click
        Try
            For Each it As System.Windows.Forms.ListViewItem In Me.ListViewPointList.CheckedItems   '点列表
                Dim Name As String = it.SubItems(0).Text
                ' Defaults used when a box is empty or not a whole number: 20 for distance and 0
                ' for overspeed. An empty distance box makes Convert.ToInt32 throw, which also
                ' gives 20.
                Dim TempAlertDistance As Integer = 20
                Dim TempOverSpeed As Integer = 0
                Dim TempAlertTime As String
                Dim TempStr As String = String.Empty
                Try
                    TempStr = Trim(Me.TextBoxAlertDistance.Text)
                    TempAlertDistance = Convert.ToInt32(TempStr)
                Catch ex As Exception
                    TempAlertDistance = 20
                End Try

                TempAlertTime = Me.RichTextBoxAlertTime.Text


                Try
                    TempStr = Trim(Me.TextBoxOverspeed.Text)
                    If TempStr.Length <> 0 Then
                        TempOverSpeed = Convert.ToInt32(TempStr)
                    End If
                Catch ex As Exception
                    TempOverSpeed = 0
                End Try

                ' Each line feed becomes "//" so all time ranges travel as one string, e.g.
                ' "08:00:00-12:00:00" and "13:00:00-18:00:00" on two lines become
                ' "08:00:00-12:00:00//13:00:00-18:00:00".
                TempAlertTime = TempAlertTime.Replace(vbLf, "//")
                Dim ZoneAlertSet As New ClassZoneAlertSet
                With ZoneAlertSet
                    .AlertTimeStr = TempAlertTime
                    .Distance = TempAlertDistance
                    .Name = Name
                    .Type = showTypeValue
                    .OverSpeed = TempOverSpeed
                    ' Stay time and time-out values are stored as the raw text box text, unparsed
                    ' and unchecked.
                    .ZoneStayTime = TextBoxRunTime.Text
                    .ZoneTimeOutAlert = TextBoxStayTimeOut.Text
                    .ZoneIn = Me.CheckBoxZoneIn.Checked
                    .ZoneOut = Me.CheckBoxZoneOut.Checked
                    .IsZoneSort = Me.CheckBoxZoneSort.Checked
                    .IsShiGUQU = Me.CheckBoxShiGuQu.Checked
                    .IsBusStation = Me.CheckBoxIsBusStation.Checked
                    ZoneAlertSet.AlertToPhone = Me.CheckBoxAlertToPhone.Checked
                End With
                Me.StatusStripMain.Text = String.Format("{0}设置", Name)
                ' Goes into the temporary store only; vehicles receive these settings later,
                ' through Move In.
                plzManager.UpdateMapInTmp(ZoneAlertSet)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonSetOK_Click")
        End Try
    End Sub


#End Region

    Private Sub CheckBoxCheckAllPoint_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBoxCheckAllPoint.CheckedChanged
        Try
            Dim CheckedValue As Boolean = Me.CheckBoxCheckAllPoint.Checked
            For Each Item As ListViewItem In Me.ListViewPointList.Items
                ' Each assignment raises ItemChecked, which keeps the Set OK button state in step.
                Item.Checked = CheckedValue
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckBoxCheckAllPoint_CheckedChanged")

        End Try
    End Sub

    Private Sub CheckBoxCheckAllVehicle_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBoxCheckAllVehicle.CheckedChanged
        Try
            Dim CheckedValue As Boolean = Me.CheckBoxCheckAllVehicle.Checked
            ' Only root nodes and their direct children are set here; deeper levels change only if
            ' the AfterCheck handler passes the state on.
            For Each Node As TreeNode In Me.TreeViewVehicleList.Nodes
                Node.Checked = CheckedValue
                For Each subNode As TreeNode In Node.Nodes
                    subNode.Checked = CheckedValue
                Next
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckBoxCheckAllVehicle_CheckedChanged")
        End Try
    End Sub

    Private Sub ButtonMoveOut_Click(sender As Object, e As System.EventArgs) Handles ButtonMoveOut.Click
        Try
            Dim checkNodes As New List(Of ClassCheckedNode)
            checkNodes = WindowsControlLibrary.ModuleGroupTree.GetCheckedTreeNode(Me.TreeViewVehicleList, EnumCheckedNodeType.Vehicle)
            For Each it0 In checkNodes
                For Each it As System.Windows.Forms.ListViewItem In Me.ListViewVehiclePointList.CheckedItems
                    Dim VehicleNO As String = it0.NodeName
                    Dim PtName As String = it.Text
                    Dim Map As ClassZoneAlertSet = plzManager.GetMap(VehicleNO, Me.showTypeValue, PtName)
                    If Not Map Is Nothing Then

                        ' Vehicles missing from FrmMain.vehiclelist keep their binding, because
                        ' both the delete message and the removal need the vehicle's Vsn.
                        If FrmMain.vehiclelist.ContainsKey(VehicleNO) Then
                            Dim vehicleinfo As WindowsControlLibrary.ClassVehicleInfo = CType(FrmMain.vehiclelist(VehicleNO), WindowsControlLibrary.ClassVehicleInfo)
                            Dim Str As String
                            Dim tempType As EnumMapxObjectType = Map.Type
                            Dim tempname As String = Map.Name
                            ' The message is "vsn,type,name". The enum is joined with &, which
                            ' writes its numeric value, not its name.
                            Str = vehicleinfo.Vsn & "," & tempType & "," & tempname
                            SendMsgToComm(EnumCommCmd.View_Alert_Del, Str)
                            plzManager.RemoveMap(VehicleNO, Me.showTypeValue, PtName)
                            Me.OnTreeViewClick(VehicleNO)
                        End If
                    End If
                Next
            Next

            ' Sent once after the loops, even when nothing was removed.
            SendMsgToComm(EnumCommCmd.View_Alert_Finished, "")

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonMoveOut_Click")
        End Try
    End Sub

    Private Sub TreeViewVehicleList_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewVehicleList.NodeMouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A group node shows the bindings of its first child; a leaf node is used directly.
            ' Node names serve as the tid.
            If e.Node.Nodes.Count > 0 Then
                Me.OnTreeViewClick(e.Node.Nodes(0).Name)
            Else
                Me.OnTreeViewClick(e.Node.Name)
            End If
        End If
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As System.EventArgs) Handles ButtonSave.Click
        Try

            ' Only vehicles the manager reports as changed for this show type are sent.
            Dim vehicleMapList As List(Of ClassVehicleMoveAlertProperty) = plzManager.GetChangedVmap(Me.showTypeValue)
            For Each vehicleMap As WindowsControlLibrary.ClassVehicleMoveAlertProperty In vehicleMapList
                Dim tid As String = vehicleMap.Tid
                For Each zoneAP As WindowsControlLibrary.ClassZoneAlertSet In vehicleMap.MAP
                    ' Vsn is looked up from the tid just before sending, so each message carries
                    ' the vehicle's current number from FrmMain.vehiclelist.
                    zoneAP.Vsn = WindowsControlLibrary.ModuleOther.GetVsnByTid(tid, FrmMain.vehiclelist)
                    SendMsgToComm(EnumCommCmd.View_Alert_set, zoneAP.ToString)
                Next
            Next

            ' One finished message closes the batch after every set message.
            SendMsgToComm(EnumCommCmd.View_Alert_Finished, "")

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonSave_Click")
        End Try
    End Sub

    Private Sub ButtonTimeAdd_Click(sender As Object, e As System.EventArgs) Handles ButtonTimeAdd.Click
        Try
            Dim DateStart As Date = Me.DateTimePickerStart.Value
            Dim DateEnd As Date = Me.DateTimePickerEnd.Value
            ' The check compares the full Date values, but only the time of day is written below.
            If DateStart >= DateEnd Then
                MsgBox("时间选择不正确！开始时间必须小于结束时间", MsgBoxStyle.Critical)
                Exit Sub
            End If
            With RichTextBoxAlertTime
                ' Removes the all-day range so that the first specific range replaces it rather
                ' than sitting beside it.
                .Text = .Text.Replace("00:00:01-23:59:59", "")
                Dim s As String = DateStart.ToString("HH:mm:ss") & "-" & DateEnd.ToString("HH:mm:ss")
                ' An identical range is not added twice. For example, 08:30:00 to 12:00:00 adds
                ' "08:30:00-12:00:00" once, followed by a line break.
                If Not RichTextBoxAlertTime.Text.Contains(s) Then
                    RichTextBoxAlertTime.AppendText(s & vbCrLf)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonTimeAdd_Click")
        End Try
    End Sub

    Private Sub ListViewVehiclePointList_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListViewVehiclePointList.ItemSelectionChanged
        Try
            If e.IsSelected Then
                If Me.TreeViewVehicleList.SelectedNode Is Nothing Then
                    Exit Sub
                End If

                Dim vno As String = Me.TreeViewVehicleList.SelectedNode.Name
                ' Same rule as the tree click: a group node stands for its first child vehicle.
                If Me.TreeViewVehicleList.SelectedNode.Nodes.Count > 0 Then
                    vno = Me.TreeViewVehicleList.SelectedNode.Nodes(0).Name
                End If
                If vno Is Nothing Then
                    Exit Sub
                End If
                Dim Name As String = e.Item.SubItems(0).Text
                ' Shows the binding held by this vehicle for the selected object name, not the
                ' object's stored settings.
                Functions.ShowVMVPPropertyByName(Name, vno, Me.showTypeValue, Me, plzManager)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ListViewVehiclePointList_ItemSelectionChanged")
        End Try
    End Sub

    Private Sub ButtonDelLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeleteLast.Click
        Try
            Dim linesCount As Integer = Me.RichTextBoxAlertTime.Lines.Length
            ' A trailing line break yields one empty last entry, which is not counted. For
            ' example, lines {"A","B",""} count as 2.
            If linesCount > 0 AndAlso Me.RichTextBoxAlertTime.Lines(linesCount - 1).Length = 0 Then
                linesCount -= 1
            End If
            ' With one real range or none, the whole box is cleared rather than rebuilt.
            If linesCount < 2 Then
                Me.RichTextBoxAlertTime.Clear()
                Exit Sub
            End If
            ' A VB array bound is the upper index, so this holds linesCount entries. For
            ' example, 3 lines keep the first 2 plus an empty last entry, so the text still ends
            ' in a line break.
            Dim tempLines(linesCount - 1) As String
            Array.Copy(Me.RichTextBoxAlertTime.Lines, 0, tempLines, 0, linesCount - 1)
            tempLines(linesCount - 1) = String.Empty
            RichTextBoxAlertTime.Lines = tempLines
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDelLast_Click")
        End Try
    End Sub

    Private Sub SplitContainer2_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        MyResize(Me, Me.MyShowType)
    End Sub

    Private Sub CheckBoxShiGuQu_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBoxShiGuQu.CheckedChanged

    End Sub

    ''' <summary>
    ''' txt查询车牌
    ''' </summary>
    Private Sub TextBoxSearchVno_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxSearchVno.TextChanged
        Try
            With TreeViewVehicleList
                ' Trimmed text is matched against the tree's node keys; with no match the current
                ' selection stays as it is.
                Dim tn As System.Windows.Forms.TreeNode = WindowsControlLibrary.ModuleGroupTree.FindTreeNodeByKeys(.Nodes, Trim(TextBoxSearchVno.Text))
                If Not tn Is Nothing Then
                    .SelectedNode = tn
                    ' Setting TopNode scrolls the match to the top of the visible tree.
                    .TopNode = tn
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TextBoxSearchVno_TextChanged")
        End Try
    End Sub

    Private Sub ButtonRefresh_Click(sender As Object, e As System.EventArgs) Handles ButtonRefresh.Click
        RefreshData()
    End Sub

End Class
