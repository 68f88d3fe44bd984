Imports WindowsControlLibrary

''' <summary>
''' Pelnera's jobs against the service center stand-in, through the client's own code, that the
''' program-level tests (Pelnera.Center.Tests, Pelnera.Tests) do not run: its TCP client's reconnect and
''' relogin, and its group manager's reading and writing of groups.
''' </summary>
Public Class ServiceCenterTests
    Implements IDisposable
    Private ReadOnly center As New StandInCenter()
    Private ReadOnly link As CenterLink

    Public Sub New()
        ' A failed connection leaves no stand-in running: xunit calls no Dispose after a failed constructor.
        Try
            link = New CenterLink(center.Port)
        Catch
            center.Dispose()
            Throw
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        link.Dispose()
        center.Dispose()
    End Sub

    ''' <summary>
    ''' Logs in as the main form does and reads the reply and the vehicle list as it does.
    ''' </summary>
    Private Function Login(userName As String, password As String, Optional cmd As String = "userlogin") As ClassUserInfo
        link.Send(cmd & ",crc," & userName & "," & password & "," & CStr(True) & ";")
        Dim reply() As String = link.WaitFor(cmd)
        If reply(1) <> "ok" Then Return Nothing
        Dim user As New ClassUserInfo
        Assert.True(user.FromStr(reply, 3))
        Return user
    End Function

    Private Function ReadVehicleList() As Hashtable
        Dim rows = link.Collect({"vehiclelist", "begin"}, {"vehiclelist", "end"})
        Dim total As Integer = CInt(rows(0)(2))
        Dim vehiclelist As New Hashtable
        For Each row In rows.Where(Function(r) r(1) = "list")
            Dim vehicle As New ClassVehicleInfo
            Assert.True(vehicle.FromStr(row, 4))
            vehiclelist.Add(vehicle.TId, vehicle)
        Next
        Assert.Equal(total, vehiclelist.Count)
        Return vehiclelist
    End Function

    <Fact>
    Public Sub LoginAgainAfterTheCenterRestarts()
        Login("demo", "demo123")
        ReadVehicleList()
        center.Stop()
        Assert.False(link.WaitConnected(10))
        center.Start()
        ' The client's reconnect timer brings the link back; the main form then logs in again with relogin.
        Assert.True(link.WaitConnected(60))
        Dim user As ClassUserInfo = Login("demo", "demo123", "relogin")
        Assert.Equal(2, user.CenterSN)
        Assert.Single(ReadVehicleList().Values)
    End Sub

    <Fact>
    Public Sub GroupViewFillsTheGroupManagerWithTheUsersAndSharedGroups()
        Login("admin", "admin123")
        ReadVehicleList()
        link.Send("cmdgroup,view,,1,;")
        Dim groupManager As New ClassGroupManager
        For Each row In link.Collect({"cmdgroup", "view", "begin"}, {"cmdgroup", "view", "end"}).Where(Function(r) r(2) = "list")
            groupManager.Add(row, EnumIsClient.客户端)
        Next
        Assert.Equal({"公共车队", "第一车队", "第二车队"}, groupManager.GroupList.Select(Function(g) g.GroupName).OrderBy(Function(s) s).ToArray())
        Assert.True(groupManager.GroupList.Single(Function(g) g.GroupName = "公共车队").IsShare)
    End Sub

    <Fact>
    Public Sub GroupsAreAddedUpdatedAndDeleted()
        Login("admin", "admin123")
        ReadVehicleList()
        Dim group As New ClassGroup With {.GroupName = "第三车队", .GroupManager = "某人", .GroupAddress = "某地", .GroupPhone = "123", .belongto = -1, .Centersn = 1}
        link.Send("cmdgroup,add,,1," & group.ToString & ";")
        Dim groupManager As New ClassGroupManager
        Dim added() As String = link.WaitFor("cmdgroup", "add")
        Assert.Equal("ok", added(2))
        Dim stored As ClassGroup = groupManager.GetGroupFromStr(added, EnumIsClient.客户端)
        Assert.Equal("第三车队", stored.GroupName)
        Assert.True(stored.groupID > 3)

        stored.GroupPhone = "456"
        link.Send("cmdgroup,update,,1," & stored.ToString & ";")
        Dim updated() As String = link.WaitFor("cmdgroup", "update")
        Assert.Equal("ok", updated(2))
        Assert.Equal("456", groupManager.GetGroupFromStr(updated, EnumIsClient.客户端).GroupPhone)

        link.Send("cmdgroup,delete,,1," & stored.ToString & ";")
        Assert.Equal("ok", link.WaitFor("cmdgroup", "delete")(2))
        link.Send("cmdgroup,view,,1,;")
        Assert.DoesNotContain(link.Collect({"cmdgroup", "view", "begin"}, {"cmdgroup", "view", "end"}), Function(r) r.Contains("第三车队"))
    End Sub
End Class
