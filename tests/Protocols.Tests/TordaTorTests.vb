Imports System.Net
Imports System.Net.Sockets
Imports WindowsControlLibrary
Imports WindowsControlLibrary.TordaTor

''' <summary>
''' The TordaTor terminal protocol: frames are head (55 7A up, AA 75 down), command, body length
''' WORD, result byte, body, XOR of all bytes before the check byte.
''' </summary>
Public Class TordaTorTests
    Const Tid As String = "JET00000000000000001"

    ''' <summary>
    ''' The check byte starts at 0 and takes the XOR of every byte before it. Down(&amp;HFF, {}) is
    ''' AA 75 FF 00 00 00 followed by AA xor 75 xor FF = 20.
    ''' </summary>
    Private Shared Function Down(cmd As Byte, body As Byte()) As Byte()
        Dim f = Cat({&HAA, &H75, cmd}, W(body.Length), {0}, body, {0})
        For i As Integer = 0 To f.Length - 2
            f(f.Length - 1) = f(f.Length - 1) Xor f(i)
        Next
        Return f
    End Function

    <Fact>
    Public Sub TerminalRegisterAndPosition_AreParsedByTheServerSide()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        ' The terminal object connects as it is made, so a listener must be open on its port until
        ' construction ends.
        listener.Start()
        ' the terminal side connects to its server as it is made
        Dim terminal As New ClassJetTerminalProtocol(Tid, "127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
        listener.Stop()
        Using link As New LoopbackLink
            Dim server As New ClassJetProtocol
            Dim pos As ClassSendMsg = Nothing
            AddHandler server.RecPosPacket, Sub(s, cmd, sm, data) pos = sm

            ' Registration ties the link's connection to the terminal id. Later position frames
            ' are attributed by that connection.
            server.BatchRec(terminal.EscapBasicPakcet(EnumCommand.设备注册包, terminal.GenerateRegisterPacket), link.Itcp)
            Assert.Equal(Tid, server.terminalManager.GetTid(link.Itcp))

            server.BatchRec(terminal.GeneratePos(113.25, 36.5, 10, 10), link.Itcp)
            Assert.NotNull(pos)
            Assert.Equal(Tid, pos.MyTerminalID)
            Assert.Equal(113.25, pos.MyRecLongtitude, 6)
            Assert.Equal(36.5, pos.MyRecLatitude, 6)
            Assert.Equal(Of Short)(10, pos.MyRecAngel)
            Assert.Equal(10.0F, pos.MyRecSpeed)
            Assert.Equal(CommonDll.EnumIsPowerOn.点火, pos.IsPowerOn)
            Assert.Equal(CommonDll.EnumIsValideGps.高精度, pos.IsValideGpsInfo)
            ' The position time is taken as the current time, within a minute.
            Assert.True(Math.Abs((Now - pos.MyRecDate).TotalMinutes) < 1)
        End Using
    End Sub

    <Fact>
    Public Sub PositionFromAnUnregisteredTerminal_IsAnsweredWithARegisterRequest()
        Using link As New LoopbackLink
            Dim server As New ClassJetProtocol
            Dim raised As Boolean = False
            AddHandler server.RecPosPacket, Sub(s, cmd, sm, data) raised = True
            ' An uplink position frame (command 25) with a three-byte body, checked the same way
            ' as downlink frames.
            Dim pos = Cat({&H55, &H7A, &H25}, W(3), {0}, {1, 1, 1}, {0})
            For i As Integer = 0 To pos.Length - 2
                pos(pos.Length - 1) = pos(pos.Length - 1) Xor pos(i)
            Next
            server.BatchRec(pos, link.Itcp)
            ' Seven bytes is a frame with an empty body: 2 head, command, 2 length, result and
            ' check.
            Assert.Equal(Down(&H14, New Byte() {}), link.Receive(7))
        End Using
    End Sub

    <Fact>
    Public Sub ServerCommands_AreFramedAsTheLayoutSays()
        Dim server As New ClassJetProtocol
        Assert.Equal(Down(&HBC, {&H60, 1}), server.CutOil(True))
        Assert.Equal(Down(&HBC, {&H60, 0}), server.CutOil(False))
        Assert.Equal(Down(&H33, {80, 10}), server.SetOverSpeed(80, 10))
        Assert.Equal(Down(&HFF, New Byte() {}), server.ResetTerminal())
        ' IP (4), port WORD, APN text in a 26-byte body
        Dim apn = Text.Encoding.ASCII.GetBytes("cmnet")
        ' The 26-byte body is 4 IP bytes, 2 port bytes, 5 APN bytes and 15 zero bytes of padding.
        Assert.Equal(Down(&H36, Cat({127, 0, 0, 1}, W(9000), apn, New Byte(26 - 6 - apn.Length - 1) {})), server.ModifyIPPort("127.0.0.1", 9000, "cmnet"))
        ' text as UTF-16 big endian in a 140-byte body
        Dim txt = Text.Encoding.BigEndianUnicode.GetBytes("到站")
        ' The 4 bytes of "到站" are padded with 136 zero bytes.
        Assert.Equal(Down(&HB, Cat(txt, New Byte(140 - txt.Length - 1) {})), server.SendTxt("到站"))
    End Sub
End Class
