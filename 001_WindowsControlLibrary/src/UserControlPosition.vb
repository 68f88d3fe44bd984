' Shows a checkbox tree of groups and vehicles, lets the user tick vehicles, search by text and
' select a single node, and reports these choices through two events. SetGroupList must be called
' before Load, because Load builds the tree from those two lists. GetPositionTree turns the ticked
' vehicle nodes into position records, matched against vehicleList. That list is raised through
' UserSelectVehicle both on OK and after every check change. Exceptions are logged through
' WriteException rather than rethrown.
Imports CommonDll.ClassMyLog
Public Class UserControlPosition
    Private checkedCount As Integer     '选中车辆数量
    Private groupListValue As New List(Of ClassGroup)
    Private vehicleList As New List(Of ClassVehicleInfo)
    ''' <summary>
    ''' 获取企业组织架构列表
    ''' </summary>
    ''' <remarks></remarks>
    Sub SetGroupList(gl As List(Of ClassGroup), vl As List(Of ClassVehicleInfo))
        ' Both lists are held by reference, so later changes the caller makes to them are visible
        ' here.
        groupListValue = gl
        vehicleList = vl
    End Sub

    '自定义选择了车辆事件: 点击确定按钮时，检查到节点被勾选时引发事件
    Public Event UserSelectVehicle(sender As Object, plist As List(Of ClassPositionTree))
    '自定义选择车辆更改事件
    Public Event UserSelectChange(sender As Object, plist As ClassPositionTree)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Private Sub FrmPosition_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' 添加任何初始化代码。
        TreeViewPosition.CheckBoxes = True
        ' If SetGroupList was never called, the tree is built from the empty lists created at the
        ' field declarations.
        ModuleGroupTree.GroupTreeNew(TreeViewPosition, Me.ParentForm, groupListValue, vehicleList)
    End Sub

    '确定按钮单击事件: 生成所选车辆记录列表
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Try
            ' GetPositionTree runs before the event is raised, so checkedCount is refreshed even
            ' when no handler is attached.
            RaiseEvent UserSelectVehicle(sender, GetPositionTree)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ButtonOk_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Starts at 0 and is only as current as the last GetPositionTree call.
    ''' </summary>
    ReadOnly Property GetCheckedCount
        Get
            Return checkedCount
        End Get
    End Property
    '全选按钮单击时改变全部节点选中属性
    Private Sub CheckBoxSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSelectAll.CheckedChanged
        ModuleGroupTree.TreeViewAfterCheck(TreeViewPosition.Nodes, CheckBoxSelectAll.CheckState)
    End Sub

    '树结构节点被勾选时自动选中所有子节点
    Private Sub TreeViewPosition_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewPosition.AfterCheck
        '节点选中状态改变时改变所有子节点选中状态
        ModuleGroupTree.TreeViewAfterCheck(e.Node)
        ' Handlers get the whole current selection, not just the node that changed.
        RaiseEvent UserSelectVehicle(sender, GetPositionTree)
    End Sub

    '生成选中的列表
    Function GetPositionTree() As List(Of ClassPositionTree)
        Dim positionTree As New List(Of ClassPositionTree)

        Try
            '记录所有已经选中的车辆内码列表
            Dim checkedNodeList As New List(Of ClassCheckedNode)
            checkedNodeList = ModuleGroupTree.GetCheckedTreeNode(TreeViewPosition, EnumCheckedNodeType.vehicle)

            For Each checkedVehicle As ClassCheckedNode In checkedNodeList  '遍历所有已勾选的节点
                Dim aPosition As New ClassPositionTree
                aPosition.Tid = checkedVehicle.NodeName
                aPosition.Vno = checkedVehicle.NodeText
                aPosition.Vsn = ModuleOther.GetVSNByVNo(aPosition.Vno, vehicleList)
                ' -1 means the node's text was not found in vehicleList, and such nodes are
                ' dropped. For example, 3 ticked nodes with 1 unmatched give a list of 2 and a
                ' checkedCount of 2.
                If aPosition.Vsn <> -1 Then
                    positionTree.Add(aPosition)
                End If
            Next
            ' If an exception is thrown earlier, checkedCount keeps its old value and the partly
            ' filled list is still returned.
            checkedCount = positionTree.Count   '设置所选车辆总数
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetPositionTree")
        End Try
        Return positionTree
    End Function

    Private Sub TextBoxSearchVno_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchVno.TextChanged
        Try
            With TreeViewPosition
                ' Runs on every keystroke with the trimmed text. Setting TopNode scrolls the match
                ' into view.
                Dim tn As TreeNode = ModuleGroupTree.FindTreeNodeByKeys(.Nodes, Trim(TextBoxSearchVno.Text))
                If tn IsNot Nothing Then
                    .SelectedNode = tn
                    .TopNode = tn
                End If
            End With
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "TextBoxSearchVno_TextChanged")
        End Try
    End Sub

    '树结构节点改变时，重新记录选择的车辆
    Private Sub TreeViewPosition_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewPosition.AfterSelect
        Try
            ' Only nodes whose Tag equals the vehicle type string raise UserSelectChange, so
            ' selecting a group node does nothing.
            If e.Node.Tag = ModuleGroupTree.GetCheckedNodeTypeStr(EnumCheckedNodeType.vehicle) Then
                Dim aPosition As New ClassPositionTree
                aPosition.Tid = e.Node.Name
                aPosition.Vno = e.Node.Text
                aPosition.Vsn = ModuleOther.GetVSNByVNo(aPosition.Vno, vehicleList)
                If aPosition.Vsn <> -1 Then
                    RaiseEvent UserSelectChange(sender, aPosition)
                End If
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "TreeViewPosition_AfterSelect")
        End Try
    End Sub
End Class
