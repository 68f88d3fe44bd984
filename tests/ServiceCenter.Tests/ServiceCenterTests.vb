Imports WindowsControlLibrary

''' <summary>
''' Pelnera's jobs against the service center stand-in, through the client's own code: its TCP client
''' and message splitter, and its readers of users, vehicles, groups, positions and alerts.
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
    Public Sub LoginRefusesWrongPasswordAndGivesTheUserAndVehiclesForTheRightOne()
        link.Send("userlogin,crc,admin,wrong,True;")
        Assert.Equal("fail", link.WaitFor("userlogin")(1))

        Dim user As ClassUserInfo = Login("admin", "admin123")
        Assert.Equal("admin", user.UserName)
        Assert.Equal(1, user.CenterSN)
        Assert.True(user.BatchAlert)
        Dim vehiclelist As Hashtable = ReadVehicleList()
        Assert.Equal({"京A00001", "京A00002", "京A00003"}, vehiclelist.Values.Cast(Of ClassVehicleInfo).Select(Function(v) v.VehicleNO).OrderBy(Function(s) s).ToArray())
        Assert.Equal("13800000002", CType(vehiclelist("13800000002"), ClassVehicleInfo).SimNo)
    End Sub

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
    Public Sub PositionsMoveEachVehicleAndAnAlertArrives()
        Dim user As ClassUserInfo = Login("admin", "admin123")
        Dim vehiclelist As Hashtable = ReadVehicleList()
        Dim first As New ClassSendMsg
        Assert.True(first.FromStr(link.WaitFor("17", "13800000001")))
        Dim second As New ClassSendMsg
        Assert.True(second.FromStr(link.WaitFor("17", "13800000001")))
        Assert.NotEqual(first.MyRecLongtitude, second.MyRecLongtitude)
        Assert.True(second.MyRecDate > Now.AddMinutes(-1))

        Dim row() As String = link.WaitFor("cmdalert", "normal", "list")
        Dim vehicle As ClassVehicleInfo = vehiclelist.Values.Cast(Of ClassVehicleInfo).Single(Function(v) CStr(v.Vsn) = row(3))
        Dim alert As New ClassAlertMsg
        Assert.True(alert.FromStr(row, user.BatchAlert, vehicle.VehicleNO, 3))
        Assert.Equal("超速报警", alert.MsgContent)
        Assert.False(alert.IsBatched)
    End Sub

    <Fact>
    Public Sub TrackGivesTheStoredPositionsOfThePeriod()
        Login("admin", "admin123")
        ReadVehicleList()
        Dim startTime As New Date(2024, 6, 1, 8, 0, 0)
        link.Send("vehicletrack,1," & "1," & startTime & "," & startTime.AddMinutes(5) & "," & False & "," & True & ";")
        Dim points As New List(Of ClassSendMsg)
        For Each row In link.Collect({"vehicletrack"}, {"vehicletrackok"}).Where(Function(r) r(0) = "vehicletrack")
            Dim point As New ClassSendMsg
            Assert.True(point.FromStr(row, 1))
            points.Add(point)
        Next
        ' Minutes 1 to 5: the stopped point at 8:00 is left out.
        Assert.Equal(5, points.Count)
        Assert.All(points, Sub(p) Assert.InRange(p.MyRecDate, startTime.AddMinutes(1), startTime.AddMinutes(5)))
        Assert.All(points, Sub(p) Assert.Equal("13800000001", p.MyTerminalID))
    End Sub

    <Fact>
    Public Sub VehicleCommandsAreAcknowledgedAndUnknownTerminalsReportedOffline()
        Login("admin", "admin123")
        ReadVehicleList()
        ' Queued commands go out as "crc,index,command" and the index comes back in crcok.
        link.Send("crc,7,cmdquery,1,13800000002,0;")
        Assert.Equal("7", link.WaitFor("crcok")(1))
        Assert.Equal("13800000002", link.WaitFor("cmdqueryok")(1))
        link.Send("cmdoverspeed,1,13800000003,80,10;")
        Assert.Equal("13800000003", link.WaitFor("cmdoverspeedok")(1))
        ' A vehicle of another center is not the user's.
        link.Send("cmdsendmsg,1,13900000001,hello,False;")
        Assert.Equal("13900000001", link.WaitFor("cmdpositionterminaloffline")(1))
    End Sub

    <Fact>
    Public Sub ARegisteredVehicleIsAnsweredListedAtTheNextLoginAndItsPlateThenExists()
        Login("admin", "admin123")
        ReadVehicleList()
        ' The 22 fields in the order the registration form writes them.
        Dim record As String = "第二车队,13800000009,京A00009,0,72,示范运输公司,13800000009,VIN0009,周九*False*0*0*,示范路19号,13600000009,0*i@example.com*100000*吴九*13500000009**,110000000000000009,ENG0009," &
            New Date(2024, 7, 1) & "," & New Date(2099, 12, 31) & ",100,123456,8,10,12,True"
        link.Send("cmdvreginfo,add,1," & record & ";")
        Dim reply() As String = link.WaitFor("cmdvreginfo", "add")
        Assert.Equal("ok", reply(2))
        Dim added As New ClassVehicleInfo
        Assert.True(added.FromStr(reply, 4))
        Assert.Equal("京A00009", added.VehicleNO)
        Assert.Equal("13800000009", added.TId)
        Assert.True(added.Vsn > 4)

        link.Send("cmdvreginfo,add,1," & record & ";")
        Assert.Equal("fail", link.WaitFor("cmdvreginfo", "add")(2))
        link.Send("cmdvreginfo,verifyno,1,京A00009;")
        Assert.Equal("exist", link.WaitFor("cmdvreginfo", "verifyno")(2))
        Login("admin", "admin123", "relogin")
        Assert.True(ReadVehicleList().ContainsKey("13800000009"))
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

        ' A group that holds vehicles stays; an empty one goes.
        Dim full As New ClassGroup With {.groupID = 1, .GroupName = "第一车队", .Centersn = 1}
        link.Send("cmdgroup,delete,,1," & full.ToString & ";")
        Assert.Equal("fail", link.WaitFor("cmdgroup", "delete")(2))
        link.Send("cmdgroup,delete,,1," & stored.ToString & ";")
        Assert.Equal("ok", link.WaitFor("cmdgroup", "delete")(2))
        link.Send("cmdgroup,view,,1,;")
        Assert.DoesNotContain(link.Collect({"cmdgroup", "view", "begin"}, {"cmdgroup", "view", "end"}), Function(r) r.Contains("第三车队"))
    End Sub
End Class
