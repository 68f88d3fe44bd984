Imports WindowsControlLibrary

''' <summary>The records 006 reads from the service center's comma fields.</summary>
Public Class GpsRecordTests

    ''' <summary>
    ''' With start index 1, the terminal is field 1, the time field 2, longitude and latitude fields
    ''' 3 and 4, speed 5, angle 6, then validity, interval, power, load, host and port in fields 7
    ''' to 12.
    ''' </summary>
    <Fact>
    Public Sub SendMsg_FromStr_ReadsTheTrackFieldsFromTheStartIndex()
        ' A "vehicletrack" row: command, then the record from field 1.
        Dim row = "vehicletrack,013800001111,2024-05-06 07:08:09,120.1234,30.5678,45,90,1,30,1,3,10.0.0.1,7001".Split(","c)
        Dim sm As New ClassSendMsg
        Assert.True(sm.FromStr(row, 1))
        Assert.Equal("013800001111", sm.MyTerminalID)
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), sm.MyRecDate)
        ' Text parsed to a double is compared to six places.
        Assert.Equal(120.1234, sm.MyRecLongtitude, 6)
        Assert.Equal(30.5678, sm.MyRecLatitude, 6)
        Assert.Equal(45.0F, sm.MyRecSpeed)
        Assert.Equal(CShort(90), sm.MyRecAngel)
        ' Field 7 holds 1, field 9 holds 1 and field 10 holds 3; these map to the three enum
        ' members asserted here.
        Assert.Equal(CommonDll.EnumIsValideGps.高精度, sm.IsValideGpsInfo)
        Assert.Equal(30, sm.MyRecInterval)
        Assert.Equal(CommonDll.EnumIsPowerOn.点火, sm.IsPowerOn)
        Assert.Equal(CommonDll.EnumLoadOnState.满载, sm.IsLoadOn)
        Assert.Equal("10.0.0.1", sm.MyRemoteHostIP)
        Assert.Equal(7001, sm.MyRemotePort)
    End Sub

    <Fact>
    Public Sub SendMsg_FromStr_WithoutIndexStartsAfterTheCommand_AndRejectsShortOrBadRows()
        Dim sm As New ClassSendMsg
        ' Without an index the read starts at field 1, right after the command; this row has eight
        ' fields.
        Assert.True(sm.FromStr("150,013800001111,2024-05-06 07:08:09,120,30,0,0,0".Split(","c)))
        Assert.Equal("013800001111", sm.MyTerminalID)
        ' A six-field row is refused, and so is a row whose time field does not parse.
        Assert.False(New ClassSendMsg().FromStr("150,013800001111,2024-05-06,120,30,0".Split(","c)))
        Assert.False(New ClassSendMsg().FromStr("150,013800001111,not a date,120,30,0,0,0".Split(","c)))
    End Sub

    <Fact>
    Public Sub Monitor_FromSendMsg_TakesTheRecordAndMarksItOnline()
        ' Only SystemTime is set; the monitor's record date is expected to come from it.
        Dim sm As New ClassSendMsg With {.MyTerminalID = "T1", .MyRecAngel = 95, .MyRecSpeed = 12, .SystemTime = New Date(2024, 1, 2, 3, 4, 5)}
        Dim cm As New ClassMonitor
        cm.FromSendMsg(sm)
        Assert.Equal("T1", cm.MyTerminalID)
        Assert.True(cm.IsOnline)
        Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), cm.MyRecDate)
        Assert.Equal("T1", cm.ToSendMsg().MyTerminalID)
    End Sub

    <Fact>
    Public Sub VehicleInfo_FromStr_ReadsTheFieldsFormRegVehicleInfoWrites()
        ' groupName,TId,VehicleNO,Vsn,VehicleType,GongSi,SimNo,CheJiaoHao,Owner*BaoXian*CarModel*CarColor*MemoInfo,OwnerAddress,
        ' OwnerMobileTelephone,Sex*Email*Yzbm*First*Phone*Second*Phone,OwnerId,FaDongJiHao,RegisterTime,endSerVerTime,SerVerCharge,
        ' QueryPwd,emptyCostOil,halfCostOil,fullCostOil,VehicleEnableState
        Dim row = ("vehicleinfo,list,1,9,车队一,013800001111,浙A12345,77,225,公司,13800001111,VIN1,张三*True*K5*白*备注,杭州,13900000000," &
                   "1*a@b.c*310000*李四*1391*王五*1392,ID9,ENG9,2024-01-01 08:00:00,2025-01-01 08:00:00,120.5,pwd,1.1,2.2,3.3,True").Split(","c)
        ' Index 4 skips the command and three heading fields; star-joined fields are split again,
        ' so BaoXian and CarColor are the second and fourth parts of the owner field, and
        ' FirstUserName the fourth part of the contact field.
        Dim vi As New ClassVehicleInfo
        Assert.True(vi.FromStr(row, 4))
        Assert.Equal("车队一", vi.groupName)
        ' TerminalID and TId hold the same value, as do vehiclesn and Vsn.
        Assert.Equal("013800001111", vi.TerminalID)
        Assert.Equal("013800001111", vi.TId)
        Assert.Equal("浙A12345", vi.VehicleNO)
        Assert.Equal(77, vi.vehiclesn)
        Assert.Equal(77, vi.Vsn)
        Assert.Equal("张三", vi.Owner)
        Assert.True(vi.BaoXian)
        Assert.Equal("白", vi.CarColor)
        Assert.Equal("李四", vi.FirstUserName)
        Assert.Equal(New Date(2025, 1, 1, 8, 0, 0), vi.endSerVerTime)
        Assert.Equal(3.3D, vi.fullCostOil)
        Assert.True(vi.VehicleEnableState)
        ' Starting two fields late puts text where Vsn's number should be and runs the last fields
        ' past the end of the row, so the read is refused.
        Assert.False(New ClassVehicleInfo().FromStr(row, 6))
    End Sub

    <Fact>
    Public Sub UserInfo_FromStr_ReadsTheLoginAnswer()
        Dim row = "login,ok,x,12,admin,,0,管理员,0571,杭州,True".Split(","c)
        Dim ui As New ClassUserInfo
        ' From index 3 come CenterSN, UserName, an empty field, a zero, ContactUser, two more
        ' fields and EnableState last.
        Assert.True(ui.FromStr(row, 3))
        Assert.Equal(12, ui.CenterSN)
        Assert.Equal("admin", ui.UserName)
        Assert.Equal("管理员", ui.ContactUser)
        Assert.True(ui.EnableState)
        ' A CenterSN that is not a number makes FromStr return False rather than throw.
        Assert.False(New ClassUserInfo().FromStr("login,ok,x,notanumber,admin".Split(","c), 3))
    End Sub

    <Fact>
    Public Sub AlertMsg_ToStringAndFromStr_RoundTrip_AndCommasInTextStayInTheirField()
        Dim a As New ClassAlertMsg With {.Vsn = 5, .AlertTime = New Date(2024, 3, 4, 5, 6, 7), .WhyAlert = "超速,两次", .IsBatched = True,
                                         .BatchCsnName = "中心", .BatchDate = New Date(2024, 3, 4, 6, 0, 0), .BatchDetails = "已处理",
                                         .WhoBatch = "admin", .MsgContent = "速度,90", .Longtitude = 120.5F, .Latitude = "30.25", .speed = 90D, .Tid = "T9"}
        Dim b As New ClassAlertMsg
        Assert.True(b.FromStr(a.ToString().Split(","c)))
        Assert.Equal(5, b.Vsn)
        Assert.Equal(a.AlertTime.ToUniversalTime(), b.AlertTime.ToUniversalTime())
        ' The ASCII comma in the text comes back as a full-width comma, so it no longer splits the
        ' field and the fields after it stay in place.
        Assert.Equal("超速，两次", b.WhyAlert)
        Assert.True(b.IsBatched)
        Assert.Equal("admin", b.WhoBatch)
        Assert.Equal("速度，90", b.MsgContent)
    End Sub

    <Fact>
    Public Sub GpsPointTc_TerminalWithTwoRoutes_TakesTheSecondRouteAfterTheFirst()
        Dim m As New ClassGpsPointTcManager
        m.GetGpsPointTcList().Add(New ClassGpsPointTC With {.Sn = 1, .TerminalID = "013800001111", .VehicleNo = "浙A1", .radius = 500,
                                  .StartPtName = "A", .StartLng = 120.0F, .StartLat = 30.0F, .EndPtName = "B", .EndLng = 120.1F, .EndLat = 30.1F})
        m.GetGpsPointTcList().Add(New ClassGpsPointTC With {.Sn = 2, .TerminalID = "013800001111", .VehicleNo = "浙A1", .radius = 500,
                                  .StartPtName = "C", .StartLng = 121.0F, .StartLat = 31.0F, .EndPtName = "D", .EndLng = 121.1F, .EndLat = 31.1F})
        m.InitGpsPointTcForBatch(True)
        Dim arrived As New List(Of String)
        AddHandler m.arrivalGpsPoint, Sub(o, vno, t, pointName, total, isTimeOut, tid) arrived.Add(pointName)
        ' The fixes visit A, a middle point, B, then C, a middle point, D, each lying exactly on a
        ' route point.
        For Each p In {({120.0, 30.0}), ({120.05, 30.05}), ({120.1, 30.1}), ({121.0, 31.0}), ({121.05, 31.05}), ({121.1, 31.1})}
            m.BatchTc(New ClassSendMsg With {.MyTerminalID = "013800001111", .MyRecLongtitude = p(0), .MyRecLatitude = p(1),
                                             .IsValideGpsInfo = CommonDll.EnumIsValideGps.IsValide}, "")
        Next
        ' An arrival is reported at each route's end, B and then D, so the second route is
        ' followed once the first is done.
        Assert.Equal({"B", "D"}, arrived)
    End Sub

    <Fact>
    Public Sub GpsPointTcForBatch_ToStringAndFromStr_KeepTheStartAndEndMessages()
        Dim a As New ClassGpsPointTcForBatch With {.Tid = "013800001111", .CurrentStatus = EnumIsPointInRadius.从起点到终点,
            .StartSm = New ClassSendMsg With {.MyTerminalID = "013800001111", .MyRecDate = New Date(2024, 5, 6, 8, 0, 0), .MyRecLongtitude = 120.5, .MyRecLatitude = 30.25},
            .EndSm = New ClassSendMsg With {.MyTerminalID = "013800001111", .MyRecDate = New Date(2024, 5, 6, 8, 30, 0)}}
        Dim b As New ClassGpsPointTcForBatch
        b.FromStr(a.ToString())
        Assert.Equal(New Date(2024, 5, 6, 8, 0, 0), b.StartSm.MyRecDate)
        ' 120.5 and 30.25 are exact in binary, so no tolerance is needed.
        Assert.Equal(120.5, b.StartSm.MyRecLongtitude)
        Assert.Equal(30.25, b.StartSm.MyRecLatitude)
        Assert.Equal(New Date(2024, 5, 6, 8, 30, 0), b.EndSm.MyRecDate)
    End Sub
End Class
