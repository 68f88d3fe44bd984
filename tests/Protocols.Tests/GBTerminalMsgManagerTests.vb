Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform

''' <summary>
''' The JT/T 808-style terminal protocol of ClassGBTerminalMsgManager, fed the way a host feeds it:
''' the bytes read from a terminal's TCP connection go to BatchRecData with that connection, and
''' whatever the manager answers comes back on the terminal's end of a loopback socket.
''' </summary>
Public Class GBTerminalMsgManagerTests
    ''' <summary>
    ''' This is the terminal phone number carried in every frame header; the parsed SimCard and the
    ''' Sim of every answer are compared with it.
    ''' </summary>
    Const Sim As String = "013912345678"
    ''' <summary>
    ''' These twelve BCD digits give the report time for the position body and the driver card. The
    ''' basic position test expects DateBCD to return exactly this string.
    ''' </summary>
    Const Time As String = "251214103055"

    ''' <summary>
    ''' Every test builds its own manager, so no send cache or partly joined message carries over
    ''' from another test.
    ''' </summary>
    Private Shared Function NewManager() As ClassGBTerminalMsgManager
        Return New ClassGBTerminalMsgManager(False, EnumGbProtocolType.jt808)
    End Function

    ''' <summary>The 28-byte basic position layout: alarm, status, lat, lng (DWORD, 1e-6 degree), altitude, speed (1/10 km/h), direction (WORD), BCD[6] time.</summary>
    Private Shared Function PositionBody(alarm As Long, status As Long, lat As Long, lng As Long, Optional speed As Integer = 605) As Byte()
        ' The body is 16 bytes of DWORDs, then 6 bytes of WORDs (altitude 12, the given speed,
        ' direction 90), then 6 BCD bytes from the 12 digits of Time, 28 bytes in all.
        Return Cat(DW(alarm), DW(status), DW(lat), DW(lng), W(12), W(speed), W(90), Bcd(Time))
    End Function

    <Fact>
    Public Sub Register_RaisesTheRegistration_AndTheAnswerIs8100WithTheAuthCode()
        ' link.Itcp is the connection handed to the manager, and ReceiveFrames reads what the
        ' manager wrote to the terminal's end.
        Using link As New LoopbackLink
            Dim m = NewManager()
            Dim reg As ClassGBTerminalRegister = Nothing
            ' The answer is given inside the event handler, using the message context mc it
            ' received, so it goes out on the same connection as the registration.
            AddHandler m.recTerminalRegMsg, Sub(s, cr, mc)
                                                reg = cr
                                                m.TerminalRegisterACK(mc, New ClassGBTerminalRegisterAck With {.SerialNo = mc.SerialNo, .Result = EnumTerminalRegisterACKResult.成功, .Pwd = "AUTH123"})
                                            End Sub
            ' province, city, maker[5], model[20], terminal id[7], plate colour, plate
            Dim body = Cat(W(44), W(300), Text.Encoding.ASCII.GetBytes("ABCDE"), Text.Encoding.ASCII.GetBytes("MODEL-X".PadRight(20)),
                           Text.Encoding.ASCII.GetBytes("T000001"), {1}, Gbk("粤B12345"))
            ' Only the TCP connection argument is given; the UDP and other arguments stay Nothing.
            m.BatchRecData(Frame(&H100, Sim, 7, body), link.Itcp, Nothing, Nothing, False)

            Assert.NotNull(reg)
            Assert.Equal(Of UShort)(44, reg.SYID)
            Assert.Equal(Of UShort)(300, reg.XYID)
            Assert.Equal("ABCDE", reg.ManufacturerID)
            ' The model was padded to 20 bytes with spaces, yet the expected value has no padding,
            ' so the parsed field comes back trimmed.
            Assert.Equal("MODEL-X", reg.TerminalModel)
            Assert.Equal("T000001", reg.Terminalid)
            Assert.Equal("粤B12345", reg.CarNo)
            Assert.Equal(Sim, reg.SimCard)

            ' Single fails unless exactly one frame came back.
            Dim answer = link.ReceiveFrames(1).Single
            Assert.True(answer.ChecksumOk)
            Assert.Equal(&H8100, answer.MsgId)
            Assert.Equal(Sim, answer.Sim)
            ' The 0x8100 body is the answered serial (7, from the registration frame), the result
            ' byte 0 for 成功, and then the auth code as ASCII.
            Assert.Equal(Cat(W(7), {0}, Text.Encoding.ASCII.GetBytes("AUTH123")), answer.Body)
        End Using
    End Sub

    <Fact>
    Public Sub Authentication_RaisesTheAuthCode()
        Dim m = NewManager()
        Dim pass As String = Nothing
        AddHandler m.recTerminalJianQuan, Sub(s, p, mc) pass = p
        ' No connection is passed here; the test only checks the raised auth code and reads no
        ' answer.
        m.BatchRecData(Frame(&H102, Sim, 8, Text.Encoding.ASCII.GetBytes("AUTH123")), Nothing, Nothing, Nothing, False)
        Assert.Equal("AUTH123", pass)
    End Sub

    <Fact>
    Public Sub Heartbeat_WithFlagBytesInTheFrame_IsUnescapedAndAnsweredWithAnEscapedGeneralAnswer()
        Using link As New LoopbackLink
            Dim m = NewManager()
            Dim heartSerial As Integer = -1
            AddHandler m.recTerminalHeart, Sub(s, mc) heartSerial = mc.SerialNo
            ' serial 7E 7D travels as 7D 02 7D 01
            Dim f = Frame(&H2, Sim, &H7E7D, New Byte() {})
            ' A 7D byte between the two flag bytes shows that Frame escaped the serial before
            ' sending.
            Assert.Contains(CByte(&H7D), f.Skip(1).Take(f.Length - 2))
            m.BatchRecData(f, link.Itcp, Nothing, Nothing, False)

            ' The handler sees the unescaped serial 0x7E7D, not the four escaped bytes.
            Assert.Equal(&H7E7D, heartSerial)
            Dim answer = link.ReceiveFrames(1).Single  ' Unframe checks that no 7E stands inside the frame
            Assert.True(answer.ChecksumOk)
            Assert.Equal(&H8001, answer.MsgId)
            ' The general answer body is the answered serial, the answered message id 0x0002, and
            ' result 0.
            Assert.Equal(Cat(W(&H7E7D), W(&H2), {0}), answer.Body)
        End Using
    End Sub

    <Fact>
    Public Sub Heartbeat_FromAUdpTerminal_IsAnsweredToItsAddress()
        Using terminal As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            terminal.Client.ReceiveTimeout = 3000
            Dim m = NewManager()
            ' the host passes the datagram's sender as the third argument
            Dim from As New NetLibrary.UdpClientStateObject With {.REP = CType(terminal.Client.LocalEndPoint, Net.IPEndPoint)}
            from.SetProperty()
            ' With no TCP connection and a UDP state object as the third argument, the answer goes
            ' by datagram to REP, the terminal socket's own address.
            m.BatchRecData(Frame(&H2, Sim, 40, New Byte() {}), Nothing, from, Nothing, False)
            ' The received datagram must hold exactly one frame.
            Dim answer = Jt808.Frames(terminal.Receive(Nothing)).Single
            Assert.Equal(&H8001, answer.MsgId)
            Assert.Equal(Cat(W(40), W(&H2), {0}), answer.Body)
        End Using
    End Sub

    <Fact>
    Public Sub BadChecksum_IsRefused()
        Dim m = NewManager()
        Dim heart As Boolean = False
        Dim refused As Boolean = False
        AddHandler m.recTerminalHeart, Sub(s, mc) heart = True
        AddHandler m.RecErrorCRCPacket, Sub(s, recBytes, itcp, oriData) refused = True
        ' A frame with a bad checksum raises RecErrorCRCPacket and never reaches the heartbeat
        ' event.
        m.BatchRecData(Frame(&H2, Sim, 9, New Byte() {}, badChecksum:=True), Nothing, Nothing, Nothing, False)
        Assert.True(refused)
        Assert.False(heart)
    End Sub

    <Fact>
    Public Sub PositionReport_Basic_ReachesRecTerminalBasicPositionInfo()
        Dim m = NewManager()
        Dim p As ClassGBBasicPositionInfo = Nothing
        Dim needAck As EnumGBIsNeedAck
        AddHandler m.recTerminalBasicPositionInfo, Sub(e, d, mc, ack, batch, body, ori)
                                                       p = d
                                                       needAck = ack
                                                   End Sub
        ' alarms: emergency (bit 0), over speed (bit 1), in/out of area (bit 20); status: ACC on (bit 0), located (bit 1)
        Dim alarm As Long = 1 Or 2 Or (1 << 20)
        ' The alarm word is 1 + 2 + 1048576 = 1048579 (bits 0, 1 and 20), and status 3 sets bits 0
        ' and 1. Latitude 31234567 at 1e-6 degree is 31.234567.
        m.BatchRecData(Frame(&H200, Sim, 10, PositionBody(alarm, 3, 31234567, 121500000)), Nothing, Nothing, Nothing, False)

        Assert.NotNull(p)
        ' A single 0x0200 report asks for an answer, unlike the records of a batch upload.
        Assert.Equal(EnumGBIsNeedAck.需要确认, needAck)
        Assert.Equal(31234567, p.Lat)
        Assert.Equal(121500000, p.Lng)
        Assert.Equal(Of UShort)(12, p.Elevation)
        Assert.Equal(Of UShort)(605, p.Speed)
        Assert.Equal(Of UShort)(90, p.Angle)
        Assert.Equal(Time, p.DateBCD)
        Assert.Equal(Sim, p.SimCard)
        Assert.Equal(EnumGBIsBitAlert.是, p.AlertFlag.紧急报警)
        Assert.Equal(EnumGBIsBitAlert.是, p.AlertFlag.超速报警)
        ' A bit that was not set in the alarm word must read 否, so only the set bits turn into
        ' alarms.
        Assert.Equal(EnumGBIsBitAlert.否, p.AlertFlag.疲劳驾驶)
        Assert.Equal(EnumGBIsBitAlert.是, p.AlertFlag.进出区域)
        Assert.Equal(EnumGBACCStatus.开, p.Status.ACC状态)
        Assert.Equal(EnumGBPosStatus.已定位, p.Status.定位状态)
    End Sub

    ''' <summary>
    ''' After the 28-byte base come three items of id, length and value: id 1 with 4 bytes, id 2
    ''' with 2 bytes, id 3 with 2 bytes, giving 42 bytes in all. Alarm 2 sets bit 1 only.
    ''' </summary>
    Private Shared Function ExtendedBody() As Byte()
        ' extra items: 01 mileage DWORD (1/10 km), 02 fuel WORD (1/10 L), 03 speed WORD (1/10 km/h)
        Return Cat(PositionBody(2, 1, 22543210, 113987654), {1, 4}, DW(12345), {2, 2}, W(456), {3, 2}, W(600))
    End Function

    <Fact>
    Public Sub PositionReport_Extended_ReachesRecTerminalExtPositionInfo()
        Dim m = NewManager()
        Dim p As ClassGBExtPositionInfo = Nothing
        ' A position body carrying extra items is raised through recTerminalExtPositionInfo, not
        ' through the basic event.
        AddHandler m.recTerminalExtPositionInfo, Sub(e, d, mc, ack, batch, body) p = d
        m.BatchRecData(Frame(&H200, Sim, 11, ExtendedBody()), Nothing, Nothing, Nothing, False)

        Assert.NotNull(p)
        Assert.Equal(22543210, p.Lat)
        Assert.Equal(113987654, p.Lng)
        Assert.Equal(EnumGBIsBitAlert.是, p.AlertFlag.超速报警)
        Assert.Equal(EnumGBIsBitAlert.否, p.AlertFlag.紧急报警)
        ' The mileage comes back as the raw 12345, with no scaling by 1/10.
        Assert.Equal(12345.0, p.vMile)
        Assert.Equal(Of UShort)(456, p.VOil)
        Assert.Equal(Of UShort)(600, p.VSpeed)
    End Sub

    <Fact>
    Public Sub BatchUpload_RaisesEachRecord_AndAsksForOneAnswer()
        Dim m = NewManager()
        Dim got As New List(Of Tuple(Of Integer, EnumGBIsNeedAck, Boolean))
        AddHandler m.recTerminalBasicPositionInfo, Sub(e, d, mc, ack, batch, b, ori) got.Add(Tuple.Create(d.Lat, ack, batch))
        Dim r1 = PositionBody(0, 3, 30000001, 120000001)
        Dim r2 = PositionBody(0, 3, 30000002, 120000002)
        ' count WORD, type BYTE, then length WORD + record for each
        Dim body = Cat(W(2), {1}, W(r1.Length), r1, W(r2.Length), r2)
        ' Each record is preceded by its length, W(28), as PositionBody always yields 28 bytes.
        m.BatchRecData(Frame(&H704, Sim, 12, body), Nothing, Nothing, Nothing, False)

        Assert.Equal(2, got.Count)
        Assert.Equal(30000001, got(0).Item1)
        Assert.Equal(30000002, got(1).Item1)
        Assert.True(got.All(Function(g) g.Item3))
        Assert.Equal(EnumGBIsNeedAck.不用确认, got(0).Item2)
        Assert.Equal(EnumGBIsNeedAck.需要确认, got(1).Item2)
    End Sub

    <Fact>
    Public Sub LongMessage_SplitInTwo_IsJoinedAndRaisedOnce()
        Dim m = NewManager()
        Dim got As New List(Of ClassGBExtPositionInfo)
        AddHandler m.recTerminalExtPositionInfo, Sub(e, d, mc, ack, batch, b) got.Add(d)
        Dim body = ExtendedBody()
        ' The first 20 bytes end right after the speed field (alarm 0–3, status 4–7, lat 8–11, lng
        ' 12–15, altitude 16–17, speed 18–19). The second part starts with direction.
        Dim first = body.Take(20).ToArray
        Dim second = body.Skip(20).ToArray
        m.BatchRecData(Frame(&H200, Sim, 20, first, total:=2, index:=1), Nothing, Nothing, Nothing, False)
        ' Part 1 of 2 on its own raises nothing.
        Assert.Empty(got)
        m.BatchRecData(Frame(&H200, Sim, 21, second, total:=2, index:=2), Nothing, Nothing, Nothing, False)

        ' Once part 2 arrives, the joined body is raised exactly once, with base fields and extra
        ' items both intact.
        Assert.Equal(1, got.Count)
        Assert.Equal(22543210, got(0).Lat)
        Assert.Equal(12345.0, got(0).vMile)
        Assert.Equal(Of UShort)(600, got(0).VSpeed)
    End Sub

    <Fact>
    Public Sub DriverIdentity_CardInserted_IsParsed()
        Dim m = NewManager()
        Dim driver As ClassDriver = Nothing
        Dim state As EnumDriverWorkState
        ' read starts at a failure value, so the success check below proves the event set it.
        Dim read As EnumDriverCardReadStatus = EnumDriverCardReadStatus.读卡失败原因为卡片已被锁定
        AddHandler m.recDriverInfo, Sub(o, ws, rs, d, mc)
                                        state = ws
                                        read = rs
                                        driver = d
                                    End Sub
        ' status 1 (card in), BCD time, read result 0, name length + name, certificate (20), issuer length + issuer, BCD[4] expiry
        Dim body = Cat({1}, Bcd(Time), {0}, {CByte(Gbk("张三").Length)}, Gbk("张三"), Text.Encoding.ASCII.GetBytes("44030019800101123456"),
                       {CByte(Gbk("深圳市交通局").Length)}, Gbk("深圳市交通局"), Bcd("20301231"))
        ' The 0x0702 body is status, time, read result, the name with its length byte, a 20-byte
        ' certificate, the issuer with its length byte, and a BCD[4] expiry.
        m.BatchRecData(Frame(&H702, Sim, 13, body), Nothing, Nothing, Nothing, False)

        Assert.NotNull(driver)
        Assert.Equal(EnumDriverWorkState.登签, state)
        Assert.Equal(EnumDriverCardReadStatus.IC卡读卡成功, read)
        Assert.Equal("张三", driver.DriverName)
        Assert.Equal("44030019800101123456", driver.DriverZhengShu)
        Assert.Equal("深圳市交通局", driver.zhengShuOrg)
        ' The BCD expiry 20301231 becomes the date 2030-12-31.
        Assert.Equal(New Date(2030, 12, 31), driver.endDate)
    End Sub

    <Fact>
    Public Sub OtherUplinkMessages_ReachTheirEvents()
        Dim m = NewManager()
        ' Results are keyed by event name, so one test checks five message types; each handler
        ' overwrites only its own key.
        Dim got As New Dictionary(Of String, Object)
        AddHandler m.recDataTransmitUpload, Sub(o, mc, t, d) got("transmit") = Tuple.Create(CInt(t), d)
        AddHandler m.recZipDataUpload, Sub(o, mc, z, txt) got("zip") = txt
        AddHandler m.recPassengerCount, Sub(o, mc, st, et, onCar, offCar) got("passengers") = Tuple.Create(st, et, CInt(onCar), CInt(offCar))
        AddHandler m.recFileUploadFinish, Sub(o, mc, sn, r) got("file") = Tuple.Create(CInt(sn), r)
        AddHandler m.recAVResourceList, Sub(o, mc, l) got("resources") = l

        ' 0x0900 pass-through: type, data
        m.BatchRecData(Frame(&H900, Sim, 50, {&H41, 9, 8, 7}), Nothing, Nothing, Nothing, False)
        ' 0x0901 compressed report (as ClassDataGZIP reads it: one length byte, then GZip of GBK text)
        Dim zipped As Byte()
        ' The inner Using must close the GZipStream before ms.ToArray, because the GZip trailer is
        ' only written on close. Reading earlier would give incomplete data.
        Using ms As New IO.MemoryStream
            Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress)
                Dim t = Gbk("车辆正常")
                gz.Write(t, 0, t.Length)
            End Using
            zipped = ms.ToArray
        End Using
        ' The length byte keeps only the low 8 bits of the length; a 300-byte result, for example,
        ' would be written as 44.
        m.BatchRecData(Frame(&H901, Sim, 51, Cat({CByte(zipped.Length And 255)}, zipped)), Nothing, Nothing, Nothing, False)
        ' 0x1005 passenger flow: start, end (BCD[6]), on, off (WORD)
        m.BatchRecData(Frame(&H1005, Sim, 52, Cat(Bcd("251214080000"), Bcd("251214090000"), W(12), W(7))), Nothing, Nothing, Nothing, False)
        ' 0x1206 file upload finished: answered serial, result
        m.BatchRecData(Frame(&H1206, Sim, 53, Cat(W(321), {0})), Nothing, Nothing, Nothing, False)
        ' 0x1205 resource list: serial, count (DWORD), 28-byte items: channel, start, end (BCD[6]), alarms (8), type, stream, storage, size (DWORD)
        Dim item = Cat({2}, Bcd("251214080000"), Bcd("251214081000"), New Byte(7) {}, {0, 1, 1}, DW(1048576))
        ' The body is answered serial 99, count DWORD 1, and one item of 1 + 6 + 6 + 8 + 3 + 4 =
        ' 28 bytes.
        m.BatchRecData(Frame(&H1205, Sim, 54, Cat(W(99), DW(1), item)), Nothing, Nothing, Nothing, False)

        Dim transmit = CType(got("transmit"), Tuple(Of Integer, Byte()))
        Assert.Equal(&H41, transmit.Item1)
        Assert.Equal(New Byte() {9, 8, 7}, transmit.Item2)
        Assert.Equal("车辆正常", got("zip"))
        ' Both BCD[6] times come back as dates, and the on and off WORDs as counts 12 and 7.
        Assert.Equal(Tuple.Create(New Date(2025, 12, 14, 8, 0, 0), New Date(2025, 12, 14, 9, 0, 0), 12, 7), got("passengers"))
        ' File result byte 0 is raised as 成功_确认, together with the answered serial 321.
        Assert.Equal(Tuple.Create(321, EnumACKResult.成功_确认), got("file"))
        Dim list = CType(got("resources"), List(Of ClassGBVideoResourcesListFormatRet))
        Assert.Equal(1, list.Count)
        Assert.Equal(2, CInt(list(0).logicalChannelID))
        ' The end time of the item is the second BCD time, 08:10.
        Assert.Equal(New Date(2025, 12, 14, 8, 10, 0), list(0).endTime)
        Assert.Equal(1048576UI, list(0).fileSize)
    End Sub

    <Fact>
    Public Sub PhotoUpload_SplitInTwo_ReachesRecTerminalPhotoPacketWhole()
        Dim m = NewManager()
        Dim photos As New List(Of Tuple(Of Byte(), Integer, ClassGBMultiMediaData))
        AddHandler m.recTerminalPhotoPacket, Sub(o, mmb, mc, gps, mmd) photos.Add(Tuple.Create(mmb.MultiMediaData, gps.Lat, mmd))
        ' 0x0801: media id, type 0 (image), format 0 (JPEG), event, channel, the 28-byte position, then the data
        Dim jpeg = Enumerable.Range(0, 1500).Select(Function(k) CByte(k Mod 251)).ToArray
        ' The body is 4 + 4 + 28 + 1500 = 1536 bytes, split 1000 and 536. The bytes cycle through
        ' 0–250, so a dropped or shifted byte would show in the comparison.
        Dim body = Cat(DW(77), {0, 0, 1, 2}, PositionBody(0, 3, 31234567, 121500000), jpeg)
        m.BatchRecData(Frame(&H801, Sim, 60, body.Take(1000).ToArray, total:=2, index:=1), Nothing, Nothing, Nothing, False)
        m.BatchRecData(Frame(&H801, Sim, 61, body.Skip(1000).ToArray, total:=2, index:=2), Nothing, Nothing, Nothing, False)

        Assert.Equal(1, photos.Count)
        ' The raised media data equals the 1500 JPEG bytes exactly, so the 36-byte header is
        ' removed after the two parts are joined.
        Assert.Equal(jpeg, photos(0).Item1)
        Assert.Equal(31234567, photos(0).Item2)
        Assert.Equal(77UI, photos(0).Item3.ID)
    End Sub

    <Fact>
    Public Sub DownlinkCommands_AreBuiltAsTheLayoutSays()
        Using link As New LoopbackLink
            Dim m = NewManager()

            ' A 0x8201 position query goes out with an empty body.
            m.CmdQueryPosition(Sim, link.Itcp, Nothing, Nothing, 0)
            Dim f = link.ReceiveFrames(1).Last
            Assert.Equal(&H8201, f.MsgId)
            Assert.Equal(Sim, f.Sim)
            Assert.Empty(f.Body)

            link.Clear()
            Dim txt As New ClassGBTextMsg With {.TxtMsg = "请注意安全"}
            txt.TxtMsgFlag.终端TTS播报 = EnumGBEnableState.是
            ' With TTS set, the flag byte is 0x08 (bit 3), followed by the GBK text; no answer is
            ' requested.
            m.CmdSendTextMsgToTerminal(txt, Sim, link.Itcp, Nothing, Nothing, 0, EnumGBIsNeedAck.不用确认)
            f = link.ReceiveFrames(1).Last
            Assert.Equal(&H8300, f.MsgId)
            Assert.Equal(Cat({CByte(&H8)}, Gbk("请注意安全")), f.Body)   ' flag bit 3: TTS

            link.Clear()
            Dim photo As New ClassMultiMediaTakePhoto With {.ChannelID = 1, .TakeCmd = 3, .TakeInterval = 10, .SaveFlag = CType(1, GBPlatform.EnumSaveFlag), .Resolution = CType(2, GBPlatform.EnumResolution), .Quality = 5, .Brightness = 128, .Contrast = 64, .Saturateness = 32, .Chroma = 16}
            m.CmdTakePhoto(Sim, link.Itcp, photo, Nothing, Nothing, 0)
            f = link.ReceiveFrames(1).Last
            Assert.Equal(&H8801, f.MsgId)
            ' The body is channel 1, command WORD 3, interval WORD 10, then save flag, resolution,
            ' quality, brightness, contrast, saturation and chroma, one byte each.
            Assert.Equal(Cat({1}, W(3), W(10), {1, 2, 5, 128, 64, 32, 16}), f.Body)

            link.Clear()
            Dim para As New ClassGBTerminalParameterManager
            para.AddParameter(EnumGBTerminalParameterID.心跳发送间隔, 30)
            m.CmdSendTerminalParameterSet(Sim, link.Itcp, para, Nothing, Nothing, 0)
            f = link.ReceiveFrames(1).Last
            Assert.Equal(&H8103, f.MsgId)
            ' The body is parameter count 1, then id DWORD 1 for 心跳发送间隔, value length 4, and DWORD
            ' 30.
            Assert.Equal(Cat({1}, DW(1), {4}, DW(30)), f.Body)   ' count, then id DWORD, length, value

            link.Clear()
            Dim req As New ClassGBAVRealTransReq With {.serverIp = "127.0.0.1", .tcpPort = 7001, .udpPort = 7002, .logicalChannelID = CType(1, EnumGBAVLogicalChannelID), .dataType = CType(0, EnumGBVideoTransDataType), .codeStreamType = CType(1, EnumGBVideoCodeStreamType)}
            m.CmdSendTerminalVideoTransRequest(Sim, link.Itcp, Nothing, Nothing, 0, req)
            f = link.ReceiveFrames(1).Last
            Assert.Equal(&H9101, f.MsgId)
            Assert.Equal(Cat({9}, Text.Encoding.ASCII.GetBytes("127.0.0.1"), W(7001), W(7002), {1, 0, 1}), f.Body)

            link.Clear()
            m.CmdSendTerminalVideoControl(Sim, link.Itcp, Nothing, Nothing, 0, CType(1, EnumGBAVLogicalChannelID), CType(0, EnumGBVideoControlCode), CType(0, EnumGBVideoCloseAVType), CType(1, EnumGBVideoCodeStreamType))
            f = link.ReceiveFrames(1).Last
            Assert.Equal(&H9102, f.MsgId)
            ' The body is four bytes: channel, control code, close type and stream type.
            Assert.Equal(New Byte() {1, 0, 0, 1}, f.Body)
        End Using
    End Sub

    <Fact>
    Public Sub FtpUploadRequest_GoesOutAsTheUploadCommand9206()
        Using link As New LoopbackLink
            Dim m = NewManager()
            Dim upload As New ClassGBAVFtpUpload With {.ip = "127.0.0.1", .port = 21}
            m.CmdSendTerminalVideoFtpFileReq(Sim, link.Itcp, Nothing, Nothing, 0, upload, 0)
            Dim f = link.ReceiveFrames(1).Last
            Assert.Equal(&H9206, f.MsgId)
            ' The body must be exactly what ClassGBAVFtpUpload.ToBytes yields, sent under message
            ' id 0x9206.
            Assert.Equal(upload.ToBytes(), f.Body)
        End Using
    End Sub

    <Fact>
    Public Sub SendCache_ResendsUntilTheGeneralAnswer_ThenDropsTheCommand()
        Using link As New LoopbackLink
            Dim m = NewManager()
            Dim answered As ClassGBNormalAck = Nothing
            AddHandler m.recTerminalNormalAck, Sub(o, mc, na) answered = na

            m.CmdQueryPosition(Sim, link.Itcp, Nothing, Nothing, 0)
            Dim sent = link.ReceiveFrames(1).Single
            ' One unanswered command leaves one entry in the CRC list and one in the send cache
            ' for this SIM.
            Assert.Equal(1, m.GetCrcListCount)
            Assert.Equal(1, m.sendCacheManager.GetCacheCount(Sim))

            ' no answer: the same frame comes again (the retry timer runs every 10 s)
            Dim again = link.ReceiveFrames(2, 15000)
            ' The 15 s wait covers one 10 s retry. The resend is byte-identical to the first
            ' frame, serial included.
            Assert.Equal(2, again.Count)
            Assert.Equal(sent.Raw, again(1).Raw)

            ' the terminal's general answer: serial, answered id, result 0
            m.BatchRecData(Frame(&H1, Sim, 30, Cat(W(sent.Serial), W(&H8201), {0})), link.Itcp, Nothing, Nothing, False)
            ' A general answer naming the sent serial and 0x8201 is raised, and it empties both
            ' the CRC list and the send cache for this SIM.
            Assert.NotNull(answered)
            Assert.Equal(sent.Serial, CInt(answered.SerialNo))
            Assert.Equal(0, m.GetCrcListCount)
            Assert.Equal(0, m.sendCacheManager.GetCacheCount(Sim))
        End Using
    End Sub

    <Fact>
    Public Sub RouteSet_ToAUdpTerminal_SendsEachPacketAfterTheAnswerToTheLast()
        Using terminal As New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Loopback, 0))
            terminal.Client.ReceiveTimeout = 3000
            Dim m = NewManager()
            Dim from As New NetLibrary.UdpClientStateObject With {.REP = CType(terminal.Client.LocalEndPoint, Net.IPEndPoint)}
            from.SetProperty()
            Dim road As New ClassRoad
            road.Add(5, New Date(2025, 12, 14, 8, 0, 0), New Date(2025, 12, 14, 18, 0, 0), New ClassRegionRoadProperty)
            ' The road header of 20 bytes plus 60 points of 18 bytes makes 1100 bytes, which is
            ' too much for one packet.
            For k As Integer = 1 To 60   ' 20 + 60 × 18 bytes: two packets
                road.AddSubItem(k, k, 31.2F + k / 1000.0F, 121.5F, 20, 0, 0, 0, 0, New ClassSubRoadProperty)
            Next
            ' The command goes out through a ClassUdpServer to the terminal's loopback port; no
            ' TCP connection is used.
            m.CmdBatchRoadSet(road, Sim, Nothing, New ClassUdpServer, "127.0.0.1", from.REP.Port)

            Dim first = Jt808.Frames(terminal.Receive(Nothing)).Single
            Assert.Equal(&H8606, first.MsgId)
            Assert.Equal(1, first.Index)
            ' The second packet goes out only after a general answer, arriving from the UDP state
            ' object, names the first packet's serial and 0x8606.
            m.BatchRecData(Frame(&H1, Sim, 31, Cat(W(first.Serial), W(&H8606), {0})), Nothing, from, Nothing, False)
            Dim second = Jt808.Frames(terminal.Receive(Nothing)).Single
            Assert.Equal(&H8606, second.MsgId)
            Assert.Equal(2, second.Index)
            ' The two bodies joined give back road.ToBytes, so the split adds nothing between
            ' packets.
            Assert.Equal(road.ToBytes, Cat(first.Body, second.Body))
        End Using
    End Sub

    <Fact>
    Public Sub Advertisement_InFiveBlocks_EachAnswerSendsTheNextBlock()
        Using link As New LoopbackLink
            Dim m = NewManager()
            ' AMBE content goes in 600-byte blocks: 2500 bytes make five; block 0 goes out at once
            m.CmdSendAdvMsgToTerminal(EnumAdvType.AMBE格式, New String("a"c, 2500), Sim, link.Itcp, Nothing, Nothing, 0, "")
            For k As Byte = 0 To 3
                ' The first call sends block 0 of the five 600-byte blocks that 2500 bytes need
                ' (rounded up from 4.17). Each of these calls reports success for block k and
                ' sends block k + 1.
                m.CmdSendAdvMsgToTerminal(Sim, link.Itcp, Nothing, Nothing, 0, k, EnumACKResult.成功_确认)
            Next
            ' body: type, block count, block index, ...
            Dim blocks = link.ReceiveFrames(5).Select(Function(f) CInt(f.Body(2))).ToArray
            ' Body byte 2 holds the block index, and the blocks must arrive in order 0 to 4.
            Assert.Equal({0, 1, 2, 3, 4}, blocks)
        End Using
    End Sub

    <Fact>
    Public Sub SendCache_HeadIsTheOldestCommand()
        Dim c As New ClassGBsendCacheManager("sendcachehead")
        For serial As UShort = 1 To 3
            c.add(Sim, {CByte(serial)}, serial, &H8201)
            ' The 20 ms pauses keep the three adds apart in time, so serial 1 is the oldest entry.
            Threading.Thread.Sleep(20)
        Next
        Assert.Equal(Of UShort)(1, c.GetHeadCache(Sim).SerialNo)
    End Sub
End Class
