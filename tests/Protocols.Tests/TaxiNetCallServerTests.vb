Imports System.Net
Imports System.Net.Sockets
Imports NetLibrary
Imports WindowsControlLibrary
Imports WindowsControlLibrary.Voice

''' <summary>
''' The taxi call server of the app (Voice.ClassTaxiNetCallServer) over loopback UDP: a driver and a
''' passenger app each on a socket, the test playing the host (every datagram to BatchRec, every
''' NeedSendToTerminal sent out). Packets: 7D 7D, serial WORD, command, user type, device type, id
''' length, id, content length WORD, content, one spare byte, 7E 7E. The company, the driver and
''' the vehicle come from the database's taxiCompanyInfo, taxiCallUserinfo and Vehicle tables.
''' </summary>
Public Class TaxiNetCallServerTests
    Const Company As String = "3301"
    Const DriverTid As String = "13900000071"
    Const PassengerTid As String = "13800000072"
    Const Vno As String = "浙A12345"

    Private Shared Function AppPacket(serial As Integer, cmd As EnumAppUdpCmd, id As String, content As Byte()) As Byte()
        Dim idBytes = Text.Encoding.ASCII.GetBytes(id)
        Return Cat({&H7D, &H7D}, W(serial), {CByte(cmd), CByte(EnumClientUserType.汇联出租车), CByte(EnumAccessDeviceType.Android手机), CByte(idBytes.Length)}, idBytes, W(content.Length), content, {0, &H7E, &H7E})
    End Function

    ''' <summary>BCD time (now: cars are called with a fix under 10 minutes old), lng and lat (1e-5 degree), speed, altitude, valid, direction, load (empty), voltage.</summary>
    Private Shared Function Position(lng As String, lat As String) As Byte()
        Return Cat(Bcd(Now.ToString("yyyyMMddHHmmss")), Bcd(lng), Bcd(lat), Bcd("0000"), W(0), {1}, W(0), {0}, {120})
    End Function

    Private Shared Function Str(s As String) As Byte()
        Dim b = Text.Encoding.ASCII.GetBytes(s)
        Return Cat({CByte(b.Length)}, b)
    End Function

    ''' <summary>The content of the next packet with the given command that reaches the app (others are skipped).</summary>
    Private Shared Function Await(app As UdpClient, cmd As EnumAppUdpCmd) As Byte()
        Do
            Dim p = app.Receive(Nothing)
            Dim idLen = p(7)
            If p(4) = cmd Then Return p.Skip(10 + idLen).Take(p(8 + idLen) * 256 + p(9 + idLen)).ToArray
        Loop
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub PassengerCallReachesDriver_DriverAnswerReachesPassenger_CancelEndsIt(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type),
              driver As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0)), passenger As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0)),
              host As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            db.Execute("DELETE FROM taxiCompanyInfo WHERE companyID=@p0", Company)
            db.Execute("INSERT INTO taxiCompanyInfo (companyID, companyName, isEnable) VALUES (@p0, @p1, @p2)", Company, "出租车公司", True)
            db.Execute("DELETE FROM taxiCallUserinfo WHERE phone=@p0", DriverTid)
            db.Execute("INSERT INTO taxiCallUserinfo (phone, userName, userType, companyID, vno, reviewStatus, isEnable) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       DriverTid, "李师傅", CInt(EnumTaxiUserType.司机), Company, Vno, CInt(EnumReviewStatus.审核通过), True)
            db.Execute("DELETE FROM Vehicle WHERE TerminalID=@p0", DriverTid)
            db.Execute("INSERT INTO Vehicle (TerminalID, VehicleNO, Owner, VehicleEnableState) VALUES (@p0, @p1, @p2, @p3)", DriverTid, Vno, "李师傅", True)

            driver.Client.ReceiveTimeout = 15000
            passenger.Client.ReceiveTimeout = 15000
            TaxiDatabase.SetSetting("appGaoDeApiAddr", "http://127.0.0.1:9")   ' the driver's address: none to be had here
            Dim server As New ClassTaxiNetCallServer(False, db.DbStr, "", EnumUserLocationNum.普通用户, EnumTableStoreType.byMonth)
            server.SetZipCodeManager(New ClassZipCodeManager, New ClassTaxiCompanyInfoManager, New ClassTaxiCallUserinfoManager(False))
            Dim taxiCall As ClassTaxiCallMsg = Nothing, answeredVno As String = Nothing, cancelled As Integer = -1
            AddHandler server.RecTaxiCallMsg, Sub(s, sm, tcm, info, r, index, dt, ins) taxiCall = tcm
            AddHandler server.RecDriverAckOrder, Sub(s, sm, index, r, ackVno, a, dt, addr, dri, tci) answeredVno = ackVno
            AddHandler server.RecPassengerCancelOrder, Sub(s, index, reason, cid, a, r, dt) cancelled = index
            AddHandler server.NeedSendToTerminal, Sub(s, ip, port, bytes) host.Send(bytes, bytes.Length, ip, port)
            Dim hostEp = CType(host.Client.LocalEndPoint, IPEndPoint)
            Dim pass = Sub(app As UdpClient, p As Byte())
                           app.Send(p, p.Length, hostEp)
                           Dim from As New IPEndPoint(IPAddress.Any, 0)
                           Dim data = host.Receive(from)
                           Dim u As New UdpClientStateObject With {.REP = from}
                           u.SetProperty()
                           server.BatchRec(data, u)
                       End Sub

            ' the driver's position puts it on the company's map
            pass(driver, AppPacket(1, EnumAppUdpCmd.上传定位信息, DriverTid, Position("11325000", "02250000")))
            Assert.Equal(Cat(W(1), {1}), Await(driver, EnumAppUdpCmd.上传定位信息应答))

            ' a passenger calls a car nearby: departure (repeated), address, destination, address,
            ' persons, call type, BCD appointment time, tip, BCD distance (0.01 km), company
            Dim callBody = Cat(Position("11325600", "02250600"), Bcd("11325600"), Bcd("02250600"), Str("Railway Station"),
                               Bcd("11330000"), Bcd("02260000"), Str("Airport"), {2}, {0}, Bcd("20251214110000"), {5}, Bcd("001250"), Str(Company))
            pass(passenger, AppPacket(2, EnumAppUdpCmd.乘客叫车, PassengerTid, callBody))
            Dim callAnswer = Await(passenger, EnumAppUdpCmd.乘客叫车应答)
            Assert.Equal(Cat(W(2), {CByte(EnumTaxiCallAckResult.已应答_成功确认)}), callAnswer.Take(3).ToArray)
            Dim callIndex As Integer = callAnswer(3) * 256 + callAnswer(4)
            Assert.Equal("Railway Station", taxiCall.depAddr)
            Assert.Equal(Company, taxiCall.companyID)
            Dim toDriver = Await(driver, EnumAppUdpCmd.通知司机有乘客叫车)
            Assert.Equal(W(callIndex), toDriver.Skip(toDriver.Length - 2).ToArray)       ' the call, then its index

            ' the driver takes it: the driver is answered with the passenger, the passenger with the car
            pass(driver, AppPacket(3, EnumAppUdpCmd.司机抢单, DriverTid, Cat(Position("11325000", "02250000"), W(callIndex))))
            Dim taken = Await(driver, EnumAppUdpCmd.司机抢单应答)
            Assert.Equal(Cat(W(3), {CByte(EnumTaxiCallAckResult.已应答_成功确认)}, W(callIndex), Str(PassengerTid)), taken.Take(6 + PassengerTid.Length).ToArray)
            Dim result = Await(passenger, EnumAppUdpCmd.通知乘客抢单结果)
            Dim vnoBytes = ModuleString.ConvertStringToArray(Vno)
            Assert.Equal(Cat(W(callIndex), {CByte(vnoBytes.Length)}, vnoBytes), result.Take(3 + vnoBytes.Length).ToArray)
            Assert.Equal(Vno, answeredVno)

            ' the passenger cancels: the driver on the way is told, the passenger answered
            pass(passenger, AppPacket(5, EnumAppUdpCmd.乘客取消叫车, PassengerTid, Cat(W(callIndex), {CByte(EnumCancelReason.临时有事)}, Str(Company))))
            Assert.Equal(Cat(W(callIndex), {CByte(EnumTaxiCallAckResult.用户取消订单)}), Await(driver, EnumAppUdpCmd.通知订单已取消))
            Assert.Equal(Cat(W(5), {CByte(EnumTaxiCallAckResult.已应答_成功确认)}), Await(passenger, EnumAppUdpCmd.乘客取消叫车应答))
            Assert.Equal(callIndex, cancelled)

            ' a cancelled call can't be taken any more
            pass(driver, AppPacket(4, EnumAppUdpCmd.司机抢单, DriverTid, Cat(Position("11325000", "02250000"), W(callIndex))))
            Assert.Equal(Cat(W(4), {CByte(EnumTaxiCallAckResult.用户取消订单)}), Await(driver, EnumAppUdpCmd.司机抢单应答).Take(3).ToArray)

            ' a call to a company the table doesn't hold: no service there
            pass(passenger, AppPacket(6, EnumAppUdpCmd.乘客叫车, PassengerTid, callBody.Take(callBody.Length - 5).Concat(Str("9999")).ToArray))
            Assert.Equal(Cat(W(6), {CByte(EnumTaxiCallAckResult.当地无服务)}), Await(passenger, EnumAppUdpCmd.乘客叫车应答).Take(3).ToArray)
            Assert.Empty(db.Errors.Where(Function(e) Not e.StartsWith("GetGaoDeAddr")))
        End Using
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub DriverDisabledInTheTable_IsSeenSoOnAForcedLookup(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type)
            db.Execute("DELETE FROM taxiCallUserinfo WHERE phone=@p0", DriverTid)
            db.Execute("INSERT INTO taxiCallUserinfo (phone, userName, userType, companyID, vno, reviewStatus, isEnable) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       DriverTid, "李师傅", CInt(EnumTaxiUserType.司机), Company, Vno, CInt(EnumReviewStatus.审核通过), True)
            Dim users As New ClassTaxiCallUserinfoManager(False)
            Assert.True(users.GetDriverInfoByPhone(DriverTid, db.DbStr).isEnable)

            db.Execute("UPDATE taxiCallUserinfo SET isEnable=@p0 WHERE phone=@p1", False, DriverTid)
            Assert.False(users.GetDriverInfoByPhone(DriverTid, db.DbStr, True).isEnable)
            Assert.False(users.GetDriverInfoByPhone(DriverTid, db.DbStr).isEnable)
            Assert.Empty(db.Errors)
        End Using
    End Sub
End Class
