' Manages vehicle groups through a tree view and a single bound group object. Clicking a node
' loads that group into ClassGroupBindingSource, and the add, modify and delete handlers all act
' on whatever group that binding source holds. Each handler serializes the group to JSON, sends it
' with the user's center serial number to a groupinfo endpoint through DoGet, and treats a Nothing
' reply as failure. On success it updates GroupManager and passes GroupManager.GroupList back to
' GroupTreeNew for the tree. Adding takes two clicks on the same button, with the other buttons
' disabled in between.
Imports CommonDll
Imports WindowsControlLibrary

Public Class FrmGroupManager

    Public Sub New()
        InitializeComponent()
        Try
            ' Runs in the constructor rather than in the empty Load handler, so the tree is filled
            ' from GroupManager.GroupList before the form is shown; a failure is only logged and
            ' leaves the tree as designed.
            GroupTreeNew(TreeViewGroupList, Me, GroupManager.GroupList, Nothing)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FrmGroupManager_Load")
        End Try

    End Sub
    Private Sub FrmGroupManager_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub


    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        Try
            ' The button caption is the state of the two-step add: "添加" starts a new group and
            ' "确定" submits it, and every path that leaves the second state sets the caption back.
            Select Case ButtonAdd.Text
                Case "添加"
                    Dim newGroup As New ClassGroup()
                    If TreeViewGroupList.SelectedNode IsNot Nothing Then
                        ' A node named -2 is renamed -1 before its name is used as the parent id,
                        ' so selecting it gives belongto = -1, while selecting node "5" gives
                        ' belongto = 5; with no selection belongto keeps its default.
                        If CDbl(TreeViewGroupList.SelectedNode.Name) = -2 Then
                            TreeViewGroupList.SelectedNode.Name = CStr(-1)
                        End If
                        newGroup.belongto = CInt(TreeViewGroupList.SelectedNode.Name)
                    End If

                    ' Binding the blank group lets the form's bound fields fill it in before the
                    ' second click reads it back.
                    ClassGroupBindingSource.DataSource = newGroup
                    ButtonAdd.Text = "确定"
                    ButtonDelete.Enabled = False
                    ButtonModify.Enabled = False

                Case "确定"
                    Dim newGroup As ClassGroup = CType(ClassGroupBindingSource.DataSource, ClassGroup)
                    If newGroup Is Nothing Then Exit Sub

                    ' The vehicle list is sent empty, so only the group's own fields go into the
                    ' JSON.
                    newGroup.SubVehicleList = New List(Of ClassVehicleInfo)

                    '发送json串，返回一个group数值
                    Dim mqPara As New List(Of KeyValuePair(Of String, String))
                    mqPara.Add(New KeyValuePair(Of String, String)("centerSn", CStr(UserInfo.CenterSN)))
                    mqPara.Add(New KeyValuePair(Of String, String)("isTidLogin", CStr(False)))
                    mqPara.Add(New KeyValuePair(Of String, String)("groupJsonStr", ClassJSONHelper.JsSerializeShared(newGroup)))

                    ' The server's reply, not the local newGroup, is what gets stored in
                    ' GroupManager.
                    Dim resultGroup As ClassGroup = DoGet(Of ClassGroup)("groupinfo/AddGroupByCenterSn", mqPara, "ButtonAdd_Click")

                    If resultGroup IsNot Nothing Then
                        GroupManager.Add(resultGroup)
                        GroupTreeNew(TreeViewGroupList, Me, GroupManager.GroupList, Nothing)
                        MsgBox("操作成功!", MsgBoxStyle.Information, My.Resources.strAppTitle)
                    Else
                        MsgBox("操作失败!", MsgBoxStyle.Critical, My.Resources.strAppTitle)
                    End If
                    ButtonAdd.Text = "添加"
                    ButtonDelete.Enabled = True
                    ButtonModify.Enabled = True
            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonAdd_Click")
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
            ' Restores the add-button state after an error, otherwise Modify and Delete would stay
            ' disabled.
            ButtonAdd.Text = "添加"
            ButtonDelete.Enabled = True
            ButtonModify.Enabled = True
        End Try
    End Sub

    Private Sub ButtonModify_Click(sender As Object, e As EventArgs) Handles ButtonModify.Click
        Try
            ' Throws if no node is selected; the catch shows the message without logging it.
            If CDbl(TreeViewGroupList.SelectedNode.Name) = -1 Then
                MsgBox("请选择一个分组!", MsgBoxStyle.Critical, appDisplayTitle)
                Exit Sub
            End If

            ' Edits the group last loaded by a node click, or a pending new group if Add is
            ' mid-way.
            Dim newGroup As ClassGroup = CType(ClassGroupBindingSource.DataSource, ClassGroup)
            If newGroup Is Nothing Then Exit Sub
            ' Groups whose belongto is -2 are left alone by both modify and delete without a
            ' message.
            If newGroup.belongto = -2 Then Exit Sub

            newGroup.SubVehicleList = New List(Of ClassVehicleInfo)

            '发送json串，返回一个group数值
            Dim mqPara As New List(Of KeyValuePair(Of String, String))
            mqPara.Add(New KeyValuePair(Of String, String)("centerSn", CStr(UserInfo.CenterSN)))
            mqPara.Add(New KeyValuePair(Of String, String)("isTidLogin", CStr(False)))
            mqPara.Add(New KeyValuePair(Of String, String)("newGroupJsonStr", ClassJSONHelper.JsSerializeShared(newGroup)))

            Dim resultGroup As ClassGroup = DoGet(Of ClassGroup)("groupinfo/UpdateGroupByCenterSn", mqPara, "ButtonAdd_Click1")

            If resultGroup IsNot Nothing Then
                GroupManager.Add(resultGroup)
                GroupTreeNew(TreeViewGroupList, Me, GroupManager.GroupList, Nothing)
                MsgBox("操作成功!", MsgBoxStyle.Information, My.Resources.strAppTitle)
            Else
                MsgBox("操作失败!", MsgBoxStyle.Critical, My.Resources.strAppTitle)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
        End Try

    End Sub

    Private Sub ButtonDelete_Click(sender As Object, e As EventArgs) Handles ButtonDelete.Click
        Try
            Dim newGroup As ClassGroup = CType(ClassGroupBindingSource.DataSource, ClassGroup)
            If newGroup Is Nothing Then Exit Sub
            If newGroup.belongto = -2 Then Exit Sub

            newGroup.SubVehicleList = New List(Of ClassVehicleInfo)

            '发送json串，返回一个group数值
            Dim mqPara As New List(Of KeyValuePair(Of String, String))
            mqPara.Add(New KeyValuePair(Of String, String)("centerSn", CStr(UserInfo.CenterSN)))
            mqPara.Add(New KeyValuePair(Of String, String)("isTidLogin", CStr(False)))
            mqPara.Add(New KeyValuePair(Of String, String)("newGroupJsonStr", ClassJSONHelper.JsSerializeShared(newGroup)))

            Dim resultGroup As ClassGroup = DoGet(Of ClassGroup)("groupinfo/DeleteGroupByCenterSn", mqPara, "ButtonAdd_Click2")

            If resultGroup IsNot Nothing Then
                ' Removes the group returned by the server, not the bound one, then refreshes the
                ' tree.
                GroupManager.Remove(resultGroup)
                GroupTreeNew(TreeViewGroupList, Me, GroupManager.GroupList, Nothing)
                MsgBox("操作成功!", MsgBoxStyle.Information, My.Resources.strAppTitle)
            Else
                MsgBox("操作失败!", MsgBoxStyle.Critical, My.Resources.strAppTitle)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ButtonDelete_Click")
            MsgBox(ex.Message, MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub

    Private Sub TreeViewGroupList_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewGroupList.NodeMouseClick
        Try
            ' Node names hold group ids, so a non-numeric name makes CInt throw and only a log
            ' entry results; the bound group then stays as it was.
            ClassGroupBindingSource.DataSource = GroupManager.GetGroupByGroupId(CInt(e.Node.Name))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TreeViewGroupList_NodeMouseClick")
        End Try
    End Sub
End Class
