''' <summary>
''' Keeps a tree of vehicles under keyed top nodes "online" (children "run" and "stop") and
''' "offline" (children "bfkeyon" and "afkeyon"), and moves each vehicle leaf into the group that
''' matches its row's status text and speed. ModiStatusOnlineDo does the moving, using
''' IsContainsNode and RemoveNode, which match leaves by Name (the terminal ID). Loading clears the
''' tree, so the keyed group nodes must exist before any row arrives; otherwise the lookups give
''' Nothing and the resulting exception is only logged. Double-clicking a vehicle leaf asks the main
''' form to flash it.
''' </summary>
Public Class FormVehicleStatus

    Private Delegate Sub DelegateModiStatusOnlineDo(dataRow)
    Private Sub FormVehicleStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With TreeViewVSList
            .Nodes.Clear()
        End With

    End Sub

    Public Sub ModiStatusOnlineDo(ByVal dataRow As DataGridViewRow)
        Try
            With TreeViewVSList
                Dim parentRunNode As TreeNode = .Nodes("online")
                Dim parentStopNode As TreeNode = .Nodes("offline")
                Dim runNode As TreeNode = parentRunNode.Nodes("run")
                Dim stopNode As TreeNode = parentRunNode.Nodes("stop")
                Dim parentBfKeyon As TreeNode = parentStopNode.Nodes("bfkeyon")
                Dim parentAfKeyon As TreeNode = parentStopNode.Nodes("afkeyon")
                With dataRow
                    Dim strStatus As String = .Cells("colIsOnline").Value
                    ' The speed cell is converted implicitly to Integer, so an empty or
                    ' non-numeric value throws and is logged by the Catch.
                    Dim nSpeed As Integer = .Cells("colVehicleSpeed").Value
                    Dim strVehicleName As String = .Cells("colVehicleName").Value
                    Dim strTerminalID As String = .Cells("ColumnTerminalID").Value
                    ' The new node is used to match existing leaves by Name and is added only when
                    ' the vehicle is not already in the target group. Each branch adds it to at
                    ' most one collection.
                    Dim node As New TreeNode
                    node.Name = strTerminalID
                    node.Text = strVehicleName

                    Dim isContainsRunNode As Boolean = IsContainsNode(runNode, node)
                    Dim isContainsStopNode As Boolean = IsContainsNode(stopNode, node)
                    Dim isContainsBfKeyon As Boolean = IsContainsNode(parentBfKeyon, node)
                    Dim isContainsAfKeyon As Boolean = IsContainsNode(parentAfKeyon, node)
                    ' Any other status value, including Nothing, takes the offline branch.
                    If strStatus = "在线" Then
                        If isContainsRunNode Then
                            If nSpeed = 0 Then
                                ' Example: an online row with speed 0 that is under "run" is
                                ' removed here, then added to "stop", then dropped from both
                                ' offline groups.
                                RemoveNode(runNode, node)
                            Else
                                ' A moving vehicle already under "run" returns here, so the labels
                                ' and the sort are skipped.
                                Return
                            End If
                        Else
                            If nSpeed > 0 Then runNode.Nodes.Add(node)
                        End If
                        If isContainsStopNode Then
                            If nSpeed > 0 Then
                                RemoveNode(stopNode, node)
                            Else
                                Return
                            End If
                        Else
                            If nSpeed = 0 Then stopNode.Nodes.Add(node)
                        End If
                        If isContainsBfKeyon Then RemoveNode(parentBfKeyon, node)
                        If isContainsAfKeyon Then RemoveNode(parentAfKeyon, node)
                    Else ' offline 
                        If isContainsRunNode Then RemoveNode(runNode, node)
                        If isContainsStopNode Then RemoveNode(stopNode, node)
                        ' The group is chosen by whether the vehicle name contains "点火". A vehicle
                        ' already in "bfkeyon" is left where it is.
                        If Not isContainsBfKeyon Then
                            If Not strVehicleName.Contains("点火") Then
                                parentBfKeyon.Nodes.Add(node)
                            End If
                        End If
                        If Not isContainsAfKeyon Then
                            If strVehicleName.Contains("点火") Then
                                parentAfKeyon.Nodes.Add(node)
                            End If
                        End If
                    End If

                    ' The labels are rebuilt from child counts after every applied change, e.g.
                    ' three leaves give "行驶(3)".
                    runNode.Text = "行驶(" & runNode.Nodes.Count & ")"
                    stopNode.Text = "停止(" & stopNode.Nodes.Count & ")"
                    parentBfKeyon.Text = "点火前(" & parentBfKeyon.Nodes.Count & ")"
                    parentAfKeyon.Text = "点火后(" & parentAfKeyon.Nodes.Count & ")"
                End With
                .Sort()
            End With

        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Scans only the direct children. There is no As clause, so the Boolean comes back as an
    ''' Object.
    ''' </summary>
    Public Function IsContainsNode(ByVal srcNode As TreeNode, ByVal findNode As TreeNode)
        For Each child As TreeNode In srcNode.Nodes
            If child.Name = findNode.Name Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub RemoveNode(ByVal srcNode As TreeNode, ByVal rmvNode As TreeNode)
        Try
            For Each child As TreeNode In srcNode.Nodes
                If child.Name = rmvNode.Name Then
                    srcNode.Nodes.Remove(child)
                    ' Stops at the first match, so at most one leaf is removed and enumeration
                    ' does not continue over the changed collection.
                    Exit For
                End If
            Next
        Catch ex As Exception
            _frmGisClientNew.SystemLogWrite(ex.Message)
        End Try
    End Sub

    Private Sub TreeViewVSList_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewVSList.NodeMouseDoubleClick
        Try
            ' Level 2 nodes are the vehicle leaves under a subgroup. Parent.Parent is the top
            ' node, whose text is checked for "离线".
            Select Case e.Node.Level
                Case 2
                    If e.Node.Parent.Parent.Text.Contains("离线") Then
                        Exit Sub
                    End If
                    _frmGisClientNew.SetFlash(e.Node.Text)
            End Select
        Catch ex As Exception
            MsgBox("请选中车！", MsgBoxStyle.Critical, appDisplayTitle)
        End Try
    End Sub
End Class
