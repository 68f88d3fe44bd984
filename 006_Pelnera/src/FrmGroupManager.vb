' Edits a tree of groups and sends each add, update or delete to another part of the program
' instead of changing the list here. The tree is filled once, from FrmMain.GroupManager.GroupList,
' when the form is built. Clicking a node binds that group to ClassGroupBindingSource, and the
' bound group is what every button acts on. Each action sends a command from GetGroupCmdStr plus
' group.ToString through FrmMain.SendMsgToComm. Adding takes two clicks, with the button caption
' holding the mode.
Imports WindowsControlLibrary

Public Class FrmGroupManager
#Region "构造函数"
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        Try
            ' The tree is built in the constructor, not in Load. A failure is logged, and the form
            ' still opens with an empty or partial tree.
            GroupTreeNew(Me.TreeViewGroupList, Me, FrmMain.GroupManager.GroupList, Nothing)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FrmGroupManager_Load")
        End Try
    End Sub
#End Region

#Region "加载"
    Private Sub FrmGroupManager_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
#End Region

#Region "添加分组"
    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        Try
            Dim text As String = Me.ButtonAdd.Text
            ' The caption is the only mode state. "添加" means idle and "确定" means an unsaved new
            ' group is bound. Any other caption makes the click do nothing.
            If text = "添加" Then
                Dim group As New WindowsControlLibrary.ClassGroup
                If Me.TreeViewGroupList.SelectedNode IsNot Nothing Then
                    ' A selected node named -2 is renamed to -1 before its name becomes the parent
                    ' id. For example, picking node "-2" gives belongto = -1, and that node is
                    ' then refused by Modify. With no node selected, belongto keeps the ClassGroup
                    ' default. A name that is not numeric throws, and the error is logged.
                    If CDbl(TreeViewGroupList.SelectedNode.Name) = -2 Then
                        TreeViewGroupList.SelectedNode.Name = CStr(-1)
                    End If
                    group.belongto = CInt(Me.TreeViewGroupList.SelectedNode.Name)
                End If
                ' Binding a fresh group lets the bound editor controls fill it in. Delete and
                ' Modify are disabled so they cannot act on the unsaved group.
                Me.ClassGroupBindingSource.DataSource = group
                Me.ButtonAdd.Text = "确定"
                Me.ButtonDelete.Enabled = False
                Me.ButtonModify.Enabled = False
            ElseIf text = "确定" Then
                ' The bound Object is converted straight to ClassGroup, so anything else bound
                ' here throws and is logged.
                Dim group As ClassGroup = Me.ClassGroupBindingSource.DataSource
                If group Is Nothing Then
                    Return
                End If
                If group.IsShare Then
                    Dim res As MsgBoxResult = MsgBox("您操作的是公共分组，如果不希望别人看到，请取消公共分组选项！请确认", MsgBoxStyle.YesNo)
                    Select Case res
                        Case MsgBoxResult.Yes
                            ' Only the action word differs between add, update and delete. The
                            ' group itself travels as its ToString text.
                            Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "add", "")
                            FrmMain.SendMsgToComm(cmdstr, group.ToString)
                        Case MsgBoxResult.No
                            Return

                        Case Else

                    End Select
                Else
                    Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "add", "")
                    FrmMain.SendMsgToComm(cmdstr, group.ToString)
                End If
                ' Answering No to the shared-group prompt keeps add mode, so the option can be
                ' changed before confirming again.
                Me.ButtonAdd.Text = "添加"
                Me.ButtonDelete.Enabled = True
                Me.ButtonModify.Enabled = True
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonAdd_Click")
        End Try
    End Sub
#End Region

#Region "修改分组"
    Private Sub ButtonModify_Click(sender As Object, e As EventArgs) Handles ButtonModify.Click
        Try
            ' A node named -1 is refused just like having no selection.
            If TreeViewGroupList.SelectedNode Is Nothing OrElse CDbl(TreeViewGroupList.SelectedNode.Name) = -1 Then
                MsgBox("请选择一个分组!", MsgBoxStyle.Critical, GetDisplayTitle)
                Return
            End If
            Dim group As ClassGroup = Me.ClassGroupBindingSource.DataSource
            If group Is Nothing Then
                Return
            End If
            ' Groups whose belongto is -2 are skipped silently, with no message.
            If group.belongto = -2 Then
                Return
            End If
            If group.IsShare Then
                Dim res As MsgBoxResult = MsgBox("您操作的是公共分组，如果不是您创建的，请不要修改！请确认是否修改", MsgBoxStyle.YesNo)
                Select Case res
                    Case MsgBoxResult.Yes
                        Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "update", "")
                        FrmMain.SendMsgToComm(cmdstr, group.ToString)
                    ' Choosing No sends nothing and leaves the edited values bound.
                    Case MsgBoxResult.No

                    Case Else

                End Select
            Else
                Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "update", "")
                FrmMain.SendMsgToComm(cmdstr, group.ToString)
            End If

        Catch ex As Exception
            ' Unlike the other handlers, this one shows errors to the user rather than logging
            ' them.
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetDisplayTitle)
        End Try
    End Sub
#End Region

#Region "删除分组"
    Private Sub ButtonDelete_Click(sender As Object, e As EventArgs) Handles ButtonDelete.Click
        Try
            ' Delete checks only the bound group, not the tree selection.
            Dim group As ClassGroup = Me.ClassGroupBindingSource.DataSource
            If group Is Nothing Then
                Return
            End If
            If group.belongto = -2 Then
                Return
            End If
            If group.IsShare Then
                Dim res As MsgBoxResult = MsgBox("您操作的是公共分组，如果不是您创建的，请不要删除！请确认是否删除", MsgBoxStyle.YesNo)
                Select Case res
                    Case MsgBoxResult.Yes
                        Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "delete", "")
                        FrmMain.SendMsgToComm(cmdstr, group.ToString)
                    Case MsgBoxResult.No

                    Case Else

                End Select
            Else
                Dim cmdstr As String = GetGroupCmdStr("cmdgroup", "delete", "")
                FrmMain.SendMsgToComm(cmdstr, group.ToString)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonDelete_Click")
        End Try
    End Sub
#End Region

#Region "选择分组"
    Private Sub TreeViewGroupList_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewGroupList.NodeMouseClick
        Try
            ' Node names hold group ids; the looked-up group replaces whatever was bound,
            ' except an unconfirmed new group.
            If Me.ButtonAdd.Text = "确定" Then
                ' While a new group awaits confirmation, node clicks are ignored so it is not
                ' replaced.
                Return
            End If
            ' The node name is parsed as the group id. A name that is not numeric throws and is
            ' logged, leaving the previous binding.
            Me.ClassGroupBindingSource.DataSource = FrmMain.GroupManager.GetGroupByGroupId(CInt(e.Node.Name))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "TreeViewGroupList_NodeMouseClick")
        End Try
    End Sub
#End Region

End Class
