Imports NetLibrary
Imports NetLibrary.Led

''' <summary>
''' Modbus RTU and TCP frames, and the CPower5200 LED card packets.
''' </summary>
Public Class DeviceProtocolTests

    <Fact>
    Public Sub ModbusRtuRequestAndReply()
        Dim m As New ClassModBusManager
        ' Read 10 holding registers from address 0 of unit 1: the CRC is C5 CD, low byte first.
        Assert.Equal(New Byte() {1, 3, 0, 0, 0, &HA, &HC5, &HCD}, m.GetSendBytes(1, EnumModbusFuncCode.读取保持寄存器, 0, 10))
        Assert.Equal(m.GetSendBytes(1, EnumModbusFuncCode.写单寄存器, 1, 0, {0, 3}), ClassModBusManager.GetSendBytesShared(1, EnumModbusFuncCode.写单寄存器, 1, 0, {0, 3}))

        Dim reply = m.GenerateRecBytes(1, EnumModbusFuncCode.读取保持寄存器, 0, {0, &H2A, 1, 0})
        Dim status As Byte() = Nothing
        AddHandler m.RecReadResult, Sub(sender, recData, sensorId, funcCode, count, st) status = st
        Dim sensor As Byte, func As EnumModbusFuncCode
        Assert.True(m.IsModbus(reply, sensor))
        Assert.Equal(New Byte() {4, 0, &H2A, 1, 0}, m.GetDataBody(reply, sensor, func, Nothing))
        Assert.Equal(EnumModbusFuncCode.读取保持寄存器, func)
        Assert.Equal(New Byte() {0, &H2A, 1, 0}, status)

        ' A changed byte fails the CRC.
        reply(4) = 9
        Assert.False(m.IsModbus(reply, sensor))
        Assert.Null(m.GetDataBody(reply, sensor, func, Nothing))
    End Sub

    <Fact>
    Public Sub ModbusRtuRequestWithNoFieldsEndsWithTheCrcOfUnitAndCode()
        ' Report slave ID for unit 1: 01 11 and the CRC over those two bytes, C0 2C.
        Dim m As New ClassModBusManager
        Assert.Equal(New Byte() {1, &H11, &HC0, &H2C}, m.GetSendBytes(1, EnumModbusFuncCode.报告从机标识, 0, 0))
        Assert.Equal(New Byte() {1, &H11, &HC0, &H2C}, ClassModBusManager.GetSendBytesShared(1, EnumModbusFuncCode.报告从机标识, 0, 0))
    End Sub

    <Fact>
    Public Sub ModbusTcpRequestAndReply()
        Dim m As New ClassModBusTcpManager
        Assert.Equal(New Byte() {0, 0, 0, 0, 0, 6, 1, 3, 0, &H10, 0, 2}, m.GetSendBytes(0, 1, EnumModbusFuncCode.读取保持寄存器, &H10, 2))
        Dim ack = m.GetAck(0, 1, EnumModbusFuncCode.读取保持寄存器, {0, &H2A})
        Assert.Equal(New Byte() {0, 0, 0, 0, 0, 5, 1, 3, 2, 0, &H2A}, ack)
        Dim status As Byte() = Nothing
        AddHandler m.RecReadResult, Sub(sender, recData, sensorId, funcCode, count, st, itcp) status = st
        Dim trans, pro As UShort, sensor As Byte, func As EnumModbusFuncCode
        Assert.True(m.IsModbus(ack, sensor))
        Assert.NotNull(m.GetDatabody(ack, trans, pro, sensor, func, Nothing, Nothing))
        Assert.Equal(CByte(1), sensor)
        Assert.Equal(New Byte() {0, &H2A}, status)
        ' A length field longer than the bytes received is refused.
        ack(5) = 9
        Assert.Null(m.GetDatabody(ack, trans, pro, sensor, func, Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub LedNetworkSettingsGoOutAndComeBackOverSerialAndNetwork()
        ' 165 and 174 are the A5 and AE flag bytes, so the serial frame must escape them.
        Dim led As New ClassCPower5200Led
        Dim got As New List(Of String)
        AddHandler led.cpQueryNetCfg, Sub(o, r, src, itcp, ledId, ip, gate, mask, port, netId) got.Add($"{src} {ledId} {ip} {gate} {mask} {port} {netId}")

        Dim serial = led.SetNetworkCft(1, "192.168.165.174", "192.168.165.1", "255.255.255.0", 5200, &HA5AA, True)
        Assert.Equal(&HA5, serial.First())
        Assert.Equal(&HAE, serial.Last())
        Assert.DoesNotContain(CByte(&HA5), serial.Skip(1).Take(serial.Length - 2))
        Assert.DoesNotContain(CByte(&HAE), serial.Skip(1).Take(serial.Length - 2))
        ' Read back as a card's reply, the frame gives the same settings.
        led.BatchRecComm(serial)

        Dim net = led.SetNetworkCft(1, "10.0.0.5", "10.0.0.1", "255.0.0.0", 5200, 7, False, 99)
        Assert.Equal(New Byte() {0, 0, 0, 99}, net.Take(4).ToArray())
        Assert.Equal(net.Length - 8, CInt(ModulePacket.GetShortFromByteArray(net, 4)))
        led.BatchRecNet(net, Nothing)

        Assert.Equal({"串口 0 192.168.165.174 192.168.165.1 255.255.255.0 5200 42410",
                      "网络 99 10.0.0.5 10.0.0.1 255.0.0.0 5200 7"}, got)
    End Sub

    <Fact>
    Public Sub LedSerialReplyKeepsAnAaByteBeforeA0EOr05Byte()
        ' 170 14 and 170 5 are AA 0E and AA 05, escaped as AA 0A 0E and AA 0A 05.
        Dim led As New ClassCPower5200Led
        Dim got As String = Nothing
        AddHandler led.cpQueryNetCfg, Sub(o, r, src, itcp, ledId, ip, gate, mask, port, netId) got = $"{ip} {gate}"
        led.BatchRecComm(led.SetNetworkCft(1, "192.168.170.14", "192.168.170.5", "255.255.255.0", 5200, 7, True))
        Assert.Equal("192.168.170.14 192.168.170.5", got)
    End Sub

    <Fact>
    Public Sub ModbusTcpSlaveIdReplyKeepsItsAdditionalData()
        Dim m As New ClassModBusTcpManager
        Dim extra As New List(Of Byte())
        AddHandler m.RecReadSlaveIdResult, Sub(s, rec, sensor, func, count, slaveId, run, additional, itcp) extra.Add(additional)
        Dim trans, pro As UShort, unit As Byte, code As EnumModbusFuncCode
        ' The byte count covers the slave id and the run indicator: 2 is a reply with no
        ' additional data, 4 one with two bytes of it.
        Assert.NotNull(m.GetDatabody(New Byte() {0, 1, 0, 0, 0, 5, 1, &H11, 2, 7, &HFF}, trans, pro, unit, code, Nothing, Nothing))
        Assert.NotNull(m.GetDatabody(New Byte() {0, 2, 0, 0, 0, 7, 1, &H11, 4, 7, &HFF, &HA, &HB}, trans, pro, unit, code, Nothing, Nothing))
        Assert.Equal({New Byte() {}, New Byte() {&HA, &HB}}, extra)
    End Sub

    <Fact>
    Public Sub LedTextWindowGoesOutAndComesBack()
        ' 12-hour clock, 2-digit year, one line: only bit 1 is set.
        Dim tyl As New StruLedTimeYearLine(True)
        tyl.timeFormat = EnumCPower5200TimeFormat.显示12小时制
        tyl.yearFormat = EnumCPower5200YearFormat.显示2位
        Assert.Equal(CByte(2), tyl.ToByte())

        ' A plain text body read back gives the same text and attach code, also with its top bit set.
        Dim txt As New StruSendTxtToWindowContent With {.userAttchCode = &H80000001UI, .progNo = 2, .winNo = 1, .stayTime = 10, .speed = 5,
                                                        .font = New StruCPower5200LedFont, .align = New StruCPower5200LEDAlign}
        txt.ControlProperty.txtType = EnumLedMsgType.普通文本
        txt.dataStr = "欢迎光临"
        Dim back As New StruSendTxtToWindowContent With {.font = New StruCPower5200LedFont, .align = New StruCPower5200LEDAlign}
        Assert.True(back.FromBytes(DirectCast(txt.ToBytes(), Byte())))
        Assert.Equal("欢迎光临", back.dataStr)
        Assert.Equal(&H80000001UI, back.userAttchCode)

        Dim ret As New StruSendTxtToProgWindowRet
        Assert.True(ret.FromBytes(New Byte() {&HFF, &HFF, &HFF, &HFE, 2, 1, 0}))
        Assert.Equal(&HFFFFFFFEUI, ret.userAttachCode)
    End Sub

    <Fact>
    Public Sub LedVersionReplyGivesEachVersionInItsField()
        ' Reply payload: result, card type 5, app 1.2, logic 3.4, three spare bytes, BIOS 5.6.
        Dim basic As New List(Of Byte) From {&H68, &H32, 1, CByte(EnumCPower52CmdType.查询版本信息), 0, 1, 5, &H12, &H34, 0, 0, 0, &H56}
        Dim sum As Integer = basic.Sum(Function(b) CInt(b))
        basic.AddRange({CByte(sum And &HFF), CByte(sum >> 8)})
        Dim led As New ClassCPower5200Led
        Dim got As String = Nothing
        AddHandler led.cpQueryLedVer, Sub(o, src, itcp, ledId, cardType, appVer, logicVer, biosVer) got = $"{cardType} {appVer} {logicVer} {biosVer}"
        led.BatchRecNet(New Byte() {0, 0, 0, 7, 0, CByte(basic.Count), 0, 0}.Concat(basic).ToArray(), Nothing)
        Assert.Equal("5 1.2 3.4 5.6", got)
    End Sub

    <Fact>
    Public Sub LedProgramTemplateGoesOutAsADisplayCommand()
        Dim led As New ClassCPower5200Led
        Dim model As New StruProgramTemplateText With {.font = New StruCPower5200LedFont, .align = New StruCPower5200LEDAlign}
        Dim net = led.SetProgramModel(New StruColorDepth, 64, 32, New List(Of StruWindow) From {New StruWindow}, New StruSetProgramModelProperty, model, 1, False, 3)
        ' LED id, length and two spare bytes, then 68 32, the card, the display command, and after
        ' its 5 more header bytes the template subcommand.
        Assert.Equal(New Byte() {0, 0, 0, 3}, net.Take(4).ToArray())
        Assert.Equal(net.Length - 8, CInt(ModulePacket.GetShortFromByteArray(net, 4)))
        Assert.Equal(New Byte() {&H68, &H32, 1, CByte(EnumCPower52CmdType.显示命令)}, net.Skip(8).Take(4).ToArray())
        Assert.Equal(CByte(EnumCPowerCCSubCommand.设置节目模板), net(17))
    End Sub

    <Fact>
    Public Sub LedPureTextReadsIntoAPlainStructure()
        Dim txt As New StruPureText With {.speed = 5, .stayTime = 3, .font = New StruCPower5200LedFont, .align = New StruCPower5200LEDAlign, .text = "欢迎光临"}
        Dim back As StruPureText
        Assert.True(back.FromBytes(DirectCast(txt.ToBytes(), Byte())))
        Assert.Equal("欢迎光临", back.text)
        Assert.Equal(CByte(5), back.speed)
    End Sub

    <Fact>
    Public Sub LedTextBodiesReadIntoPlainStructures()
        ' Bodies of zero bytes, each long enough for its structure's header.
        Dim st As StruStaticText, clock As StruLedClockFormat, model As StruProgramTemplateText, txt As StruSendTxtToWindowContent
        Assert.True(st.FromBytes(New Byte(15) {}))
        Assert.True(clock.FromBytes(New Byte(9) {}))
        Assert.True(model.FromBytes(New Byte(15) {}))
        Assert.True(txt.FromBytes(New Byte(16) {}))
    End Sub

    <Fact>
    Public Sub CommandsDoNotReturnTheLastReplyAgain()
        Using cmd As New ClassSendCmdSync("13800000000", "1", Nothing, 200)
            Dim timeOuts As Integer = 0
            AddHandler cmd.TimeOut, Sub(sender, g, d, sensor, remove, tag) timeOuts += 1
            cmd.RecSensorData("1", "13800000000", "开门成功", False)
            Assert.Equal("粤A12345 开门成功", cmd.SendCmd("13800000000", "1", "粤A12345"))
            ' No reply comes to the second command, so it times out.
            Assert.Equal("粤A12345 发送失败", cmd.SendCmd("13800000000", "1", "粤A12345"))
            Assert.Equal(1, timeOuts)
        End Using
        Using cmd As New ClassSendCmdASync(60000)
            cmd.SendCmd("13800000000", "1", "粤A12345")
            cmd.RecSensorData("1", "13800000000", "开门成功", False)
            Assert.True(cmd.hasRecResult)
            Assert.Equal("粤A12345 发送失败", cmd.SendCmd("13800000000", "1", "粤A12345"))
            Assert.False(cmd.hasRecResult)
        End Using
    End Sub
End Class
