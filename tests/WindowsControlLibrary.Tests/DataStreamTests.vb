Imports System.Text
Imports WindowsControlLibrary

Public Class DataStreamTests
    <Fact>
    Public Sub MyDataManager_SplitsTheSemicolonStream_AcrossReads_AndPicksOutHeartbeats()
        Dim m As New ClassMyDataManager
        Dim cmds As New List(Of String)
        Dim hearts As New List(Of String)
        AddHandler m.RecNormalCmd, Sub(s, str, tcp) cmds.Add(str)
        AddHandler m.RecHeart, Sub(s, str, tcp) hearts.Add(str)
        Using tcp As New NetLibrary.TITCP()
            ' The first read holds no semicolon, so no command is complete yet and none may be
            ' raised; the bytes are held for the next read.
            m.BatchRecData(Encoding.Default.GetBytes("cmdgps,1,2"), tcp, False)
            Assert.Empty(cmds)
            ' This read finishes the held text as cmdgps,1,2,3, yields a heartbeat and cmdx,9, and
            ' leaves cmdy waiting for the rest of its command.
            m.BatchRecData(Encoding.Default.GetBytes(",3;cmdhrt,77;cmdx,9;cmdy"), tcp, False)
            m.BatchRecData(Encoding.Default.GetBytes(",8;"), tcp, False)
        End Using
        Assert.Equal(New String() {"cmdgps,1,2,3", "cmdx,9", "cmdy,8"}, cmds.ToArray())
        ' Normal commands arrive without their semicolon, but the heartbeat keeps it.
        Assert.Equal(New String() {"cmdhrt,77;"}, hearts.ToArray())
    End Sub

    <Fact>
    Public Sub Camera_JoinsThePhotoPackets_KeepingAWholeLastPacketThatHasNoEndMarker()
        Using c As New ClassCamera
            ' The second packet has no end marker, yet all eight bytes must come back in packet
            ' order.
            c.BatchPhotoPack(0, New Byte() {&HFF, &HD8, 1, 2})
            c.BatchPhotoPack(1, New Byte() {3, 4, 5, 6})
            Assert.Equal(New Byte() {&HFF, &HD8, 1, 2, 3, 4, 5, 6}, c.GetEntirePhotoData())
        End Using
    End Sub

    <Fact>
    Public Sub I2Manager_HandsOnAPayloadThatHoldsAComma_Whole()
        Dim m As New ClassI2Manager
        Dim got As Byte() = Nothing
        AddHandler m.recI2TransMitData, Sub(o, tid, content) got = content
        ' The payload A,B comes after a field holding 3; cutting the frame at every comma would
        ' give only A.
        Dim frame = Encoding.ASCII.GetBytes("*HQ,1234,I2,120000,T5,1,3,A,B#")
        m.BatchRecI2(Encoding.ASCII.GetString(frame), frame, Nothing)
        Assert.Equal(Encoding.ASCII.GetBytes("A,B"), got)
    End Sub

    <Fact>
    Public Sub PhotoReturn_FirstPacketWith3BHead_KeepsItsLastByteAndReadsTheFieldsAfterIt()
        Dim time As New DateTime(2024, 3, 1, 9, 30, 0)
        Dim packet As New List(Of Byte)
        packet.AddRange(Encoding.Default.GetBytes("13800000001"))
        packet.AddRange(New Byte(3) {})
        packet.AddRange({1, 2})
        packet.AddRange(BitConverter.GetBytes(CUShort(0)))
        packet.AddRange(BitConverter.GetBytes(CUShort(4)))
        ' The expected data drops the leading 0x3B for FF D8 and keeps all three bytes after it,
        ' the last 0x10 included, so four data bytes become five.
        packet.AddRange({&H3B, &HE0, &H0, &H10})
        packet.AddRange(BitConverter.GetBytes(120.5F))
        packet.AddRange(BitConverter.GetBytes(30.25F))
        packet.AddRange(BitConverter.GetBytes(CUShort(60)))
        packet.AddRange(BitConverter.GetBytes(time.ToBinary()))
        Dim pr As New ClassPhotoReturn
        Assert.True(pr.GetUnCodePhotoClass(packet.ToArray()))
        Assert.Equal(New Byte() {&HFF, &HD8, &HE0, &H0, &H10}, pr.PackData)
        Assert.Equal(120.5D, pr.Lng)
        Assert.Equal(30.25D, pr.Lat)
        Assert.Equal(60, CInt(pr.Speed))
        Assert.Equal(time, pr.SystemTime)
    End Sub
End Class
