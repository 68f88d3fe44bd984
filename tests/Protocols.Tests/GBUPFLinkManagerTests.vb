Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform

''' <summary>
''' The lower platform's side of the JT/T 809-style platform link (ClassGBUPFLinkManager) against
''' the test playing the upper platform over loopback TCP.
''' </summary>
Public Class GBUPFLinkManagerTests
    ''' <summary>
    ''' Centre id passed to the manager and expected back in the header of every frame it sends, as
    ''' the login test checks.
    ''' </summary>
    Const CenterId As UInteger = 30001

    Private Shared Function Text(s As String, len As Integer) As Byte()
        Dim b = Gbk(s)
        Array.Resize(b, len)
        Return b
    End Function

    <Fact>
    Public Sub Login_RequestIsFramedAsTheLayoutSays_AndTheAnswerIsRaised()
        Using link As New LoopbackLink
            Dim m As New ClassGBUPFLinkManager(CenterId, 0)
            Dim ok As Boolean = False
            ' The assert right after BatchRecMsg relies on this handler running before that call
            ' returns.
            AddHandler m.RecUP_CONNECT_RSP_OK, Sub(s, mc) ok = True
            m.Batch_Send_UP_Connect_Req(12345, "pass1234", "127.0.0.1", 9001, link.Itcp, False)

            ' 1 start flag + 22 header + 46 body (4 + 8 + 32 + 2) + 2 CRC + 1 end flag; escaping
            ' can only add bytes, so this is a floor, and Single demands exactly one frame.
            Dim req = Jt809.Frames(link.Receive(1 + 22 + 46 + 3)).Single
            Assert.True(req.CrcOk)
            Assert.Equal(&H1001, req.MsgId)
            Assert.Equal(CLng(CenterId), req.CenterId)
            ' The length field counts the whole unescaped frame, flags included: 1 + 22 + 46 + 2 +
            ' 1 = 72.
            Assert.Equal(1L + 22 + 46 + 2 + 1, req.Length)
            ' user id, password (8), down-link IP (32), down-link port
            Assert.Equal(Cat(DW(12345), Text("pass1234", 8), Text("127.0.0.1", 32), W(9001)), req.Body)

            ' the answer: result 0 (success), verify code
            m.BatchRecMsg(Jt809.Frame(&H1002, 1, CenterId, Cat({0}, DW(&H1234))), link.Itcp, False, "main")
            Assert.True(ok)
        End Using
    End Sub

    <Fact>
    Public Sub LinkTest_RequestAndTheUpperPlatformsRequestOnTheSlaveLink_AreAnswered()
        Using main As New LoopbackLink, slave As New LoopbackLink
            Dim m As New ClassGBUPFLinkManager(CenterId, 0)
            ' Both links are registered first so that an answer can go back on the link the
            ' request came in on.
            m.SetMainLinkTcp(main.Itcp)
            m.SetSlaveLinkTcp(slave.Itcp)
            m.Batch_Send_Up_Linktest_Req(main.Itcp)
            ' 26 = 1 + 22 + 0 + 3, the size of a frame with an empty body.
            Dim req = Jt809.Frames(main.Receive(26)).Single
            Assert.Equal(&H1005, req.MsgId)
            Assert.Empty(req.Body)

            ' The upper platform's link test arrives on the slave link, so the 0x9006 answer must
            ' be read from the slave socket, not the main one.
            m.BatchRecMsg(Jt809.Frame(&H9005, 2, CenterId, New Byte() {}), slave.Itcp, False, "slave")
            Dim rsp = Jt809.Frames(slave.Receive(26)).Single
            Assert.True(rsp.CrcOk)
            Assert.Equal(&H9006, rsp.MsgId)
        End Using
    End Sub

    ''' <summary>
    ''' 36 bytes: 8 for flag and time, 4 + 4 for coordinates scaled by 1e6 (113.25 gives 113250000),
    ''' 2 + 2 for speeds, 4 for mileage, 2 + 2 for direction and altitude, and 4 + 4 for state and
    ''' alarm.
    ''' </summary>
    Private Shared Function Gnss(lng As Double, lat As Double) As Byte()
        ' encrypt flag, day, month, year (2), h, m, s, lon, lat (1e-6), speed, recorder speed, mileage, direction, altitude, state, alarm
        Return Cat({0, 14, 12}, W(2025), {10, 30, 55}, DW(CLng(lng * 1000000.0)), DW(CLng(lat * 1000000.0)), W(60), W(58), DW(123456), W(90), W(15), DW(3), DW(2))
    End Function

    <Fact>
    Public Sub PositionForward_IsAnExgMessageWithTheGnssRecord()
        Using link As New LoopbackLink
            Dim m As New ClassGBUPFLinkManager(CenterId, 0)
            ' 113.25 and 22.5 are exact in binary, so the Single values scale by 1e6 to the same
            ' integers Gnss writes.
            Dim g As New ClassGBPlatformGNSSData With {.RecDate = New Date(2025, 12, 14, 10, 30, 55), .lng = 113.25F, .Lat = 22.5F,
                .Vec1 = 60, .Vec2 = 58, .Vec3 = 123456, .Direction = 90, .Altitude = 15, .VehicleState = 3, .AlarmState = 2}
            m.Batch_Send_up_exg_msg_real_location("粤B12345", CType(2, NetLibrary.ModuleEnum.EnumPlateColor), link.Itcp, g, False)

            ' The body is plate 21 + colour 1 + sub type 2 + sub length 4 = 28 bytes, then the
            ' 36-byte record.
            Dim f = Jt809.Frames(link.Receive(1 + 22 + 28 + 36 + 3)).Single
            Assert.True(f.CrcOk)
            Assert.Equal(&H1200, f.MsgId)
            ' plate (21), colour, sub type 0x1202, sub-body length, GNSS record (36)
            Assert.Equal(Cat(Text("粤B12345", 21), {2}, W(&H1202), DW(36), Gnss(113.25, 22.5)), f.Body)
        End Using
    End Sub

    <Fact>
    Public Sub EncryptedBody_FromTheUpperPlatform_IsDecryptedBefore_Parsing()
        Using link As New LoopbackLink
            Dim m As New ClassGBUPFLinkManager(CenterId, 0)
            Dim got As ClassGBPlatformGNSSData = Nothing
            Dim vno As String = Nothing
            AddHandler m.RecDOWN_EXG_MSG_CAR_LOCATION, Sub(s, mc, dat, d)
                                                          got = d
                                                          vno = dat.VehicleNo
                                                      End Sub
            Dim body = Cat(Text("粤B12345", 21), {2}, W(&H9202), DW(36), Gnss(114.5, 30.25))
            ' Scrambles the body with key 987654321 and sets the header's encryption flag to 1.
            Dim frame = Jt809.Frame(&H9200, 3, CenterId, body, encryptKey:=987654321UI, encrypted:=True)
            ' Offset 23 is where the body starts after the 5B flag and the 22-byte header.
            Assert.False(frame.Skip(23).Take(21).SequenceEqual(Text("粤B12345", 21)))   ' the plate does not travel in clear
            m.BatchRecMsg(frame, link.Itcp, False, "main")

            Assert.NotNull(got)
            Assert.Equal("粤B12345", vno)
            ' The third argument compares to 5 decimal places, which absorbs the Single rounding
            ' of the decoded coordinates.
            Assert.Equal(114.5, got.lng, 5)
            Assert.Equal(30.25, got.Lat, 5)
            Assert.Equal(Of UShort)(60, got.Vec1)
            Assert.Equal(New Date(2025, 12, 14, 10, 30, 55), got.RecDate)
        End Using
    End Sub

    <Fact>
    Public Sub SlaveLinkLogin_WithAVerifyCodeAboveInt32Max_IsAccepted()
        Using main As New LoopbackLink, slave As New LoopbackLink
            Dim m As New ClassGBUPFLinkManager(CenterId, 0)
            ' 3000000000 is above Int32.MaxValue (2147483647), so the verify code only matches if
            ' it is kept and compared as an unsigned 32-bit value.
            m.Init(main.Itcp, slave.Itcp, 3000000000UI, Nothing, Nothing, "", "", 0, False)
            ' DOWN_CONNECT_REQ carries the verify code the lower platform handed out
            m.BatchRecMsg(Jt809.Frame(&H9001, 4, CenterId, DW(3000000000L)), slave.Itcp, False, "slave")
            ' 27 = 1 + 22 + 1 + 3, a frame with a one-byte result body.
            Dim rsp = Jt809.Frames(slave.Receive(27)).Single
            Assert.Equal(&H9002, rsp.MsgId)
            Assert.Equal(New Byte() {0}, rsp.Body)   ' 0: success
        End Using
    End Sub
End Class
