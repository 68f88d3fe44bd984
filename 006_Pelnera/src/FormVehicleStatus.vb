' Keeps a tree of vehicles that mirrors the rows of FrmGisClientNew's monitor grid, grouped by
' online state and then by speed or ignition. Load builds a fixed two-level set of group nodes and
' feeds every current grid row through ModiStatusOnlineDo. ModiStatusOnlineDo moves one vehicle,
' keyed by terminal ID, into the group chosen by its online flag, speed and name, then rewrites
' the group counts and sorts the tree. IsContainsNode and RemoveNode find and drop children by
' Name, so a freshly built node can stand for the one already in the tree. Double-clicking a
' vehicle under the online group passes its name to FrmGisClientNew.SetFlash.
Imports System.Data
Imports System.Windows.Forms

Public Class FormVehicleStatus

    Private Delegate Sub DelegateModiStatusOnlineDo(dataRow As Object)

    Private Sub FormVehicleStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Clearing drops any nodes set at design time, so the tree holds only these groups.
        With TreeViewVSList
            .Nodes.Clear()
            ' The groups ModiStatusOnlineDo sorts the vehicles into, by these keys.
            With .Nodes.Add("online", "在线")
                ' The "(0)" suffix uses the same format that ModiStatusOnlineDo rewrites after
                ' every update.
                .Nodes.Add("run", "行驶(0)")
                .Nodes.Add("stop", "停止(0)")
            End With
            With .Nodes.Add("offline", "离线")
                .Nodes.Add("bfkeyon", "点火前(0)")
                .Nodes.Add("afkeyon", "点火后(0)")
            End With
            .ExpandAll()
        End With
        ' The vehicles of the monitor grid as they stand; FrmGisClientNew.SetRowValues hands on each change.
        For Each row As DataGridViewRow In FrmGisClientNew.DataGridViewDisp.Rows
            ModiStatusOnlineDo(row)
        Next
    End Sub

    Public Sub ModiStatusOnlineDo(dataRow As DataGridViewRow)
        Try
            Dim strIsOnline As String
            Dim intSpeed As Integer
            Dim strVehicleName As String
            Dim strVehicleTerminalID As String
            Dim treeNode2Add As TreeNode
            Dim isNodeRunExist As Boolean
            Dim isNodeStopExist As Boolean
            Dim isNodeBfkeyonExist As Boolean
            Dim isNodeAfkeyonExist As Boolean
            With TreeViewVSList
                Dim nodeOnLine As TreeNode
                Dim nodeOffLine As TreeNode
                Dim nodeRun As TreeNode
                Dim nodeStop As TreeNode
                Dim nodeBfkeyon As TreeNode
                Dim nodeAfkeyon As TreeNode
                ' The groups are found by the keys set in Load; if a key is missing, Item returns
                ' Nothing, the first use throws, and the Catch logs it.
                nodeOnLine = .Nodes.Item("online")
                nodeOffLine = .Nodes.Item("offline")
                nodeRun = nodeOnLine.Nodes.Item("run")
                nodeStop = nodeOnLine.Nodes.Item("stop")
                nodeBfkeyon = nodeOffLine.Nodes.Item("bfkeyon")
                nodeAfkeyon = nodeOffLine.Nodes.Item("afkeyon")
                With dataRow
                    strIsOnline = CStr(.Cells("colIsOnline").Value)
                    ' CInt throws on an empty or non-numeric cell before the tree is touched, so
                    ' the tree stays as it was and only the log records the failure.
                    intSpeed = CInt(.Cells("colVehicleSpeed").Value)
                    strVehicleName = CStr(.Cells("colVehicleName").Value)
                    strVehicleTerminalID = CStr(.Cells("ColumnTerminalID").Value)

                    ' A new node is built on each call and inserted only where the vehicle is
                    ' absent; the membership tests compare Name, which is the terminal ID, not
                    ' object identity.
                    treeNode2Add = New TreeNode
                    treeNode2Add.Name = strVehicleTerminalID
                    treeNode2Add.Text = strVehicleName

                    ' All four flags are read before any change, so each later branch sees the
                    ' tree as it was on entry.
                    isNodeRunExist = IsContainsNode(nodeRun, treeNode2Add)
                    isNodeStopExist = IsContainsNode(nodeStop, treeNode2Add)
                    isNodeBfkeyonExist = IsContainsNode(nodeBfkeyon, treeNode2Add)
                    isNodeAfkeyonExist = IsContainsNode(nodeAfkeyon, treeNode2Add)

                    ' Online: a speed above zero selects run and exactly zero selects stop, so a
                    ' stopped vehicle now at 40 is added to run and then removed from stop; a
                    ' negative speed passes neither add test.
                    If strIsOnline = "在线" Then
                        If isNodeRunExist Then
                            If intSpeed = 0 Then
                                RemoveNode(nodeRun, treeNode2Add)
                            Else
                                ' A vehicle already in run and still moving needs no change, so
                                ' the counts and the sort are skipped too.
                                Return
                            End If
                        Else
                            If intSpeed > 0 Then
                                nodeRun.Nodes.Add(treeNode2Add)
                            End If
                        End If

                        If isNodeStopExist Then
                            If intSpeed > 0 Then
                                RemoveNode(nodeStop, treeNode2Add)
                            Else
                                Return
                            End If
                        Else
                            If intSpeed = 0 Then
                                nodeStop.Nodes.Add(treeNode2Add)
                            End If
                        End If

                        ' A vehicle that comes online leaves both offline groups.
                        If isNodeBfkeyonExist Then
                            RemoveNode(nodeBfkeyon, treeNode2Add)
                        End If

                        If isNodeAfkeyonExist Then
                            RemoveNode(nodeAfkeyon, treeNode2Add)
                        End If
                    Else
                        If isNodeRunExist Then
                            RemoveNode(nodeRun, treeNode2Add)
                        End If

                        If isNodeStopExist Then
                            RemoveNode(nodeStop, treeNode2Add)
                        End If

                        ' Offline: a name containing "点火" selects afkeyon, any other name selects
                        ' bfkeyon, so such a name sitting in bfkeyon is removed there and added to
                        ' afkeyon.
                        If isNodeBfkeyonExist AndAlso strVehicleName.Contains("点火") Then
                            RemoveNode(nodeBfkeyon, treeNode2Add)
                        End If

                        If isNodeAfkeyonExist AndAlso Not strVehicleName.Contains("点火") Then
                            RemoveNode(nodeAfkeyon, treeNode2Add)
                        End If

                        If Not isNodeBfkeyonExist AndAlso Not strVehicleName.Contains("点火") Then
                            nodeBfkeyon.Nodes.Add(treeNode2Add)
                        End If

                        If Not isNodeAfkeyonExist AndAlso strVehicleName.Contains("点火") Then
                            nodeAfkeyon.Nodes.Add(treeNode2Add)
                        End If
                    End If
                    ' The counts are recomputed from the child counts after each change.
                    nodeRun.Text = "行驶(" & nodeRun.Nodes.Count & ")"
                    nodeStop.Text = "停止(" & nodeStop.Nodes.Count & ")"
                    nodeBfkeyon.Text = "点火前(" & nodeBfkeyon.Nodes.Count & ")"
                    nodeAfkeyon.Text = "点火后(" & nodeAfkeyon.Nodes.Count & ")"
                End With
                ' Sort orders every level by node text, so vehicles are listed by name within each
                ' group.
                .Sort()
            End With
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans only direct children, in a linear pass.
    ''' </summary>
    Public Function IsContainsNode(srcNode As TreeNode, findNode As TreeNode)
        Dim treeNode2Check As TreeNode
        For Each treeNode2Check In srcNode.Nodes
            If treeNode2Check.Name = findNode.Name Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub RemoveNode(srcNode As TreeNode, rmvNode As TreeNode)
        Try
            Dim treeNode2Check As TreeNode
            For Each treeNode2Check In srcNode.Nodes
                If treeNode2Check.Name = rmvNode.Name Then
                    ' Returning right after Remove leaves the For Each before it moves on over the
                    ' changed collection, so only the first match is removed.
                    srcNode.Nodes.Remove(treeNode2Check)
                    Return
                End If
            Next
        Catch ex As Exception
            FrmGisClientNew.SystemLogWrite(ex.Message)
        End Try
    End Sub

    Private Sub TreeViewVSList_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewVSList.NodeMouseDoubleClick
        Try
            Dim nodeLevel As Integer
            nodeLevel = e.Node.Level
            ' The roots are level 0 and their groups are level 1, so only vehicle nodes pass.
            If nodeLevel <> 2 Then Return
            ' Offline vehicles are skipped by checking the grandparent's label.
            If e.Node.Parent.Parent.Text.Contains("离线") Then Return
            FrmGisClientNew.SetFlash(e.Node.Text)
        Catch ex As Exception
            ' Any failure here, for example a node with no grandparent, shows an error box under
            ' the shared display title.
            MsgBox("请选中车！", MsgBoxStyle.Critical, Functions.GetDisplayTitle())
        End Try
    End Sub

End Class
