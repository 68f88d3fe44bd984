Imports CommonDll
Imports NetLibrary
Namespace TordaTor

Public Class ClassJetProtocol
    ''' <summary>
    ''' Two-byte header passed to batchEntir for incoming frames. Frames built by EscapBasicPakcet
    ''' start with 0xAA 0x75 instead, so the two directions use different headers.
    ''' </summary>
    Private recHeader As Byte() = {&H55, &H7A}
    ''' <summary>
    ''' Declared WithEvents so that batchEntir_RecEntirePacket below is wired to its RecEntirePacket
    ''' event. BatchRec feeds it raw bytes, and each frame it reports comes back through that
    ''' handler.
    ''' </summary>
    Private WithEvents batchEntir As New ClassBatchEntirePacket(recHeader, Nothing)
    ''' <summary>
    ''' Maps connections to terminal ids. The registration case fills it, and every other inbound
    ''' case looks the tid up by connection.
    ''' </summary>
    Private terminalManagerValue As New ClassTerminalLoginInfoManager(10)
    '发送报文接口
#Region "组包"
    ''' <summary>
    ''' Builds an outgoing frame of body length plus 7 bytes: 0xAA 0x75, the command byte, the body
    ''' length big-endian in two bytes, a byte left zero at offset 5, the body, then a checksum
    ''' byte. For example, CancelAlert's 2-byte body gives AA 75 cmd 00 02 00 10 00 crc, nine bytes
    ''' in all. Any exception is logged and Nothing is returned to the caller.
    ''' </summary>
    Public Function EscapBasicPakcet(ByVal cmd As EnumCommand, ByVal data() As Byte) As Byte()
        Try
            '头 长度 命令代码 crc
            'header    1 byte   2 byte    1 byte   1 byte
            Dim s(6 + data.Length + 1 - 1) As Byte
            Dim Index As Integer = 0
            s(Index) = &HAA
            Index += 1
            s(Index) = &H75
            Index += 1
            s(Index) = cmd
            Index += 1
            ' Writes the high byte, then the low byte: a 300-byte body gives 0x01 then 0x2C. Shift
            ' binds tighter than And, so this is (Length >> 8) And &HFF.
            s(Index) = data.Length >> 8 And &HFF
            Index += 1
            s(Index) = data.Length And &HFF
            Index += 1
            ' Skips offset 5, which stays 0 from array initialisation; received frames carry their
            ' result byte in this slot.
            Index += 1
            Array.Copy(data, 0, s, Index, data.Length)
            Index += data.Length
            ' GetXorCrcLastIsCrc is computed over the whole frame while the last slot is still
            ' zero, and its result is written into that last slot.
            s(Index) = GetXorCrcLastIsCrc(s)
            Return s
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EscapBasicPakcet")
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sends a two-byte body under EnumCommand.报警包 with sub-code 0x10 and argument 0. CutOil uses
    ''' the same command and differs only by its 0x60 sub-code.
    ''' </summary>
    Public Function CancelAlert() As Byte()
        Try
            Dim data(1) As Byte
            data(0) = &H10
            data(1) = &H0
            Return EscapBasicPakcet(EnumCommand.报警包, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CancelAlert")
            Return Nothing
        End Try
    End Function
    Public Function CutOil(ByVal isCut As Boolean) As Byte()
        Try
            Dim data(1) As Byte
            data(0) = &H60
            ' The second byte is 1 to cut and 0 otherwise.
            If isCut = True Then
                data(1) = &H1
            Else
                data(1) = &H0
            End If
            Return EscapBasicPakcet(EnumCommand.报警包, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CutOil")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Both values go out as single raw bytes, so the Byte parameters limit each to 0–255.
    ''' </summary>
    Public Function SetOverSpeed(ByVal speed As Byte, ByVal time As Byte) As Byte()
        Try
            Dim data(1) As Byte
            data(0) = speed
            data(1) = time
            Return EscapBasicPakcet(EnumCommand.超速限制设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetOverSpeed")
            Return Nothing
        End Try
    End Function
    Public Function SetLongTimeDriving(ByVal drivingTime As UInt16, ByVal stopTime As UInt16) As Byte()
        Try
            ' Four-byte body: drivingTime, then stopTime, each in the form ConvertShortToArray
            ' returns. The array holds only two bytes apiece, so a longer result makes Array.Copy
            ' throw and the method return Nothing.
            Dim data(3) As Byte
            Dim tmp() As Byte = ConvertShortToArray(drivingTime)
            Dim Index As Integer = 0
            Array.Copy(tmp, 0, data, Index, tmp.Length)
            Index += tmp.Length
            tmp = ConvertShortToArray(stopTime)
            Array.Copy(tmp, 0, data, Index, tmp.Length)
            Index += tmp.Length

            Return EscapBasicPakcet(EnumCommand.疲劳驾驶设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetLongTimeDriving")
            Return Nothing
        End Try

    End Function
    Public Function SetTimeDistancePosition(ByVal interval As UInt32, ByVal distance As UInt16) As Byte()
        Try
            ' Seven-byte body: four bytes of interval, two of distance and one flag byte.
            Dim data(6) As Byte
            Dim tmp() As Byte = ConvertInt32ToArray(interval)
            Dim Index As Integer = 0
            Array.Copy(tmp, 0, data, Index, tmp.Length)
            Index += tmp.Length
            tmp = ConvertShortToArray(distance)
            Array.Copy(tmp, 0, data, Index, tmp.Length)
            Index += tmp.Length
            ' The flag's high nibble marks a non-zero interval and its low bit a non-zero
            ' distance. Interval 30 with distance 0 gives 0x10, both set gives 0x11, and distance
            ' only gives 0x01.
            Dim printFlag As Byte
            If interval <> 0 Then
                printFlag = 1
                printFlag = printFlag << 4
            End If
            If distance <> 0 Then
                printFlag += 1
            End If
            data(Index) = printFlag
            Return EscapBasicPakcet(EnumCommand.检测时间设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetTimeDistancePosition")
            Return Nothing
        End Try
    End Function
    Public Function SetValide(ByVal overSpeedIsValid As Boolean, ByVal longTimeDriving As Boolean) As Byte()
        Try
            ' Bit 1 enables the long-driving check and bit 0 the overspeed check, so both true
            ' gives 3 and both false sends 0.
            Dim data(0) As Byte
            If longTimeDriving Then
                data(0) = &H2
            End If
            If overSpeedIsValid Then
                data(0) += 1
            End If
            Return EscapBasicPakcet(EnumCommand.有效设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetValide")
            Return Nothing
        End Try
    End Function
    Public Function GetEmptyPacket(ByVal cmd As EnumCommand) As Byte()
        Try
            ' Resizing to zero leaves an empty body, so the frame has only the header, a zero
            ' length, the reserved byte and the checksum, 7 bytes in all. It is used for queries
            ' and for the replies sent from the receive handler.
            Dim data(0) As Byte
            Array.Resize(data, 0)
            Return EscapBasicPakcet(cmd, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEmptyPacket")
            Return Nothing
        End Try
    End Function
    Public Function GetHardVer() As Byte()
        Return GetEmptyPacket(EnumCommand.设备版本)
    End Function
    Public Function ResetTerminal() As Byte()
        Return GetEmptyPacket(EnumCommand.设备重启)
    End Function
    Public Function ModifyID(ByVal id As String) As Byte()
        Try
            ' Only ids shorter than 20 characters pass through StrDup. An id of 20 or more
            ' characters is ASCII-encoded as it stands, so the length field follows the string's
            ' length.
            If id.Length < 20 Then
                id = StrDup(id, 20)
            End If
            Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(id)
            Return EscapBasicPakcet(EnumCommand.设备编码设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ModifyID")
            Return Nothing
        End Try
    End Function
    Public Function ModifyIPPort(ByVal ip As String, ByVal port As Integer, ByVal vpn As String) As Byte()
        Try
            ' 26-byte body: the converted IP bytes, two port bytes, then the ASCII VPN text, cut
            ' to whatever room is left and padded with zeros. With a four-byte IP, the text gets
            ' 20 bytes.
            Dim data(25) As Byte
            Dim index As Integer = 0
            Dim tmp() As Byte = ConvertIPStrToArr(ip)
            Array.Copy(tmp, 0, data, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertShortToArray(port)
            Array.Copy(tmp, 0, data, index, tmp.Length)
            index += tmp.Length
            tmp = System.Text.Encoding.ASCII.GetBytes(vpn)
            Array.Copy(tmp, 0, data, index, Math.Min(tmp.Length, data.Length - index))
            Return EscapBasicPakcet(EnumCommand.IP端口设置, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ModifyIPPort")
            Return Nothing
        End Try
    End Function
    Public Function CmdListen(ByVal phone As String) As Byte()
        Try
            Dim data() As Byte = System.Text.Encoding.ASCII.GetBytes(phone)
            ' Fixed 20-byte field: a shorter number is padded with zero bytes and a longer one is
            ' cut.
            Array.Resize(data, 20)
            Return EscapBasicPakcet(EnumCommand.监听, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdListen")
            Return Nothing
        End Try
    End Function
    Public Function SendTxt(ByVal txt As String) As Byte()
        Try
            Dim data() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(txt)
            ' The text is encoded as UTF-16 big-endian, then padded with zero bytes or cut to 140
            ' bytes, which is 70 UTF-16 code units.
            Array.Resize(data, 140)
            Return EscapBasicPakcet(EnumCommand.下发GPRS短信, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTxt")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The body is the serial number, the BCD form of the current time, then "客户位置", ":", the
    ''' source, ";", "目的地", ":" and the destination, all text in UTF-16 big-endian. The pairs 00 3A
    ''' and 00 3B are the big-endian UTF-16 codes for the colon and the semicolon.
    ''' </summary>
    Public Function SendDianZhao(ByVal srcStrPos As String, ByVal dstStrPos As String, ByVal serialNo As Byte) As Byte()
        Try
            Dim bTime() As Byte = ConvertDateToBcd(Now())
            Dim bTitleSrc() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes("客户位置")
            Dim bTitleDst() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes("目的地")
            Dim bSrcStrPos() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(srcStrPos)
            Dim bDstStrPos() As Byte = System.Text.Encoding.BigEndianUnicode.GetBytes(dstStrPos)
            ' The size sums every piece plus the three two-byte separators; the two titles
            ' contribute 8 and 6 bytes.
            Dim data(1 + bTime.Length + bTitleSrc.Length + 2 + bSrcStrPos.Length + 2 + bTitleDst.Length + 2 + bDstStrPos.Length - 1) As Byte
            Dim Index As Integer = 0
            data(Index) = serialNo
            Index += 1
            Array.Copy(bTime, 0, data, Index, bTime.Length)
            Index += bTime.Length
            Array.Copy(bTitleSrc, 0, data, Index, bTitleSrc.Length)
            Index += bTitleSrc.Length
            data(Index) = 0
            Index += 1
            data(Index) = &H3A
            Index += 1
            Array.Copy(bSrcStrPos, 0, data, Index, bSrcStrPos.Length)
            Index += bSrcStrPos.Length
            data(Index) = 0
            Index += 1
            data(Index) = &H3B
            Index += 1
            Array.Copy(bTitleDst, 0, data, Index, bTitleDst.Length)
            Index += bTitleDst.Length
            data(Index) = 0
            Index += 1
            data(Index) = &H3A
            Index += 1
            Array.Copy(bDstStrPos, 0, data, Index, bDstStrPos.Length)
            Index += bDstStrPos.Length
            Return EscapBasicPakcet(EnumCommand.电召命令, data)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDianZhao")
            Return Nothing
        End Try
    End Function
#End Region
    '接收报文处理流程
    Private Event recProtocolData(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body() As Byte)
    ''' <summary>
    ''' Replacing the manager switches the tid lookups used by every receive case, and later
    ''' registrations land in the new instance.
    ''' </summary>
    Public Property terminalManager As ClassTerminalLoginInfoManager
        Get
            Return terminalManagerValue
        End Get
        Set(value As ClassTerminalLoginInfoManager)
            terminalManagerValue = value
        End Set
    End Property

#Region "处理接收到的数据流"
    ''' <summary>
    ''' Entry point for raw bytes from one connection. The bytes and itcp are handed to batchEntir,
    ''' and failures are logged rather than rethrown.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal itcp As TITCP)
        Try
            batchEntir.BatchEntirePacketForTordaTor(recBytes, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub
    ''' <summary>
    ''' Parses a frame laid out as two header bytes, the command, the body length big-endian, a
    ''' result byte, the body and a checksum, which is body length plus 7 bytes. A bad checksum
    ''' drops the frame silently. A frame shorter than its length field makes Array.Copy throw, and
    ''' that is logged.
    ''' </summary>
    Private Sub batchEntir_RecEntirePacket(sender As Object, ByVal entirePakcet() As Byte) Handles batchEntir.RecEntirePacket
        Try
            '首先根据公司规范，对这个数据包做一些pary
            '获取命令，类型，
            Dim Index As Integer = 0
            Index += 2  '主要是跳过头中连续重复的部分
            Dim cmd As EnumCommand = entirePakcet(Index)  '命令
            Index += 1
            Dim len As UInt16 = entirePakcet(Index)
            ' The length is big-endian: bytes 00 14 give 20.
            len = len << 8
            Index += 1
            len += entirePakcet(Index)
            Index += 1
            ' Offset 5 holds the result, the position EscapBasicPakcet leaves zero on outgoing
            ' frames.
            Dim result As EnumResult = entirePakcet(Index)
            Index += 1
            Dim body(len - 1) As Byte
            Array.Copy(entirePakcet, Index, body, 0, len)
            Index += len
            Dim crc As Byte = entirePakcet(Index)
            ' The received checksum is compared with one recomputed over the whole frame by the
            ' same routine used when sending.
            If crc <> GetXorCrcLastIsCrc(entirePakcet) Then
                '甩包不处理直接跳过
                Exit Sub
            End If

            ' Raised on this same object and handled synchronously by
            ' ClassJetProtocol_recProtocolData.
            RaiseEvent recProtocolData(sender, cmd, result, body)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "batchEntir_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' crc校验结束后，参数可以确定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="body"></param>
    ''' <remarks></remarks>
    Private Sub ClassJetProtocol_recProtocolData(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal body As Byte()) Handles Me.recProtocolData
        Try
            ' The sender must be the TITCP connection, because replies and tid lookups go through
            ' it. Any other object makes this conversion throw, and the frame is then only logged.
            Dim ip4Tcp As TITCP = sender
            Dim Index As Integer = 0
            Select Case cmd
                Case EnumCommand.设备注册包
                    '17 59 26 55 50 01 99 15 55 17 17 AC B3 D1 06 25 00 24 22 00 00 00 00 00 00 07 4E 4D 34 31 30 5F 56 31 2E 30 00 00 00 00 00 00 41 2D 47 2D 53 2D 4D 00 00 DE 13 31 10 20 00 00 00
                    Dim tid As String = System.Text.Encoding.ASCII.GetString(body, Index, 20)
                    Index += 20     '唯一ID，20位ASCII
                    Index += 5      '心跳包发送频率
                    Index += 3      '信号强度
                    Index += 2      '制动频率
                    Index += 2      '通讯频率
                    ' Records the tid from the first 20 body bytes against this connection's
                    ' remote IP, port and the connection itself; later GetTid calls look up this
                    ' record. The next 12 bytes are only skipped.
                    terminalManager.UpDateVehicle(tid, ip4Tcp.RemoteIp, ip4Tcp.RemotePort, ip4Tcp, EnumIsValideGps.有效, EnumTerminalLoginMode.正常)
                Case EnumCommand.定位点名, EnumCommand.经纬度包, EnumCommand.报警包
                    Dim sm As New ClassSendMsg
                    With sm
                        ' A connection with no recorded tid is sent an empty 设备注册包, and Exit
                        ' Select skips RecPosPacket, so no position is reported for that frame.
                        .MyTerminalID = terminalManager.GetTid(ip4Tcp)
                        If .MyTerminalID Is Nothing Then
                            '如果是空返回一个注册包，让终端注册
                            ip4Tcp.Send(GetEmptyPacket(EnumCommand.设备注册包))
                            Exit Select
                        Else
                            ' Body offsets: three leading bytes, longitude at 3, latitude at 7,
                            ' status at 11, angle at 12, speed at 14 and a six-byte BCD time at
                            ' 16.
                            Dim hstm, mstm, lstm As UInt32
                            hstm = body(Index)
                            hstm = hstm << 8
                            Index += 1
                            mstm = (hstm + body(Index))
                            mstm = mstm << 8
                            Index += 1
                            lstm = mstm + body(Index)
                            Index += 1
                            .MyRecLongtitude = GetLngLat(body, 4, Index)
                            Index += 4
                            .MyRecLatitude = GetLngLat(body, 4, Index)
                            Index += 4
                            Dim acc As Byte
                            acc = body(Index)
                            ' Bit 7 of the status byte is the power flag and bit 6 the GPS-valid
                            ' flag; 0xC0 sets both.
                            .IsPowerOn = acc >> 7 And &H1
                            .IsValideGpsInfo = acc >> 6 And &H1
                            Index += 1
                            ' Raw two-byte values are scaled: angle 4500 becomes 45.00 and speed
                            ' 605 becomes 60.5 km/h.
                            .MyRecAngel = GetShortFromByteArray(body, Index) / 100
                            Index += 2
                            .MyRecSpeed = GetShortFromByteArray(body, Index) / 10  '清洗结构 速度又单位转变成km/h
                            Index += 2
                            ' The six BCD bytes are read as YYMMDDhhmmss with the century fixed at
                            ' 2000. Mid is 1-based, so Mid(sDate, 1, 2) is the year.
                            Dim sDate As String = GetBCDStr(body, 6, Index)
                            If .IsValideGpsInfo = EnumIsValideGps.有效 Then
                                .MyRecDate = New Date(2000 + Mid(sDate, 1, 2), Mid(sDate, 3, 2), Mid(sDate, 5, 2), Mid(sDate, 7, 2), Mid(sDate, 9, 2), Mid(sDate, 11, 2))
                            Else
                                ' Without a valid fix, the receive time replaces the packet time,
                                ' so the BCD time is not parsed in that case.
                                .MyRecDate = Now()
                            End If
                            Index += 6
                        End If
                    End With
                    RaiseEvent RecPosPacket(sender, cmd, sm, body)
                Case EnumCommand.超速限制设置, EnumCommand.IP端口设置, EnumCommand.检测时间设置, EnumCommand.疲劳驾驶设置,
                    EnumCommand.有效设置, EnumCommand.监听, EnumCommand.设备重启
                    '上述所有返回成功的命令格式一样，都只是一个tid标识
                    Dim tid As String = terminalManager.GetTid(ip4Tcp)
                    ' These acknowledgements carry no fields of their own. The raw body and the
                    ' connection's tid are passed on, and the tid may be Nothing for an
                    ' unregistered connection.
                    RaiseEvent RecNormalCommandResult(sender, cmd, result, body, tid)
                Case EnumCommand.同步包
                    ' Answers a sync frame by sending back an empty 同步包.
                    ip4Tcp.Send(GetEmptyPacket(EnumCommand.同步包))
                Case EnumCommand.电召命令
                    ' Body byte 0 is the serial number, the position where SendDianZhao writes its
                    ' serialNo, and byte 1 is the acknowledgement code.
                    Dim serialNo As Byte = body(Index)
                    Index += 1
                    Dim ackResult As EnumDianZhaoResult = body(Index)
                    Dim tid As String = terminalManager.GetTid(ip4Tcp)
                    RaiseEvent RecDianZhaoAckResult(sender, cmd, ackResult, body, serialNo, tid)
                Case EnumCommand.设备版本
                    Dim tid As String = terminalManager.GetTid(ip4Tcp)
                    ' The body holds 5 ASCII model characters, then 5 bytes of hardware version
                    ' and 5 of LCD version, each rendered as dotted decimals.
                    Dim model As String = System.Text.Encoding.ASCII.GetString(body, Index, 5)
                    Index += 5
                    Dim hardVer As String = GetStringFromBytesSplitWithDot(body, Index, 5)
                    Index += 5
                    Dim lcdVer As String = GetStringFromBytesSplitWithDot(body, Index, 5)
                    RaiseEvent RecQueryVer(sender, cmd, model, hardVer, lcdVer, body, tid)
                Case Else
                    Dim tid As String = terminalManager.GetTid(ip4Tcp)
                    ' Unknown commands are only logged, with the body as hex and the tid.
                    ClassMyLog.WriteEntry("收到未知命令" & BitConverter.ToString(body) & "tid:" & tid)
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassJetProtocol_recProtocolData")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the BCD digits as a number whose last five digits are minutes times 1000 and whose
    ''' leading digits are degrees, then converts to decimal degrees. For example, 11423456 gives
    ''' 114 + 23.456 / 60 = 114.39093.
    ''' </summary>
    Public Function GetLngLat(ByVal lArr() As Byte, ByVal len As Integer, ByVal startIndex As Integer) As Double
        Dim l As Double = GetBCDStr(lArr, len, startIndex)
        l = l \ 100000 + ((l / 100000) - (l \ 100000)) * 100 / 60
        Return l
    End Function
    ''' <summary>
    ''' Joins len bytes as decimal numbers separated by dots, so 1 0 2 0 0 gives "1.0.2.0.0", and
    ''' Left drops the final dot. With len 0 the string is empty, Left gets -1 and throws, and the
    ''' catch returns String.Empty.
    ''' </summary>
    Private Function GetStringFromBytesSplitWithDot(ByVal b() As Byte, ByVal index As Integer, ByVal len As Byte) As String
        Try
            Dim ii As Integer = 0
            Dim s As String = String.Empty
            Do While ii < len
                s &= b(index + ii) & "."
                ii += 1
            Loop
            s = Left(s, s.Length - 1)
            Return s
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetStringFromBytesSplitWithDot")
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' 设置 定位 拍照 摄像头 重言 速度 报警 断油 心跳 位置的回复
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="cmd"></param>
    ''' <param name="result"></param>
    ''' <param name="data"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Event RecNormalCommandResult(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, ByVal tid As String)
    ''' <summary>
    ''' The acknowledgement code is typed EnumDianZhaoResult; the frame's result byte is not carried
    ''' by this event.
    ''' </summary>
    Public Event RecDianZhaoAckResult(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal result As EnumDianZhaoResult, ByVal data() As Byte, ByVal serialNo As Byte, ByVal tid As String)
    Public Event RecQueryVer(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal model As String, ByVal hardVer As String, ByVal lcdVer As String, ByVal data() As Byte, ByVal tid As String)
    ''' <summary>
    ''' sm holds the decoded position. The event is raised only for connections with a recorded tid.
    ''' </summary>
    Public Event RecPosPacket(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal sm As ClassSendMsg, data() As Byte)
    ''' <summary>
    ''' 获取取消报警与允许断油命令的回复
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="cmd"></param>
    ''' <param name="result"></param>
    ''' <param name="data"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Event RecCancelAlertCutOilResult(ByVal sender As System.Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, ByVal tid As String)

#End Region
End Class
End Namespace
