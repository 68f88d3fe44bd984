' Builds and maintains a WinForms TreeView of vehicle groups and their vehicles. Group nodes are
' tagged "group", carry the group ID as Name, and show "name(online/total)"; vehicle nodes are
' tagged "vehicle", carry the terminal ID as Name, and hold their details in the tooltip.
' GroupTreeNew and GroupTreeNewHash move the build onto the tree's UI thread, then rebuild it from
' a flat group list linked by belongto (-1 for top level), recursing and summing vehicle totals.
' UpdateGroupTreeCountAndColor later marks a vehicle LightBlue when online and adjusts the online
' count in every ancestor label by parsing that suffix. The other helpers search, color, check and
' collect nodes, and most errors are logged through ClassMyLog and then swallowed.
Imports System.Windows.Forms
Imports CommonDll
Public Module ModuleGroupTree

    ''' <summary>
    ''' Copies node's checked state onto every descendant, depth first; node itself is not changed.
    ''' </summary>
    Public Sub TreeViewAfterCheck(ByVal node As TreeNode)
        Try
            For Each tn As TreeNode In node.Nodes
                tn.Checked = node.Checked
                If tn.Nodes.Count > 0 Then
                    TreeViewAfterCheck(tn)
                End If
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TreeViewAfterCheck")
        End Try
    End Sub
    ''' <summary>
    ''' Same as GroupTreeNew but takes the vehicles in a Hashtable; only its values are used, in the
    ''' table's enumeration order, and a missing table passes Nothing, so no vehicle nodes are
    ''' built.
    ''' </summary>
    Public Sub GroupTreeNewHash(tv As TreeView, ByRef form As Form, gInfo As List(Of ClassGroup), Optional vl As Hashtable = Nothing)
        Try
            Dim vll = ConvertHashtableToList(vl)
            GroupTreeNewInovke(New Object() {tv, form, gInfo, vll})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GroupTreeNew")
        End Try
    End Sub
    ''' <summary>
    ''' Each Hashtable entry enumerates as a DictionaryEntry whose Value is converted to
    ''' ClassVehicleInfo, so a value of another type throws here; this function has no handler, so
    ''' that exception reaches the caller's Try.
    ''' </summary>
    Public Function ConvertHashtableToList(g As Hashtable) As List(Of WindowsControlLibrary.ClassVehicleInfo)
        If g Is Nothing Then Return Nothing
        Dim vil As New List(Of WindowsControlLibrary.ClassVehicleInfo)
        For Each v In g
            If Not v Is Nothing Then
                Dim err = v
                Dim t = CType(err, DictionaryEntry)
                Dim vi As WindowsControlLibrary.ClassVehicleInfo = t.Value
                vil.Add(vi)
            End If
        Next
        Return vil
    End Function
    ''' <summary>
    ''' Packs the arguments into one Object array in the fixed order tree, form, groups, vehicles;
    ''' CreateGroupInTreeInvoke reads them back by index 0, 2 and 3.
    ''' </summary>
    Public Sub GroupTreeNew(tv As TreeView, ByRef form As Form, gInfo As List(Of ClassGroup), Optional vl As List(Of ClassVehicleInfo) = Nothing)
        Try
            GroupTreeNewInovke(New Object() {tv, form, gInfo, vl})
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GroupTreeNew")
        End Try
    End Sub
    Private Delegate Sub DelegateObject(o As Object)
    Private Sub GroupTreeNewInovke(o As Object)
        Dim myControl As TreeView = DirectCast(o(0), TreeView)
        ' When called from a worker thread, the build is queued on the tree's UI thread with
        ' BeginInvoke and this returns at once, so the tree is not yet rebuilt when GroupTreeNew
        ' returns.
        If myControl.InvokeRequired Then
            ' The array is wrapped in another array so it arrives as the single o argument instead
            ' of being spread over the delegate's parameters.
            myControl.BeginInvoke(New DelegateObject(AddressOf CreateGroupInTreeInvoke), New Object() {o})
        Else
            CreateGroupInTreeInvoke(o)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from scratch under one root: clears it, adds a root whose Name is "-1",
    ''' fills in groups and vehicles, sorts, then writes the grand total into the root label.
    ''' BeginUpdate and EndUpdate hold off redrawing until the whole rebuild is done.
    ''' </summary>
    Public Sub CreateGroupInTreeInvoke(o As Object)
        Dim tv As TreeView = DirectCast(o(0), TreeView)
        tv.BeginUpdate()
        Dim gInfo As List(Of ClassGroup) = DirectCast(o(2), List(Of ClassGroup))
        Dim vl As List(Of ClassVehicleInfo) = DirectCast(o(3), List(Of ClassVehicleInfo))
        tv.Nodes.Clear()
        Dim tnRoot As New TreeNode
        tnRoot.Name = -1
        tnRoot.Text = "所有分组"
        tnRoot.Tag = "group"
        tnRoot.ToolTipText = "所有分组"
        tv.Nodes.Add(tnRoot)
        Dim tlen As Integer = 0
        ' The full group list is passed twice: as the level-0 candidates, which CreateGroupInTree
        ' narrows to belongto = -1, and as the source in which child groups are looked up.
        CreateGroupInTree(tv.Nodes(0), gInfo, gInfo, tlen, vl)
        ' TreeView.Sort orders the sibling nodes at every level by their text.
        tv.Sort()
        ' Online counts start at 0; UpdateGroupTreeCountAndColor later raises them through this
        ' "(online/total)" suffix.
        tnRoot.Text = "所有分组(0/" & tlen & ")"
        tv.EndUpdate()
    End Sub
    ''' <summary>
    ''' Adds one child node per group under tn, fills it with its vehicles, recurses for its
    ''' sub-groups from oriGinfo, and returns through tCount the number of vehicle nodes added in
    ''' the whole subtree. Example: group A holding 2 vehicles with sub-group B holding 3 gives
    ''' "B(0/3)", "A(0/5)", and tCount 5 for the caller.
    ''' </summary>
    Public Sub CreateGroupInTree(tn As TreeNode, gInfo As List(Of ClassGroup), oriGinfo As List(Of ClassGroup), ByRef tCount As Integer, Optional vl As List(Of ClassVehicleInfo) = Nothing)
        Try

            Dim g As List(Of ClassGroup) = gInfo
            ' Only at the root level is the list narrowed to top-level groups; deeper calls
            ' already receive just the children of their parent.
            If tn.Level = 0 Then
                g = GetGroupListByBelongsTo(gInfo, -1)
            End If
            Dim nodeTotalCount As Integer = 0
            For Each v In g
                Dim tmpCount As Integer = 0
                ' Matching uses ToolTipText rather than Text because Text later gains the count
                ' suffix; a group already present is skipped and adds 0 to the total.
                If Not IsNodesContainsKey(tn, v.GroupName, v.groupID) Then '如果未包含该分组则添加
                    Dim tmpNode As New TreeNode
                    tmpNode.Name = v.groupID
                    tmpNode.Text = v.GroupName
                    tmpNode.Tag = "group"
                    tmpNode.ToolTipText = v.GroupName
                    Dim Index = tn.Nodes.Add(tmpNode) '将新的节点加入到树中
                    If vl IsNot Nothing Then
                        Dim vehiclecount = 0
                        ' This must run while the new node's Text is still the bare group name,
                        ' since CreateVehicleInTree matches vehicles on tn.Text; the suffix is
                        ' added only afterwards.
                        CreateVehicleInTree(tn.Nodes(Index), vl, vehiclecount)
                        tmpCount += vehiclecount
                    End If
                    Dim gid = v.groupID
                    Dim il = GetGroupListByBelongsTo(oriGinfo, gid)
                    If il.Count > 0 Then
                        Dim groupCount = 0
                        CreateGroupInTree(tn.Nodes(Index), il, oriGinfo, groupCount, vl)
                        tmpCount += groupCount
                    End If
                    tmpNode.Text = v.GroupName & "(0/" & tmpCount & ")"
                End If
                nodeTotalCount += tmpCount
            Next
            ' If an exception is caught first, tCount keeps the caller's value, which is 0 in
            ' every call made in this module.
            tCount = nodeTotalCount
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateGroupInTree")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the number between the last "(" and the last "/" and moves it by one, never below 0.
    ''' For example, "车队(3/10)" going online returns "车队(4/10)". The suffix is found from the end,
    ''' so a "(" or "/" inside the group name does not affect it.
    ''' </summary>
    Private Function BatchOnlineVehicleCountForVehicleTree(tt As String, isOnline As EnumIsVehicleOnline) As String
        ' LastIndexOf is 0-based and Mid is 1-based, so Index1 is the 1-based position of "(" and
        ' the count starts at Index1 + 1, Index2 - Index1 characters long. For "车队(3/10)": Index1
        ' = 3, Index2 = 4, so Mid(tt, 4, 1) = "3".
        Dim Index1 = tt.LastIndexOf("(") + 1
        Dim Index2 = tt.LastIndexOf("/")
        ' A label with no number at this spot makes CInt throw; the caller's handler logs it and
        ' the climb stops there.
        Dim oldr = CInt(Mid(tt, Index1 + 1, Index2 - Index1))
        If isOnline = EnumIsVehicleOnline.离线 Then
            If oldr > 0 Then
                oldr = oldr - 1
            End If
        Else
            oldr = oldr + 1
        End If
        ' Keeps everything up to and including "(" and everything from "/" on; for the example,
        ' "车队(" & 4 & "/10)".
        Return Mid(tt, 1, Index1) & oldr & Mid(tt, Index2 + 1, tt.Length - Index2)
    End Function
    '更新组树，更新车辆在线数量，及标颜色
    Public Sub UpdateGroupTreeCountAndColor(tn As TreeNode, terminalID As String, isOnline As EnumIsVehicleOnline)
        Try
            If tn Is Nothing Then Return
            ' The vehicle's own group label and every group label above it, up to the root,
            ' change their online count.
            Select Case tn.Tag
                ' Only group nodes are searched; vehicle nodes reached by the loop below fall into
                ' the empty "vehicle" case.
                Case "group"
                    ' The terminal is looked up by key among tn's direct children only, matching a
                    ' vehicle node's Name, which is its terminal ID.
                    If tn.Nodes.ContainsKey(terminalID) Then
                        '如果包含车辆则变颜色，统计加1
                        Dim tmpNode = tn.Nodes(tn.Nodes.IndexOfKey(terminalID))
                        ' LightBlue marks a vehicle as online, and the count moves only when that
                        ' state flips, so a repeated online or offline report changes nothing. Any
                        ' other color, such as Transparent after InitTreeNodeColor, counts as
                        ' offline.
                        If tmpNode.BackColor = Color.LightBlue Then
                            '颜色变白减
                            If isOnline = EnumIsVehicleOnline.离线 Then
                                tmpNode.BackColor = Color.WhiteSmoke
                                ' Each group from tn up to the root has its online count moved.
                                Dim pn As TreeNode = tn
                                Do While pn IsNot Nothing
                                    pn.Text = BatchOnlineVehicleCountForVehicleTree(pn.Text, isOnline)
                                    pn = pn.Parent
                                Loop
                            End If
                        Else
                            '颜色变蓝 加
                            If isOnline = EnumIsVehicleOnline.在线 Then
                                tmpNode.BackColor = Color.LightBlue
                                Dim pn As TreeNode = tn
                                Do While pn IsNot Nothing
                                    pn.Text = BatchOnlineVehicleCountForVehicleTree(pn.Text, isOnline)
                                    pn = pn.Parent
                                Loop
                            End If
                        End If
                    Else
                        '遍历子节点
                        For Each tnn As TreeNode In tn.Nodes
                            ' The search does not stop at the first hit: each group that directly
                            ' holds the terminal is updated, and each one climbs to the root
                            ' separately.
                            UpdateGroupTreeCountAndColor(tnn, terminalID, isOnline)
                        Next
                    End If
                Case "vehicle"
                Case Else
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UpdateGroupTreeCountAndColor")
        End Try
    End Sub
    ''' <summary>
    ''' Colors the node whose key (Name) equals likeName at the first level where one exists,
    ''' without descending further in that branch; otherwise it recurses only into group children.
    ''' findNode is set on each match, so after matches in several branches it holds the last one,
    ''' and with no match it is left unchanged.
    ''' </summary>
    Public Sub SetTreeNodeColorByKeys(ByVal ns As TreeNodeCollection, ByVal likeName As String, color As Color, ByRef findNode As TreeNode)
        Try
            If ns.ContainsKey(likeName) Then '如果包含车辆则变颜色
                Dim tnn = ns(ns.IndexOfKey(likeName))
                tnn.BackColor = color
                findNode = tnn
            Else
                '遍历子节点
                For Each tmnn As TreeNode In ns
                    Select Case tmnn.Tag
                        Case "group"
                            SetTreeNodeColorByKeys(tmnn.Nodes, likeName, color, findNode)
                        Case "vehicle"
                        Case Else
                    End Select
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetTreeNodeColorByKeys")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the groups whose belongto equals belongTo, in list order, so -1 selects the
    ''' top-level groups. If the scan throws, the error is logged and Nothing is returned.
    ''' </summary>
    Public Function GetGroupListByBelongsTo(vl As List(Of ClassGroup), belongTo As Integer) As List(Of ClassGroup)
        Try
            Dim vll As New List(Of ClassGroup)
            For Each v In vl
                If v.belongto = belongTo Then
                    vll.Add(v)
                End If
            Next
            Return vll
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetGroupListByBelongsToFromVehiclelist")
        End Try
        Return Nothing
    End Function
    Public Function IsNodesContainsKey(tn As TreeNode, name As String, gid As Integer) As Boolean
        Try
            For Each tmpNode As TreeNode In tn.Nodes
                ' Both tests always run, because And does not short-circuit. Name is a string
                ' compared with the Integer gid, so it is converted to a number; a child whose
                ' Name is not numeric, such as a vehicle, makes this throw, and the handler then
                ' returns False.
                If tmpNode.ToolTipText = name And tmpNode.Name = gid Then
                    Return True
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsNodesContainsKey")
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Adds a vehicle node under tn for each vehicle whose group name and ID match tn's Text and
    ''' Name, and returns through vehicleCount the number of new nodes. A terminal ID already under
    ''' tn is replaced in place and not counted again.
    ''' </summary>
    Public Sub CreateVehicleInTree(tn As TreeNode, vl As List(Of ClassVehicleInfo), ByRef vehicleCount As Integer)
        Dim current = tn
        Try
            ' tn.Name is converted to Integer for the gid parameter, so tn must be a group node
            ' with a numeric Name.
            Dim vehicleInfoList = GetVehicleInfoListByGroupNameFromVehiclelistEquel(vl, tn.Text, tn.Name)
            Dim count As Integer = 0
            For Each vehicleInfo As ClassVehicleInfo In vehicleInfoList
                Dim vNode As New TreeNode
                vNode.Name = vehicleInfo.TerminalID
                vNode.Text = vehicleInfo.VehicleNO
                vNode.Tag = "vehicle"
                Dim typestr As String
                Try
                    typestr = [Enum].GetName(GetType(EnumGBVehicleType), vehicleInfo.VehicleType)
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateVehicleInTree1")
                    ' If GetName throws, the type's numeric value is written instead; Enum.Parse
                    ' in GetNodeTypeFromToolTipText also accepts that numeric form.
                    typestr = CInt(vehicleInfo.VehicleType)
                End Try
                ' The type line uses an ASCII ":" while most other lines use the full-width "：";
                ' GetNodeTypeFromToolTipText finds the "车辆类型" line and splits it on ":" to read
                ' the type back.
                vNode.ToolTipText = "终端号：" & vehicleInfo.TerminalID & vbCrLf & _
                                    "SIM卡号：" & vehicleInfo.SimNo & vbCrLf & _
                                    "车主：" & vehicleInfo.Owner & vbCrLf & _
                                    "车主地址：" & vehicleInfo.OwnerAddress & vbCrLf & _
                                    "车主电话：" & vehicleInfo.OwnerMobileTelephone & vbCrLf & _
                                    "车辆类型:" & typestr & vbCrLf & _
                                    "到期:" & vehicleInfo.endSerVerTime.ToString("yyyy年MM月dd日")
                If vehicleInfo.groupName = tn.Text Then
                    If Not current.Nodes.ContainsKey(vNode.Name) Then
                        current.Nodes.Add(vNode)
                        count += 1
                    Else
                        ' The indexer replaces the node at that position, so the vehicle's details
                        ' are refreshed while its place in the collection stays the same.
                        current.Nodes(current.Nodes.IndexOfKey(vNode.Name)) = vNode
                    End If
                End If
            Next

            ' Set only when the loop completes; after a caught exception the caller's value stays.
            vehicleCount = count

            current = Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateVehicleInTree")
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first, pre-order search for the first node whose Text contains likeName as a
    ''' substring. A group's Text includes its "(online/total)" suffix, so that part can match too.
    ''' Returns Nothing when no node matches.
    ''' </summary>
    Public Function FindTreeNodeByKeys(ByVal ns As TreeNodeCollection, ByVal likeName As String) As TreeNode
        Try
            For Each tnn As TreeNode In ns
                If tnn.Text.Contains(likeName) Then
                    Return tnn
                End If
                If tnn.Nodes.Count > 0 Then
                    Dim ret = FindTreeNodeByKeys(tnn.Nodes, likeName)
                    If ret IsNot Nothing Then
                        Return ret
                    End If
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindTreeNodeByKeys")
        End Try

    End Function
    ''' <summary>
    ''' Reads the vehicle type back from the tooltip written by CreateVehicleInTree. When no type
    ''' line is found, or its value does not parse as an EnumGBVehicleType name or number, 轿车 is
    ''' returned.
    ''' </summary>
    Public Function GetNodeTypeFromToolTipText(t As ClassCheckedNode) As EnumGBVehicleType
        Try
            Dim sl = t.ToolTipText.Split(vbCrLf)

            For Each st In sl
                If st.Contains("车辆类型") Then
                    ' tl(1) is the text after the first ":", the type exactly as
                    ' CreateVehicleInTree wrote it.
                    Dim tl = st.Split(":")
                    Try
                        '正确
                        Return [Enum].Parse(GetType(EnumGBVehicleType), tl(1))
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNodeTypeFromToolTipText")
                    End Try
                    Return EnumGBVehicleType.轿车
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNodeTypeFromToolTipText")
        End Try
        Return EnumGBVehicleType.轿车
    End Function
    ''' <summary>
    ''' Same as the overload above, but reads the node's own tooltip and only for a node tagged
    ''' "vehicle"; any other node gives 轿车.
    ''' </summary>
    Public Function GetNodeTypeFromToolTipText(t As TreeNode) As EnumGBVehicleType
        Try
            If t.Tag = "vehicle" Then
                Dim sl = t.ToolTipText.Split(vbCrLf)
                For Each st In sl
                    If st.Contains("车辆类型") Then
                        Dim tl = st.Split(":")
                        Try
                            '正确
                            Return [Enum].Parse(GetType(EnumGBVehicleType), tl(1))
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNodeTypeFromToolTipText")
                        End Try
                        Return EnumGBVehicleType.轿车
                    End If
                Next
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetNodeTypeFromToolTipText")
        End Try
        Return EnumGBVehicleType.轿车
    End Function
    ''' <summary>
    ''' Resets every node at every depth to Transparent. The count suffixes are left as they are,
    ''' and afterwards every vehicle looks offline to UpdateGroupTreeCountAndColor.
    ''' </summary>
    Public Sub InitTreeNodeColor(ByVal ns As TreeNodeCollection)
        Try
            For Each tnn As TreeNode In ns
                If tnn.Nodes.Count > 0 Then

                    InitTreeNodeColor(tnn.Nodes)
                    tnn.BackColor = Color.Transparent
                Else
                    tnn.BackColor = Color.Transparent
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitTreeNodeColor")
        End Try
    End Sub
    ''' <summary>
    ''' Collects in pre-order every checked node whose Tag equals the name of checkedNodeType,
    ''' copying its Name, Text and ToolTipText into a ClassCheckedNode. The top level is scanned
    ''' here and deeper levels by GetSubCheckedTreeNode; if an exception is caught, the nodes
    ''' gathered so far are still returned.
    ''' </summary>
    Public Function GetCheckedTreeNode(tv As TreeView, checkedNodeType As EnumCheckedNodeType) As List(Of ClassCheckedNode)
        Dim ll As New List(Of ClassCheckedNode)
        Try
            For Each tn As TreeNode In tv.Nodes
                ' The enum member's name is the tag string being compared, so nodes are selected
                ' only when it equals a tag written in this module, "group" or "vehicle".
                If tn.Tag = GetCheckedNodeTypeStr(checkedNodeType) And tn.Checked = True Then
                    Dim c As New ClassCheckedNode
                    c.NodeName = tn.Name
                    c.NodeText = tn.Text
                    c.ToolTipText = tn.ToolTipText
                    ll.Add(c)
                End If
                If tn.Nodes.Count > 0 Then
                    GetSubCheckedTreeNode(tn.Nodes, checkedNodeType, ll)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCheckedTreeNode")
        End Try
        Return ll
    End Function
    Public Function GetCheckedNodeTypeStr(type As EnumCheckedNodeType) As String
        Return [Enum].GetName(GetType(EnumCheckedNodeType), type)
    End Function
    ''' <summary>
    ''' Appends matches to checkedNodes in place, recursing through every level below nodes.
    ''' </summary>
    Public Sub GetSubCheckedTreeNode(nodes As TreeNodeCollection, checkedNodeType As EnumCheckedNodeType, ByRef checkedNodes As List(Of ClassCheckedNode))
        Try
            For Each tn As TreeNode In nodes
                If tn.Tag = GetCheckedNodeTypeStr(checkedNodeType) And tn.Checked = True Then
                    Dim c As New ClassCheckedNode
                    c.NodeName = tn.Name
                    c.NodeText = tn.Text
                    c.ToolTipText = tn.ToolTipText
                    checkedNodes.Add(c)
                End If
                If tn.Nodes.Count > 0 Then
                    GetSubCheckedTreeNode(tn.Nodes, checkedNodeType, checkedNodes)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSubCheckedTreeNode")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the single-node overload, this sets the given nodes themselves as well as all their
    ''' descendants.
    ''' </summary>
    Public Sub TreeViewAfterCheck(ByVal nodes As TreeNodeCollection, ByVal checked As Boolean)
        Try
            For Each tn As TreeNode In nodes
                tn.Checked = checked
                If tn.Nodes.Count > 0 Then
                    TreeViewAfterCheck(tn.Nodes, checked)
                End If
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TreeViewAfterCheck")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the vehicles that match both the group name and the group ID, so groups with the same
    ''' name but different IDs stay apart. Any exception is swallowed without logging, and Nothing
    ''' is returned.
    ''' </summary>
    Public Function GetVehicleInfoListByGroupNameFromVehiclelistEquel(vl As List(Of ClassVehicleInfo), groupName As String, gid As Integer) As List(Of ClassVehicleInfo)
        Try
            Dim vll As New List(Of ClassVehicleInfo)
            For Each v In vl
                If v.groupName = groupName And v.GroupID = gid Then
                    vll.Add(v)
                End If
            Next
            Return vll
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

End Module
