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
End Class
