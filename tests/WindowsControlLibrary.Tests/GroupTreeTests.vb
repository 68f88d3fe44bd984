Imports System.Windows.Forms
Imports WindowsControlLibrary

Public Class GroupTreeTests

    <Fact>
    Public Sub GroupTree_CountsVehiclesThroughSubgroups_AndOnlineChangesTheLabels()
        Dim groups As New List(Of ClassGroup) From {
            New ClassGroup With {.groupID = 1, .GroupName = "车队", .belongto = -1},
            New ClassGroup With {.groupID = 2, .GroupName = "一组", .belongto = 1}}
        Dim vehicles As New List(Of ClassVehicleInfo) From {
            New ClassVehicleInfo With {.TerminalID = "T1", .VehicleNO = "浙A1", .groupName = "车队", .GroupID = 1},
            New ClassVehicleInfo With {.TerminalID = "T2", .VehicleNO = "浙A2", .groupName = "一组", .GroupID = 2},
            New ClassVehicleInfo With {.TerminalID = "T3", .VehicleNO = "浙A3", .groupName = "一组", .GroupID = 2}}
        Using tv As New TreeView
            ' Labels take the form name(online/total); at first none are online.
            Dim root = tv.Nodes.Add("全部(0/3)")
            root.Tag = "group"
            Dim total = 0
            ' total is passed by reference and comes back as the number of vehicles placed, here
            ' 3.
            ModuleGroupTree.CreateGroupInTree(root, groups, groups, total, vehicles)
            Assert.Equal(3, total)
            Dim fleet = root.Nodes(0)
            ' A group's total counts its own vehicle and those of its subgroups: 1 here plus 2 in
            ' the subgroup gives 3.
            Assert.Equal("车队(0/3)", fleet.Text)
            ' Vehicle nodes are keyed by terminal id, and group nodes carry the tag group.
            Assert.True(fleet.Nodes.ContainsKey("T1"))
            Dim sub1 = fleet.Nodes.Cast(Of TreeNode).Single(Function(n) CStr(n.Tag) = "group")
            Assert.Equal("一组(0/2)", sub1.Text)

            ModuleGroupTree.UpdateGroupTreeCountAndColor(root, "T2", EnumIsVehicleOnline.在线)
            ' Reporting the same vehicle online twice must count it only once.
            ModuleGroupTree.UpdateGroupTreeCountAndColor(root, "T2", EnumIsVehicleOnline.在线)
            Assert.Equal("一组(1/2)", sub1.Text)
            Assert.Equal("全部(1/3)", root.Text)
            ' Going offline lowers the count again in the subgroup and in every group above it.
            ModuleGroupTree.UpdateGroupTreeCountAndColor(root, "T2", EnumIsVehicleOnline.离线)
            Assert.Equal("一组(0/2)", sub1.Text)
            Assert.Equal("全部(0/3)", root.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GroupTree_OnlineCountsEveryGroupUpToTheRoot_EvenWithBracketsInAName()
        Dim groups As New List(Of ClassGroup) From {
            New ClassGroup With {.groupID = 1, .GroupName = "车队(北)", .belongto = -1},
            New ClassGroup With {.groupID = 2, .GroupName = "一组", .belongto = 1}}
        Dim vehicles As New List(Of ClassVehicleInfo) From {
            New ClassVehicleInfo With {.TerminalID = "T1", .VehicleNO = "浙A1", .groupName = "一组", .GroupID = 2}}
        Using tv As New TreeView
            Dim root = tv.Nodes.Add("全部(0/1)")
            root.Tag = "group"
            ' The literal 0 is given for the by-reference total, so no count is read back here.
            ModuleGroupTree.CreateGroupInTree(root, groups, groups, 0, vehicles)
            Dim fleet = root.Nodes(0)
            Dim sub1 = fleet.Nodes(0)
            ModuleGroupTree.UpdateGroupTreeCountAndColor(root, "T1", EnumIsVehicleOnline.在线)
            Assert.Equal("一组(1/1)", sub1.Text)
            ' Only the trailing count may change; the bracket in the group's own name stays as it
            ' was.
            Assert.Equal("车队(北)(1/1)", fleet.Text)
            Assert.Equal("全部(1/1)", root.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Group_ACommaInANameKeepsTheLaterFieldsInPlace()
        Dim sent As New ClassGroup With {.groupID = 5, .GroupName = "一队,北", .GroupAddress = "示范路1号", .belongto = 3, .Centersn = 2}
        Dim got As New ClassGroup
        ' The ASCII comma in the name comes back as a full-width comma, so address, belongto and
        ' Centersn still land in their own fields.
        Assert.True(got.FromStr(sent.ToString()))
        Assert.Equal("一队，北", got.GroupName)
        Assert.Equal("示范路1号", got.GroupAddress)
        Assert.Equal(3, got.belongto)
        Assert.Equal(2, got.Centersn)
    End Sub
End Class
