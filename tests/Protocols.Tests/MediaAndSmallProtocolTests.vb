Imports System.Threading
Imports System.Xml.Linq
Imports WindowsControlLibrary
Imports WindowsControlLibrary.GBPlatform
Imports WindowsControlLibrary.RTP
Imports WindowsControlLibrary.RTCP

''' <summary>
''' JT/T 1078-style RTP (frames joined per terminal and channel, H.264 NAL units out), RTCP
''' reports, the JT606 sensor command frame and the fire-brigade XML made from a GPS record.
''' </summary>
Public Class MediaAndSmallProtocolTests
    ''' <summary>
    ''' One 1078 RTP packet: 30 31 63 64, V/P/X/CC, M/PT, seq WORD, BCD[6] SIM, channel, data type
    ''' (high nibble) and split flag (low nibble), timestamp (8), last I-frame and last frame
    ''' intervals (video only), body length WORD, body.
    ''' </summary>
    Private Shared Function RtpPacket(seq As Integer, sim As String, channel As Byte, dataType As Integer, split As Integer, body As Byte()) As Byte()
        ' 0x81 gives V=2 and CC=1; 0x62 gives M=0 and PT=98. The packet is 30 bytes plus the body,
        ' so a 3-byte body makes 33. The type/split byte packs both values: data type 0 with split
        ' 2 gives 0x02.
        Return Cat({&H30, &H31, &H63, &H64, &H81, &H62}, W(seq), Bcd(sim), {channel, CByte(dataType * 16 + split)},
                   {0, 0, 0, 0, 0, 0, 1, 0}, W(40), W(40), W(body.Length), body)
    End Function

    <Fact>
    Public Sub Rtp_PacketsFromAStreamAreParsed_CarriedOverReads_AndOrderedBySequenceInTheCache()
        Dim manager As New ClassRTPGBManager
        Dim cache As New ClassRtpCacheManager
        Dim got As New List(Of ClassRTPGB)
        ' recEntireRtp fires once per complete packet; feeding the cache from here is what later
        ' triggers recRtpEvent.
        AddHandler manager.recEntireRtp, Sub(s, rtp, itcp)
                                             got.Add(rtp)
                                             cache.Add(rtp)
                                         End Sub
        Dim frames As Queue(Of ClassRTPGB) = Nothing
        Dim done As New ManualResetEventSlim
        ' The queue is handed over through the event; done.Wait lets the event arrive later or on
        ' another thread.
        AddHandler cache.recRtpEvent, Sub(s, q, sim, channel, flag)
                                          frames = q
                                          done.Set()
                                      End Sub
        ' three video packets of channel 2, sent in the order 3, 1, 2, the third cut across two reads
        Dim p3 = RtpPacket(3, "013912345678", 2, 0, 2, {&H65, 3, 3})
        ' Arrival order is 3, 1, 2, and the split flags are 1 on seq 1, 3 on seq 2 and 2 on seq 3,
        ' so the cache has to order the packets by sequence, not by arrival.
        Dim p1 = RtpPacket(1, "013912345678", 2, 0, 1, {&H65, 1, 1})
        Dim p2 = RtpPacket(2, "013912345678", 2, 0, 3, {&H65, 2, 2})
        Dim stream = Cat(p3, p1, p2)
        Using link As New LoopbackLink
            Dim state As New NetLibrary.TcpClientConnState With {.Itcp = link.Itcp}
            ' The first read carries p3 and p1 whole (33 bytes each) but only 28 of p2's 33, so
            ' two packets come out and the 28 bytes must be held for the next read.
            manager.BatchRecVideoServerData(state, stream.Take(stream.Length - 5).ToArray)
            Assert.Equal(2, got.Count)
            ' The last 5 bytes complete p2 from the bytes held over.
            manager.BatchRecVideoServerData(state, stream.Skip(stream.Length - 5).ToArray)
        End Using

        Assert.Equal(3, got.Count)
        Assert.Equal("013912345678", got(0).simCard)
        Assert.Equal(2, CInt(got(0).logicalChannelID))
        Assert.Equal(EnumGBVideoDataType.视频I帧, got(0).dataType)
        ' got is in arrival order, so index 2 is sequence 2.
        Assert.Equal(New Byte() {&H65, 2, 2}, got(2).dataBody)
        Assert.True(done.Wait(5000))
        Assert.Equal(New Integer() {1, 2, 3}, frames.Select(Function(r) CInt(r.packetSeq)).ToArray)
    End Sub

    <Fact>
    Public Sub Rtp_PacketCutRightAfterItsFirst15Bytes_IsParsedWhenTheRestArrives()
        Dim manager As New ClassRTPGBManager
        Dim got As New List(Of ClassRTPGB)
        AddHandler manager.recEntireRtp, Sub(s, rtp, itcp) got.Add(rtp)
        Dim p = RtpPacket(7, "013912345678", 1, 0, 0, {&H65, 7, 7})
        Using link As New LoopbackLink
            Dim state As New NetLibrary.TcpClientConnState With {.Itcp = link.Itcp}
            ' 15 bytes end just after the channel byte, before the data type, timestamp and length
            ' fields.
            manager.BatchRecVideoServerData(state, p.Take(15).ToArray)
            manager.BatchRecVideoServerData(state, p.Skip(15).ToArray)
        End Using
        Assert.Equal(7, CInt(got.Single().packetSeq))
    End Sub

    <Fact>
    Public Sub RtpCache_ABatchAcrossTheSequenceWrap_KeepsTheStreamOrder()
        Dim cache As New ClassRtpCacheManager
        Dim frames As Queue(Of ClassRTPGB) = Nothing
        Dim done As New ManualResetEventSlim
        AddHandler cache.recRtpEvent, Sub(s, q, sim, channel, flag)
                                          frames = q
                                          done.Set()
                                      End Sub
        ' 65535 is followed by 0, so the order must follow the stream across the wrap rather than
        ' a plain numeric sort.
        For Each seq In {65534, 65535, 0, 1}
            cache.Add(New ClassRTPGB With {.packetSeq = CUShort(seq), .simCard = "013912345678", .logicalChannelID = 1})
        Next
        Assert.True(done.Wait(5000))
        Assert.Equal(New Integer() {65534, 65535, 0, 1}, frames.Select(Function(r) CInt(r.packetSeq)).ToArray)
    End Sub

    <Fact>
    Public Sub RtpDecodeH264_SingleNalUnit_GetsTheStartCode()
        ' 0x65 has NAL type 5, a single unit, which only gains the 00 00 01 start code.
        Dim rtp As New ClassRTPGB With {.dataBody = {&H65, &H88, &H84, 0}}
        Dim nal As Byte() = Nothing
        Dim what = New RtpDecode2H264().BatchRec(rtp, nal)
        Assert.Equal(New Byte() {0, 0, 1, &H65, &H88, &H84, 0}, nal)
        Assert.Contains("单包", what)
    End Sub

    <Fact>
    Public Sub RtpDecodeH264_FuAPair_GivesTheNalUnit()
        ' FU indicator 7C = F 0, NRI 3, type 28 (FU-A); FU headers 85 (S, type 5) and 45 (E, type 5):
        ' the NAL header is 0 << 7 Or 3 << 5 Or 5 = 65.
        Dim decoder As New RtpDecode2H264
        Dim first As Byte() = Nothing, last As Byte() = Nothing
        ' The rebuilt NAL header is (7C And E0) Or (85 And 1F) = 60 Or 05 = 65. The first fragment
        ' yields the start code, that header and its payload; the last fragment yields only its
        ' payload.
        Dim what = decoder.BatchRec(New ClassRTPGB With {.dataBody = {&H7C, &H85, &H88, &H84}, .splitFlag = EnumGBVideoSplitFlag.分包处理时第一个包}, first)
        decoder.BatchRec(New ClassRTPGB With {.dataBody = {&H7C, &H45, &H21, &HF0}, .splitFlag = EnumGBVideoSplitFlag.分包处理时最后一个包}, last)
        Assert.Equal(New Byte() {0, 0, 1, &H65, &H88, &H84, &H21, &HF0}, first.Concat(last).ToArray)
        Assert.Contains("FU-A", what)
    End Sub

    <Fact>
    Public Sub RtpDecodeH264_StapA_GivesEachNalUnitWithAStartCode()
        ' STAP-A header 78 (NRI 3, type 24), then per unit a 16-bit size, high byte first, and the unit
        Dim nal As Byte() = Nothing
        ' The units are 2 bytes (67 42) and 1 byte (68), and each gets its own start code.
        Call New RtpDecode2H264().BatchRec(New ClassRTPGB With {.dataBody = {&H78, 0, 2, &H67, &H42, 0, 1, &H68}}, nal)
        Assert.Equal(New Byte() {0, 0, 1, &H67, &H42, 0, 0, 1, &H68}, nal)
    End Sub

    <Fact>
    Public Sub Rtcp_SenderAndReceiverReports_AreParsed()
        ' SR: V=2, RC=1, PT=200, length 12 words: SSRC, NTP (8), RTP timestamp, packet count, octet count, one report block
        Dim block = Cat(DW(&H11223344), {5}, {0, 1, 2}, DW(1000), DW(7), DW(8), DW(9))
        ' Length 12 means 13 words, 52 bytes: a 28-byte sender part plus the 24-byte block. The
        ' RR's length 7 gives 8 words: 4 + 4 + 24 bytes.
        Dim sr = Cat({&H81, 200}, W(12), DW(&H12345678), DW(&H1020304), DW(&H5060708), DW(160000), DW(50), DW(8000), block)
        ' RR: V=2, RC=1, PT=201, length 7 words: SSRC, one report block
        Dim rr = Cat({&H81, 201}, W(7), DW(&H22222222), block)
        Dim out As New IO.StringWriter
        Dim old = Console.Out
        ' BatchRec reports what it parsed on the console; the Finally restores the console even if
        ' parsing throws.
        Console.SetOut(out)
        Try
            Call New ClassRtcpGBManager().BatchRec(Cat(sr, rr))
        Finally
            Console.SetOut(old)
        End Try
        Dim lines = out.ToString.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, lines.Length)
        ' 0x12345678 = 305419896, and the NTP words 01020304 05060708 read as one 64-bit value
        ' give 72623859790382856.
        Assert.StartsWith("rec SR ,ssrc:305419896, ntpTimeStamp:72623859790382856,rtcTimeStamp:160000, senderPacketCount:50, senderOctectPacketCount:8000, rtcpBasic.rc:1", lines(0))
        ' Block fields: 0x11223344 = 287454020, and the three bytes 00 01 02 give a cumulative
        ' loss of 258.
        Assert.Contains("ssrcResource:287454020,fractionLost:5,cumulativeLostNum:258,extHighestSeqNumRcv:1000,interarrivalJitter:7,lsr:8,dlsr:9", lines(0))
        Assert.StartsWith("rec RR ,ssrc:572662306, rtcpBasic.rc:1", lines(1))
        Assert.Contains("cumulativeLostNum:258", lines(1))
    End Sub

    <Fact>
    Public Sub RtcpHeader_CalledAgainWithTheAdvancedIndex_ReadsTheNextPacket()
        ' Two packets with length 1, that is 2 words or 8 bytes each; the second has PT 203, BYE.
        Dim buf = Cat({&H80, 201}, W(1), DW(&H22222222), {&H81, 203}, W(1), DW(&H33333333))
        Dim header As New ClassRtcpCommonHeader
        Dim index = 0
        ' Each call advances index by (length + 1) * 4, here 8, so the next call starts at the
        ' next packet.
        Assert.True(header.FromBytes(buf, index))
        Assert.Equal(8, index)
        Assert.True(header.FromBytes(buf, index))
        Assert.Equal(EnumRTCPType.BYE, header.pt)
        Assert.Equal(16, index)
    End Sub

    <Fact>
    Public Sub JT606_Command_IsFramedWithLengthAndSumChecksum()
        Dim jt As New JT606.ClassJT606 With {.ID = 1}
        ' "@" ID(2) command length(2 hex) content, then the sum of every byte after "@" (2 hex), "#"
        Assert.Equal("@01E0006#", jt.EscapeBasic(JT606.EnumCommand.读当前油位值, ""))
        ' The check is the low byte of the ASCII sum after "@": "01D0212" sums to 0x16A, giving
        ' "6A". The first case sums "01E00" to 0x106, giving "06".
        Assert.Equal("@01D02126A#", jt.EscapeBasic(JT606.EnumCommand.设置油箱体积, "12"))
    End Sub

    <Fact>
    Public Sub XFGPSConvert_MakesTheFireBrigadeXml()
        Dim sm As New ClassSendMsg With {.MyRecLongtitude = 113.25, .MyRecLatitude = 22.5, .MyRecAngel = 30, .MyRecSpeed = 60, .IsLoadOn = CommonDll.EnumLoadOnState.OffSite}
        ' "12345" is left-padded with zeros to 11 digits.
        Dim xml = XDocument.Parse(New XFGPSConvert.ClassXFGPSConvert().ConvertForGaldaRex(sm, "", "12345"))
        Dim content = xml.Root.Element("MsgContent")
        Assert.Equal("MainMsg", xml.Root.Name.LocalName)
        Assert.Equal("GPS99", xml.Root.Element("MsgType").Value)
        Assert.Equal("00000012345", content.Element("SJHM").Value)
        Assert.Equal("00000012345", content.Element("CPH").Value)   ' no plate: the phone number
        Assert.Equal(113.25, CDbl(content.Element("X").Value))
        Assert.Equal(22.5, CDbl(content.Element("Y").Value))
        ' 90 − 30 = 60.
        Assert.Equal("60", content.Element("FX").Value)               ' heading 30 → 60 (east is 0, counter-clockwise)
        Assert.Equal("60", content.Element("SD").Value)
        Assert.Equal("0302", content.Element("CLZT").Value)           ' 到场
    End Sub
End Class
