Imports System.Net
Imports System.Net.Sockets
Imports WindowsControlLibrary

''' <summary>
''' The app UDP gateway (ClassAppCommServer): 7D 7D, serial WORD, command, user type, device
''' type, id length, id, content length WORD, content, one spare byte, 7E 7E. The test plays the
''' app on one UDP socket and the host on another: the host hands each datagram to BatchRec and
''' sends what NeedSendToTerminal gives it.
''' </summary>
Public Class AppCommServerTests
    Const Imei As String = "860000000000001"

    Private Shared Function AppPacket(serial As Integer, cmd As EnumAppUdpCmd, content As Byte()) As Byte()
        Dim id = Text.Encoding.ASCII.GetBytes(Imei)
        Return Cat({&H7D, &H7D}, W(serial), {CByte(cmd), CByte(EnumClientUserType.汇联出租车), CByte(EnumAccessDeviceType.网约车安卓司机端), CByte(id.Length)}, id, W(content.Length), content, {0, &H7E, &H7E})
    End Function

    Private Shared Function Parse(p As Byte()) As Tuple(Of Integer, EnumAppUdpCmd, String, Byte())
        Dim idLen = p(7)
        Dim contentLen = p(8 + idLen) * 256 + p(9 + idLen)
        Return Tuple.Create(p(2) * 256 + p(3), CType(p(4), EnumAppUdpCmd), Text.Encoding.ASCII.GetString(p, 8, idLen), p.Skip(10 + idLen).Take(contentLen).ToArray)
    End Function

    <Fact>
    Public Sub PositionHeartbeatAndSubCommand_OverLoopbackUdp()
        Using app As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0)), host As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            app.Client.ReceiveTimeout = 3000
            Dim server As New ClassAppCommServer(False)
            Dim pos As ClassSendMsg = Nothing
            Dim ack As UShort = 0
            AddHandler server.RecPosition, Sub(s, sm, aub, dst, dstType, sn) pos = sm
            AddHandler server.RecClientAck, Sub(s, c, serial, aub) ack = serial
            AddHandler server.NeedSendToTerminal, Sub(s, ip, port, bytes) host.Send(bytes, bytes.Length, ip, port)
            Dim hostPass = Sub()
                               Dim from As New IPEndPoint(IPAddress.Any, 0)
                               Dim data = host.Receive(from)
                               Dim u As New NetLibrary.UdpClientStateObject With {.REP = from}
                               u.SetProperty()
                               server.BatchRec(data, u)
                           End Sub
            Dim hostEp = CType(host.Client.LocalEndPoint, IPEndPoint)

            ' position: BCD time (7), BCD lng and lat (4, 1e-5 degree), BCD speed (2, 0.1 km/h), altitude, valid, direction, load, voltage (0.01 V)
            Dim body = Cat(Bcd("20251214103055"), Bcd("11325000"), Bcd("02250000"), Bcd("0605"), W(12), {1}, W(90), {0}, {123})
            Dim p = AppPacket(5, EnumAppUdpCmd.上传定位信息, body)
            app.Send(p, p.Length, hostEp)
            hostPass()
            Assert.NotNull(pos)
            Assert.Equal(Imei, pos.MyTerminalID)
            Assert.Equal(New Date(2025, 12, 14, 10, 30, 55), pos.MyRecDate)
            Assert.Equal(113.25, pos.MyRecLongtitude, 6)
            Assert.Equal(22.5, pos.MyRecLatitude, 6)
            Assert.Equal(60.0F, pos.MyRecSpeed)
            Assert.Equal(Of Short)(90, pos.MyRecAngel)
            Dim answer = Parse(app.Receive(Nothing))
            Assert.Equal(EnumAppUdpCmd.上传定位信息应答, answer.Item2)
            Assert.Equal(Cat(W(5), {1}), answer.Item4)              ' answered serial, success

            Dim hb = AppPacket(6, EnumAppUdpCmd.心跳, New Byte() {})
            app.Send(hb, hb.Length, hostEp)
            hostPass()
            answer = Parse(app.Receive(Nothing))
            Assert.Equal(EnumAppUdpCmd.心跳应答, answer.Item2)
            Assert.Equal(Cat(W(6), {1}), answer.Item4)

            ' a sub-command for the app (known since its position came in), then its answer
            server.SendAppUdpSubCmd(CType(3, EnumAppUdpSubCmd), Imei, EnumAccessDeviceType.网约车安卓司机端, EnumClientUserType.汇联出租车, "open")
            Dim cmd = Parse(app.Receive(Nothing))
            Assert.Equal(EnumAppUdpCmd.下发命令信息, cmd.Item2)
            Assert.Equal(Imei, cmd.Item3)
            Assert.Equal(Cat(W(3), Text.Encoding.ASCII.GetBytes("open")), cmd.Item4)
            Dim cmdAck = AppPacket(7, EnumAppUdpCmd.下发命令信息应答, W(cmd.Item1))
            app.Send(cmdAck, cmdAck.Length, hostEp)
            hostPass()
            Assert.Equal(CUShort(cmd.Item1), ack)
        End Using
    End Sub
End Class
