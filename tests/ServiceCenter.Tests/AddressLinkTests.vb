Imports System.Net.Sockets
Imports WindowsControlLibrary

''' <summary>
''' The address link as FrmGisClientNew joins it: ClassAddrReq framed by ClassPacketManager.GetEscap goes
''' to the service center stand-in, and the framed ClassAddrRsp answers are taken out with BatchRecData.
''' </summary>
Public Class AddressLinkTests
    <Fact>
    Public Sub EachAddressRequestGetsTheNearestPlaceFramed()
        Using center As New StandInCenter(), client As New TcpClient("127.0.0.1", center.Port)
            Dim frames As New ClassPacketManager
            ' Two requests in one write: the manual locate near 国贸, and a report point in 上海 whose
            ' socket id holds the four framing bytes, which must come back as they went.
            Dim locate As New ClassAddrReq With {.AddrCmd = EnumAddrCmd.请求地址, .CmdSrc = EnumAddrReqCmdSrc.手动定位, .VehicleNo = "京A00001", .Lng = 116.455F, .Lat = 39.91F, .SocketID = -1, .IndexID = -1}
            Dim report As New ClassAddrReq With {.AddrCmd = EnumAddrCmd.请求地址, .CmdSrc = EnumAddrReqCmdSrc.统计报表, .Lng = 121.51F, .Lat = 31.24F, .SocketID = &H5D5B5A5E, .IndexID = 3}
            Dim sent = frames.GetEscap(locate.ToBytes()).Concat(frames.GetEscap(report.ToBytes())).ToArray()
            client.GetStream().Write(sent, 0, sent.Length)

            Dim answers As New List(Of ClassAddrRsp)
            AddHandler frames.RecEntireData, Sub(s, b, t)
                                                 Dim rsp As New ClassAddrRsp
                                                 If rsp.FromBytes(b) Then answers.Add(rsp)
                                             End Sub
            Dim received As New List(Of Byte)
            Dim buffer(4095) As Byte
            client.ReceiveTimeout = 30000
            Do While received.Where(Function(b) b = ClassPacketManager.PlatFormFlag.platEndFlag).Count() < 2
                Dim n As Integer = client.GetStream().Read(buffer, 0, buffer.Length)
                If n <= 0 Then Exit Do
                received.AddRange(buffer.Take(n))
            Loop
            frames.BatchRecData(received.ToArray(), Nothing)

            Assert.Equal(2, answers.Count)
            Assert.Equal(EnumAddrCmd.返回地址请求结果, answers(0).AddrCmd)
            Assert.Equal(EnumAddrReqCmdSrc.手动定位, answers(0).CmdSrc)
            Assert.Equal("京A00001", answers(0).VehicleNo)
            Assert.Equal(EnumAddrResult.有, answers(0).AddrResult)
            Assert.Equal("北京市朝阳区国贸", answers(0).Addr)
            Assert.Equal(EnumAddrReqCmdSrc.统计报表, answers(1).CmdSrc)
            Assert.Equal(3, answers(1).IndexID)
            Assert.Equal(&H5D5B5A5E, answers(1).SocketID)
            Assert.Equal(121.51F, answers(1).Lng)
            Assert.Equal("上海市浦东新区陆家嘴", answers(1).Addr)
        End Using
    End Sub
End Class
