' Builds command frames for an LED controller card and parses its replies, over either a serial
' link or a network connection. Every outgoing command goes through EscapeBasicPacket, which lays
' out the header, body and checksum. EscapeCommPacket then escapes that frame and wraps it in the
' 0xA5/0xAE flags, while EscapeNetworkPacket puts an ID and length prefix in front of it instead.
' Incoming serial bytes pass through the batching object and its RecEntirePacket handler, which
' unescapes them, and incoming network messages pass through BatchRecNet; both end in
' BatchEntirePacket, which checks the card type and checksum and raises the private
' RecProtocolData event. Its handler dispatches on the command byte to the public cp events, and
' display-command replies take one more hop through cpRecDisplayCommand, where they are dispatched
' on the sub-command byte. All of these events are raised synchronously, so subscribers run on the
' thread that fed in the received bytes.
Imports System.Text
Imports Microsoft.VisualBasic.Logging
Imports CommonDll
Namespace Led
Public Class ClassCPower5200Led
    ''' <summary>
    ''' Start-of-frame byte for serial frames; EscapeCommPacket writes the same value at the head
    ''' and escapes any occurrence of it inside the frame.
    ''' </summary>
    Private headFlag() As Byte = {&HA5}
    ''' <summary>
    ''' End-of-frame byte for serial frames, written last by EscapeCommPacket and escaped inside the
    ''' frame in the same way as the head flag.
    ''' </summary>
    Private endFlag() As Byte = {&HAE}

    ''' <summary>
    ''' Receives raw serial bytes delimited by the two flag arrays above; it is declared WithEvents
    ''' so that batchRecCommPacket_RecEntirePacket runs whenever it raises RecEntirePacket.
    ''' </summary>
    Private WithEvents batchRecCommPacket As New ClassBatchEntirePacket(headFlag, endFlag)

    ''' <summary>
    ''' Shared logger; most methods here catch their own exceptions, log them at Critical level
    ''' under their own label, and return Nothing or exit instead of throwing.
    ''' </summary>
    Private myLog As New Log
    ''' <summary>
    ''' Passes raw serial bytes to the batching object; complete frames come back through
    ''' batchRecCommPacket_RecEntirePacket, not as a result of this call.
    ''' </summary>
    Public Sub BatchRecComm(recBytes() As Byte)
        Try
            batchRecCommPacket.BatchEntirePacket(recBytes, Nothing)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchRecComm")
        End Try
    End Sub

    ''' <summary>
    ''' 直接传入收到的网络消息
    ''' </summary>
    Public Sub BatchRecNet(recBytes() As Byte, itcp As TITCP)
        ' Network messages are not escaped and have no flag bytes. They start with a 4-byte ID, a
        ' 2-byte length and 2 spare bytes, followed by the frame that EscapeBasicPacket built. For
        ' example, with a length field of 7, bytes 8 to 14 are copied into positions 1 to 7 of a
        ' 9-byte buffer, and BatchEntirePacket then strips positions 0 and 8.
        Try
            Dim index As Integer = 0
            ' The ID read here is forwarded to the reply events as LedID.
            Dim ledCard As UInt32 = GetUInt32FromByteArray(recBytes, index)
            index += 4
            Dim len As UInt16 = GetShortFromByteArray(recBytes, index)
            index += 2
            ' Skips the two bytes that EscapeNetworkPacket leaves as zeros after the length.
            index += 2
            ' A buffer shorter than the checked size returns silently and raises no event.
            If recBytes.Length < len + 4 + 2 Then Exit Sub
            ' A spare byte on each side stands where the serial flags are, which BatchEntirePacket
            ' drops before parsing.
            Dim buf(len + 1) As Byte
            Array.Copy(recBytes, index, buf, 1, len)
            ' Network frames carry the LedID and the connection object through to the reply
            ' events; serial frames pass 0 and Nothing in their place.
            BatchEntirePacket(buf, EnumLedDataSrcType.网络, ledCard, itcp)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchRecNet")
        End Try
    End Sub
    ''' <summary>
    ''' Serial form of a command. The basic frame is escaped byte by byte and then bracketed by the
    ''' head and end flags, so those flag values mark only frame boundaries.
    ''' </summary>
    Private Function EscapeCommPacket(cmd As EnumCPower52CmdType, cardID As Byte, body() As Byte, isNeedAck As EnumCPower52IsNeedACK, packetNo As Byte, lastPacketNo As Byte) As Byte()
        Try
            ' packetNo and lastPacketNo reach the frame only for the display command;
            ' EscapeBasicPacket drops them for every other command.
            Dim buf() As Byte = EscapeBasicPacket(cmd, cardID, body, isNeedAck, packetNo, lastPacketNo)
            ' A failed basic build yields Nothing, which is passed on without escaping.
            If buf Is Nothing Then Return Nothing

            '传输之前先进行转义
            Dim flag As Byte = &HAA
            ' Each Escap pass is given one byte value and the two-byte sequence, 0xAA plus a code,
            ' that stands for it. 0xAA is handled first so that the 0xAA lead bytes added by the
            ' 0xAE and 0xA5 passes are not escaped a second time. The receiving handler undoes the
            ' passes in the reverse order.
            Dim pre() As Byte = {&HAA, &HA}
            Escap(buf, 0, flag, pre)
            flag = &HAE
            pre = {&HAA, &HE}
            Escap(buf, 0, flag, pre)
            flag = &HA5
            pre = {&HAA, &H5}
            Escap(buf, 0, flag, pre)

            Dim index As Integer = 0
            ' The result is two bytes longer than the escaped frame: one head flag, the frame, and
            ' one end flag. For a 12-byte escaped frame, the head sits at 0, the frame at 1 to 12
            ' and the end flag at 13.
            Dim sendPacket(0 + 1 + buf.Length + 0) As Byte
            sendPacket(index) = &HA5
            index += 1
            ' The escaped frame is copied whole between the two flags.
            Array.Copy(buf, 0, sendPacket, index, buf.Length)
            index += buf.Length
            sendPacket(index) = &HAE
            Return sendPacket
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "EscapeCommPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Network form of a command: no escaping and no flags, only an 8-byte prefix in front of the
    ''' basic frame. This is the same layout that BatchRecNet reads from incoming replies.
    ''' </summary>
    Private Function EscapeNetworkPacket(cmd As EnumCPower52CmdType, ledID As Integer, cardID As Byte, body() As Byte, isNeedAck As EnumCPower52IsNeedACK, packetNo As Byte, lastPacketNo As Byte) As Byte()
        Try
            Dim buf() As Byte = EscapeBasicPacket(cmd, cardID, body, isNeedAck, packetNo, lastPacketNo)
            If buf Is Nothing Then Return Nothing
            Dim index As Integer = 0
            ' The array is 8 bytes plus the frame length: 4 for ledID, 2 for the frame length, 2
            ' left as zero, then the frame.
            Dim networkPacket(0 + 4 + 2 + 2 + buf.Length - 1) As Byte
            Dim tmpBuf() As Byte
            tmpBuf = ConvertInt32ToArray(ledID)
            Array.Copy(tmpBuf, 0, networkPacket, index, tmpBuf.Length)
            index += tmpBuf.Length
            ' The length is written high byte first, unlike the length and CRC inside the frame; a
            ' 300-byte frame gives 0x01 then 0x2C.
            networkPacket(index) = (buf.Length >> 8) And &HFF
            index += 1
            networkPacket(index) = buf.Length And &HFF
            index += 1
            ' The two bytes after the length stay zero.
            index += 2
            Array.Copy(buf, 0, networkPacket, index, buf.Length)
            index += buf.Length
            Return networkPacket
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "EscapeNetworkPacket")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lays out the unescaped frame shared by both transports. Display commands get the full 9-byte
    ''' header, while every other command gets only the first 5 header bytes, so its body length is
    ''' implied by the frame size. In both cases the frame ends with two CRC bytes.
    ''' </summary>
    Private Function EscapeBasicPacket(cmd As EnumCPower52CmdType, cardID As Byte, body() As Byte, isNeedAck As EnumCPower52IsNeedACK, packetNo As Byte, lastPacketNo As Byte) As Byte()
        Try
            '1.	标识符为“h”，一个ASCII码，即0x68。
            '2.	头卡类型：0x32
            '3.	卡号，一个字节。
            '4.	命令编码。
            '5.	是否需要应答。
            '6.	数据包长度，高位在后。
            '7.	包号。
            '8.	最后一包的包号。
            '9.	CRC16校验。高位在后

            Dim send(9 + body.Length + 2 - 1) As Byte
            ' The array is sized for the long header, 11 bytes plus the body; for a 3-byte body
            ' that is 14 bytes, which is cut to 10 below for non-display commands.
            Dim index As Integer = 0
            send(index) = &H68
            index += 1
            send(index) = &H32
            index += 1
            send(index) = cardID
            index += 1
            send(index) = cmd
            index += 1
            send(index) = isNeedAck
            index += 1
            ' Only the display command carries the length, packet number and last packet number
            ' fields; BatchEntirePacket applies the same test when parsing.
            If cmd = EnumCPower52CmdType.显示命令 Then
                ' The length is stored low byte first: a 260-byte body gives 0x04 then 0x01.
                send(index) = body.Length And &HFF
                index += 1
                send(index) = (body.Length >> 8) And &HFF
                index += 1
                send(index) = packetNo
                index += 1
                send(index) = lastPacketNo
                index += 1

            Else
                ' Drops the 4 bytes the long header would have used, leaving 5 header bytes, the
                ' body and the CRC. index is still 5, so the body goes straight after the ACK
                ' byte.
                Array.Resize(send, send.Length - 4)
            End If

            Array.Copy(body, 0, send, index, body.Length)
            index += body.Length

            ' The checksum covers every byte written so far, from the 0x68 marker through the end
            ' of the body, and is stored low byte first.
            Dim crc As UInt16 = GetCRC(send, 0, index - 1)
            send(index) = crc And &HFF
            index += 1
            send(index) = (crc >> 8) And &HFF
            Return send
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "EscapeBasicPacket")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Computes the checksum over the inclusive range from startIndex to endIndex, so a range of 0
    ''' to 4 covers 5 bytes. An endIndex equal to startIndex - 1 gives an empty range and a checksum
    ''' of 0.
    ''' </summary>
    Private Function GetCRC(body() As Byte, startIndex As Integer, endIndex As Integer) As UInt16
        Dim buf(endIndex - startIndex) As Byte
        Array.Copy(body, startIndex, buf, 0, buf.Length)
        Return GetCRC(buf)
    End Function
    ''' <summary>
    ''' Plain sum of all bytes. For example, 300 bytes of 0xFF sum to 76500, which is 0x12AD4, and
    ''' keeping the low 16 bits gives 0x2AD4. The sum is held in 32 bits so it cannot overflow for
    ''' any frame this class builds, and an empty array gives 0.
    ''' </summary>
    Private Function GetCRC(body() As Byte) As UInt16
        Try
            Dim crc As UInt32 = 0
            For Each c As Byte In body
                crc = crc + c
            Next
            ' Keeps the low 16 bits; the high part of the sum is discarded.
            Return crc And &HFFFF
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetCRC")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Called for each complete serial frame found by the batching object. The frame still has its
    ''' head and end flags, which BatchEntirePacket removes after the unescaping done here.
    ''' </summary>
    Private Sub batchRecCommPacket_RecEntirePacket(sender As Object, entirePakcet As Array) Handles batchRecCommPacket.RecEntirePacket
        Try
            ' Reverses the three escape sequences written by EscapeCommPacket before the packet is
            ' parsed. 0xAA is restored last, so a restored 0xAA is not read again as the start of
            ' another sequence.
            Dim flag As Byte = &HAE
            Dim pre() As Byte = {&HAA, &HE}
            UnEscap(entirePakcet, pre, flag, 0)
            flag = &HA5
            pre = {&HAA, &H5}
            UnEscap(entirePakcet, pre, flag, 0)
            flag = &HAA
            pre = {&HAA, &HA}
            UnEscap(entirePakcet, pre, flag, 0)
            ' Serial frames have no ID prefix, so LedID is 0 and no connection is passed.
            BatchEntirePacket(entirePakcet, EnumLedDataSrcType.串口, 0, Nothing)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "batchRecCommPacket_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' 传入整包数据返回解析后的数据
    ''' </summary>
    Public Sub BatchEntirePacket(entirePacket() As Byte, src As EnumLedDataSrcType, Optional LedID As UInt32 = 0, Optional itcp As TITCP = Nothing)
        ' Expects one flag or spare byte at each end, which is removed first. The rest is the
        ' basic layout from EscapeBasicPacket, accepted only when its card type byte matches
        ' cardType and its byte-sum checksum matches. A mismatch in either raises RecErrorData
        ' with the trimmed bytes.
        Try
            ' The copy is 2 bytes shorter than the input: a 15-byte input yields 13 bytes,
            ' starting at input byte 1.
            Dim strTmp(entirePacket.Length - 2 - 1) As Byte
            Array.Copy(entirePacket, 1, strTmp, 0, strTmp.Length)
            entirePacket = strTmp
            Dim index As Integer = 0
            ' A fresh packet object is created for each frame, so a handler can keep the one it
            ' receives.
            Dim packet As New ClassCPower52Packet
            With packet
                ' The first byte is stored as packetType without checking; EscapeBasicPacket
                ' writes 0x68 there.
                .packetType = entirePacket(index)
                index += 1
                ' cardType is not assigned from the frame, so the comparison is against the value
                ' a new ClassCPower52Packet starts with.
                If .cardType <> entirePacket(index) Then
                    ' The trimmed bytes are raised as both the object and the data argument.
                    RaiseEvent RecErrorData(entirePacket, entirePacket, src)
                    Exit Sub
                End If
                index += 1
                .cardID = entirePacket(index)
                index += 1
                .Command = entirePacket(index)
                index += 1
                ' In replies this header byte holds a result code, which the restart and
                ' display-reply handlers read.
                .isNeedACKOrResult = entirePacket(index)
                index += 1

                ' Same branch as in EscapeBasicPacket: only the display command has a declared
                ' length and packet numbers.
                If .Command = EnumCPower52CmdType.显示命令 Then
                    ' The length is read low byte first, so the bytes 0x04 and 0x01 give 260.
                    .packetLen = entirePacket(index + 1)
                    .packetLen = (.packetLen << 8) + entirePacket(index)
                    index += 2
                    ' Packet numbers are read for display replies only; for other commands they
                    ' keep their default values.
                    .packetNo = entirePacket(index)
                    index += 1
                    .lastPacketNo = entirePacket(index)
                    index += 1
                    ' The body is copied using the declared length; if that length runs past the
                    ' frame, Array.Copy throws and the exception is logged with no event raised.
                    Array.Resize(.Packet, .packetLen)
                    Array.Copy(entirePacket, index, .Packet, 0, .packetLen)
                    index += .packetLen
                Else
                    ' Without a length field, the body is everything between the 5-byte header and
                    ' the 2 CRC bytes; a 10-byte trimmed frame gives a 3-byte body.
                    .packetLen = entirePacket.Length - index - 2
                    Array.Resize(.Packet, entirePacket.Length - index - 2)
                    Array.Copy(entirePacket, index, .Packet, 0, .packetLen)
                    index += .packetLen

                End If
                ' Recomputes the sum over all bytes but the last two, the same range that
                ' EscapeBasicPacket summed.
                Dim crc1 As UInt16 = GetCRC(entirePacket, 0, entirePacket.Length - 3)
                ' The received checksum is read low byte first, right after the body; for
                ' non-display frames this is always the last two bytes.
                Dim crc2 As UInt16 = entirePacket(index + 1)
                crc2 = (crc2 << 8) + entirePacket(index)
                If crc1 = crc2 Then
                    ' LedID and itcp are passed through from BatchRecNet, or are 0 and Nothing for
                    ' serial frames.
                    RaiseEvent RecProtocolData(entirePacket, packet, src, itcp, LedID)
                Else
                    RaiseEvent RecErrorData(entirePacket, entirePacket, src)
                End If
            End With
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchEntirePacket")
        End Try
    End Sub

    ''' <summary>
    ''' Private event raised only by BatchEntirePacket and handled inside this class by the
    ''' RecProtocolData handler below.
    ''' </summary>
    Private Event RecProtocolData(o As Object, packet As ClassCPower52Packet, srcType As EnumLedDataSrcType, itcp As TITCP, ledID As UInt32)
    ''' <summary>
    ''' Raised with the trimmed frame when the card type or the checksum does not match.
    ''' </summary>
    Private Event RecErrorData(o As Object, packet() As Byte, srcType As EnumLedDataSrcType)
    ''' <summary>
    ''' The restart, query and set methods below share one pattern: build a small body, then return
    ''' a serial frame when isComm is True, or otherwise a network frame addressed with ledId. They
    ''' only build bytes; replies arrive later through the cp events. This method sends a single
    ''' zero byte as its body.
    ''' </summary>
    Public Function RestartLedHardware(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Dim body(0) As Byte
        If isComm Then
            ' The packet numbers are 0 and are dropped anyway, because this is not the display
            ' command.
            Return EscapeCommPacket(EnumCPower52CmdType.重启硬件, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.重启硬件, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function RestartLedApp(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' The body is the four ASCII characters of "APP!".
        Dim body() As Byte = Encoding.ASCII.GetBytes("APP!")

        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.重启APP, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.重启APP, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function
    Public Function QueryLedTime(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' Query methods send 1 as the first body byte, and the matching Set methods send 0 there.
        ' The reply handler tells a query answer from a set acknowledgement by the reply length.
        Dim body() As Byte = {1}
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.时间查询和设置, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.时间查询和设置, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function SetLedTime(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' Eight bytes from GetCurrentTimeToArray, starting with the 0 that marks a set.
        Dim body() As Byte = GetCurrentTimeToArray()
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.时间查询和设置, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.时间查询和设置, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    ''' <summary>
    ''' Layout: 0, second, minute, hour, day of week, day, month, and year minus 2000, the same
    ''' order in which the time reply is parsed. DayOfWeek counts Sunday as 0. A year before 2000
    ''' gives a negative value that cannot become a Byte, so Nothing is returned and the frame
    ''' builders then return Nothing as well.
    ''' </summary>
    Private Function GetCurrentTimeToArray() As Byte()
        Try
            Dim buf(8 - 1) As Byte
            Dim index As Integer = 0
            buf(index) = 0
            index += 1
            buf(index) = Now.Second
            index += 1
            buf(index) = Now.Minute
            index += 1
            buf(index) = Now.Hour
            index += 1
            buf(index) = (Now.DayOfWeek)
            index += 1
            buf(index) = Now.Day
            index += 1
            buf(index) = Now.Month
            index += 1
            ' A year of 2000 + n is sent as n.
            buf(index) = (Now.Year - 2000)
            Return buf
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetCurrentTimeToArray")
        End Try
        Return Nothing

    End Function

    Public Function QueryLedLight(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' Query marker only; the reply carries the 24 values.
        Dim body() As Byte = {1}
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.亮度查询和设置, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.亮度查询和设置, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function SetLedLight(cardId As Byte, lightArr() As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' The body is 25 bytes: the set marker 0 followed by 24 brightness values. A lightArr
        ' shorter than 24 leaves the remaining bytes zero, and a longer one makes Array.Copy throw
        ' out of this method, which has no handler of its own.
        Dim body(0 + 1 + 24 - 1) As Byte
        body(0) = 0
        Array.Copy(lightArr, 0, body, 1, lightArr.Length)
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.亮度查询和设置, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.亮度查询和设置, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function QueryLedVersion(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' The version query uses a single zero byte as its body, with no query marker.
        Dim body(0) As Byte
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.查询版本信息, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.查询版本信息, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function QueryOpenCloseLed(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Dim body() As Byte = {1}
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.开关屏控制, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.开关屏控制, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function SetOpenCloseLed(cardId As Byte, ledCard As UInt32, oHour As Byte, oMinute As Byte, cHour As Byte, cMinute As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' The body is the 7-byte layout from GetOpenCloseLedToArray.
        Dim body() As Byte = GetOpenCloseLedToArray(oHour, oMinute, cHour, cMinute)
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.开关屏控制, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.开关屏控制, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function
    ''' <summary>
    ''' Seven bytes: the set marker 0, open hour, open minute, close hour, close minute, then two
    ''' zero bytes. The reply handler reads the same four times from bytes 1 to 4 of a query answer.
    ''' </summary>
    Private Function GetOpenCloseLedToArray(oHour As Byte, oMinute As Byte, cHour As Byte, cMinute As Byte) As Byte()
        Dim oc(7 - 1) As Byte
        Dim index As Integer = 0
        oc(index) = 0
        index += 1
        oc(index) = oHour
        index += 1
        oc(index) = oMinute
        index += 1
        oc(index) = cHour
        index += 1
        oc(index) = cMinute
        Return oc
    End Function

    Public Function QuerySoftOpenCloseLed(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Dim body() As Byte = {1}
        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.软件开关屏控制, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.软件开关屏控制, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    Public Function SetSoftOpenCloseLed(cardId As Byte, oc As EnumCPower52OpenCloseLed, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' Ten bytes: the set marker 0, the requested state, then eight zero bytes.
        Dim body(10 - 1) As Byte
        Dim index As Integer = 0
        body(index) = 0
        index += 1
        body(index) = oc
        index += 1

        If isComm Then
            Return EscapeCommPacket(EnumCPower52CmdType.软件开关屏控制, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.软件开关屏控制, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function

    ''' <summary>
    ''' Same query pattern as above, wrapped in a Try that logs under its own label.
    ''' </summary>
    Public Function QueryNetworkCft(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            Dim body() As Byte = {1}
            If isComm Then
                Return EscapeCommPacket(EnumCPower52CmdType.查询及设置网络参数, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
            Else
                Return EscapeNetworkPacket(EnumCPower52CmdType.查询及设置网络参数, ledId, cardId, body, EnumCPower52IsNeedACK.要, 0, 0)
            End If
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "QueryNetworkCftCom")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Nineteen bytes: the set marker 0, then IP, gateway and subnet mask in 4-byte slots, the port
    ''' in 2 bytes and netID in 4. These are the same offsets at which the network-parameters reply
    ''' is read. If a helper returns more bytes than its slot holds, Array.Copy throws and Nothing
    ''' is returned.
    ''' </summary>
    Private Function GetNetWorkCfgToArray(ip As String, gate As String, subMask As String, port As UInt16, netID As Integer) As Byte()
        Try
            Dim index As Integer = 0
            Dim nt(1 + 4 + 4 + 4 + 2 + 4 - 1) As Byte
            nt(index) = 0
            index += 1
            Dim tmp() As Byte = ConvertIPStrToArr(ip)
            Array.Copy(tmp, 0, nt, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertIPStrToArr(gate)
            Array.Copy(tmp, 0, nt, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertIPStrToArr(subMask)
            Array.Copy(tmp, 0, nt, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertShortToArray(port)
            Array.Copy(tmp, 0, nt, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertInt32ToArray(netID)
            Array.Copy(tmp, 0, nt, index, tmp.Length)
            index += tmp.Length
            Return nt
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "GetNetWorkCfgToArray")
        End Try
        Return Nothing
    End Function
    Public Function SetNetworkCft(cardid As Byte, ip As String, gate As String, subMask As String, port As UInt16, netID As Integer, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' A Nothing body from GetNetWorkCfgToArray makes the frame builders return Nothing as
            ' well.
            Dim body() As Byte = GetNetWorkCfgToArray(ip, gate, subMask, port, netID)
            If isComm Then
                Return EscapeCommPacket(EnumCPower52CmdType.查询及设置网络参数, cardid, body, EnumCPower52IsNeedACK.要, 0, 0)
            Else
                Return EscapeNetworkPacket(EnumCPower52CmdType.查询及设置网络参数, ledId, cardid, body, EnumCPower52IsNeedACK.要, 0, 0)
            End If
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SetNetworkCftCom")
        End Try
        Return Nothing
    End Function
    Public Function SetCardIDAndBauteRate(cardid As Byte, br As EnumCPower52BaudRate, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' Three bytes: the set marker 0, the card ID and the baud rate code. The same cardid
            ' also addresses the frame.
            Dim body(0 + 1 + 1 + 1 - 1) As Byte
            Dim index As Integer = 0
            body(index) = 0
            index += 1
            body(index) = cardid
            index += 1
            body(index) = br
            If isComm Then
                Return EscapeCommPacket(EnumCPower52CmdType.查询及设置ID号波特率, cardid, body, EnumCPower52IsNeedACK.要, 0, 0)
            Else
                Return EscapeNetworkPacket(EnumCPower52CmdType.查询及设置ID号波特率, ledId, cardid, body, EnumCPower52IsNeedACK.要, 0, 0)
            End If
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SetNetworkCftCom")
        End Try
        Return Nothing
    End Function

    Public Function QueryCardIDAndBauteRate(ledId As Integer, isComm As Boolean) As Byte()
        Try
            ' Three bytes, made of the query marker 1 and two zero bytes. There is no card
            ' argument, and the frame is always addressed to card 1.
            Dim body(0 + 1 + 1 + 1 - 1) As Byte
            Dim index As Integer = 0
            body(index) = 1
            index += 1
            If isComm Then
                Return EscapeCommPacket(EnumCPower52CmdType.查询及设置ID号波特率, 1, body, EnumCPower52IsNeedACK.要, 0, 0)
            Else
                Return EscapeNetworkPacket(EnumCPower52CmdType.查询及设置ID号波特率, ledId, 1, body, EnumCPower52IsNeedACK.要, 0, 0)
            End If
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "QueryCardIDAndBauteRateCom")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Runs for each display-command reply raised from the RecProtocolData handler. Byte 0 of the
    ''' body is the sub-command, and buf holds the bytes after it. Only the template query,
    ''' send-to-program, enter/exit and delete sub-commands raise events here.
    ''' </summary>
    Private Sub ClassCPower5200Led_cpRecDisplayCommand(o As Object, packet As ClassCPower52Packet, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer) Handles Me.cpRecDisplayCommand
        Try
            ' buf is one byte shorter than the body, so a 1-byte body gives an empty buf. An empty
            ' body gives a negative bound and throws, which is logged.
            Dim buf(packet.Packet.Length - 2) As Byte
            Array.Copy(packet.Packet, 1, buf, 0, buf.Length)
            ' errCode starts as the success text and is replaced only when a parse fails or a
            ' known result code is found.
            Dim errCode As String = "成功"
            Select Case packet.Packet(0)
                Case EnumCPowerCCSubCommand.保存_清除数据
                Case EnumCPowerCCSubCommand.查询播放计划
                Case EnumCPowerCCSubCommand.查询节目模板方式状态参数
                    ' The structure starts at its default and FromBytes fills it; a False result
                    ' still raises the event, with the failure text in errCode.
                    Dim sp As StruQueryProgModelReturn = Nothing
                    Dim r As Boolean = sp.FromBytes(buf)
                    If Not r Then
                        errCode = "查询失败"
                    End If
                    RaiseEvent cpRecQueryProgramModel(o, packet, sp, errCode, ledSrc, itcp, ledId)
                Case EnumCPowerCCSubCommand.发送纯文本数据到指定窗口
                Case EnumCPowerCCSubCommand.发送静止文本数据到指定窗口
                Case EnumCPowerCCSubCommand.发送时钟数据到指定窗口
                Case EnumCPowerCCSubCommand.发送图像数据到指定窗口
                ' These four sub-commands share one reply layout.
                Case EnumCPowerCCSubCommand.发送文本到指定节目的指定窗口, EnumCPowerCCSubCommand.发送图片到指定节目的指定窗口, EnumCPowerCCSubCommand.发送显示时钟温度到指定节目的指定窗口, _
                        EnumCPowerCCSubCommand.发送独立节目
                    Dim sp As StruSendTxtToProgWindowRet = Nothing
                    Dim r As Boolean = sp.FromBytes(buf)
                    If Not r Then
                        ' When the reply does not parse, the header result byte selects the error
                        ' text; for example, 0x11 selects the program-number-out-of-range text.
                        ' Any unlisted code leaves the success text.
                        Select Case packet.isNeedACKOrResult
                            Case &H1 : errCode = "节目模板无效"
                            Case &H11 : errCode = "节目号超出范围"
                            Case &H12 : errCode = "窗口号超出范围"
                            Case &H13 : errCode = "定义的窗口在节目模板定义的屏大小之外"
                            Case &H80 : errCode = "当前不是节目模板方式"
                            Case Else
                        End Select
                    End If
                    ' The event fires whether or not parsing succeeded.
                    RaiseEvent cpRecSendTxtToProgWind(o, packet, sp, errCode, ledSrc, itcp, ledId)
                Case EnumCPowerCCSubCommand.发送文本数据到指定窗口
                Case EnumCPowerCCSubCommand.划分显示窗口_区域
                Case EnumCPowerCCSubCommand.进入或退出节目模板方式
                    ' Only result code 1 changes errCode here; every other code is reported as
                    ' success.
                    If packet.isNeedACKOrResult = &H1 Then errCode = "节目模板无效，不能进入节目模板方式"
                    RaiseEvent cpRecEnterExitProgModel(o, packet, errCode, ledSrc, itcp, ledId)
                Case EnumCPowerCCSubCommand.秒表计时设置
                Case EnumCPowerCCSubCommand.删除播放计划
                Case EnumCPowerCCSubCommand.删除节目
                    ' Result codes 1 and 0x80 set error texts; any other code leaves the success
                    ' text.
                    Select Case packet.isNeedACKOrResult
                        Case &H1 : errCode = "节目模板无效"
                        Case &H80 : errCode = "当前不是节目模板方式"
                        Case Else
                    End Select
                    RaiseEvent cpRecDeleteProgModel(o, packet, errCode, ledSrc, itcp, ledId)
                Case EnumCPowerCCSubCommand.设置变量值
                Case EnumCPowerCCSubCommand.设置播放计划
                Case EnumCPowerCCSubCommand.设置节目模板
                Case EnumCPowerCCSubCommand.设置节目属性
                Case EnumCPowerCCSubCommand.设置全局显示区域
                Case EnumCPowerCCSubCommand.推移及设置变量
                Case EnumCPowerCCSubCommand.退出显示_回到播放内部节目
                Case EnumCPowerCCSubCommand.选播单个预存节目_并设置变量值
                Case EnumCPowerCCSubCommand.选播预存节目_单字节
                Case EnumCPowerCCSubCommand.选播预存节目_双字节
                Case &HF
                Case &H10
                Case &H11
                Case &H89
            End Select
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "ClassCPower5200Led_cpRecDisplayCommand")
        End Try
    End Sub

    ''' <summary>
    ''' 开始发送的指令：删除节目
    ''' </summary>
    Public Function DeleteProgram(proList As List(Of Byte), deleteMode As EnumDeleteProgramMode, cardId As Byte, isComm As Boolean, ledId As Integer) As Byte()
        ' Body: the delete mode, the number of programs, then the program numbers. Deleting
        ' programs 3 and 5 gives mode, 2, 3, 5. More than 255 programs cannot fit the count byte,
        ' so the conversion throws and Nothing is returned.
        Try
            Dim body(0 + 1 + 1 + proList.Count - 1) As Byte
            Dim index As Integer = 0
            body(index) = deleteMode
            index += 1
            body(index) = proList.Count
            index += 1
            Array.Copy(proList.ToArray, 0, body, index, proList.Count)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.删除节目, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "DeleteProgram")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Public events for parsed display-command replies. Each carries the packet, an error text,
    ''' the source type and, for network replies, the connection and ID.
    ''' </summary>
    Public Event cpRecEnterExitProgModel(o As Object, packet As ClassCPower52Packet, errCode As String, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpRecQueryProgramModel(o As Object, packet As ClassCPower52Packet, qp As StruQueryProgModelReturn, errCode As String, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpRecSendTxtToProgWind(o As Object, packet As ClassCPower52Packet, qp As StruSendTxtToProgWindowRet, errCode As String, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpRecDeleteProgModel(o As Object, packet As ClassCPower52Packet, errCode As String, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)

    ''' <summary>
    ''' Dispatches each checked frame by its command byte. Most commands reply with either a short
    ''' acknowledgement or a longer query answer, and the handler tells them apart by body length.
    ''' Commands whose case is empty raise nothing. Most cases have their own Try, so a malformed
    ''' reply is logged under that command's label.
    ''' </summary>
    Private Sub ClassCPower5200Led_RecProtocolData1(o As Object, packet As ClassCPower52Packet, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer) Handles Me.RecProtocolData
        Try
            With packet
                Select Case .Command
                    Case EnumCPower52CmdType.查询版本信息
                        Try
                            Dim index As Integer = 0
                            ' Byte 0 is not read. Byte 1 is the card type, and bytes 2, 3 and 7
                            ' hold the application, logic and BIOS versions; bytes 4 to 6 are
                            ' skipped.
                            index += 1
                            Dim type As Byte = .Packet(index)
                            index += 1
                            ' Each version byte splits into two nibbles, so 0x23 becomes "2.3".
                            Dim appVer As String = (.Packet(index) >> 4) & "." & (.Packet(index) And &HF)
                            index += 1
                            Dim logicVer As String = (.Packet(index) >> 4) & "." & (.Packet(index) And &HF)
                            index += 1
                            index += 1
                            index += 1
                            index += 1
                            Dim biosVer As String = (.Packet(index) >> 4) & "." & (.Packet(index) And &HF)
                            RaiseEvent cpQueryLedVer(.Packet, ledSrc, itcp, ledId, type, appVer, logicVer, biosVer)
                        Catch ex As Exception
                            myLog.WriteException(ex, TraceEventType.Critical, "查询版本信息")
                        End Try
                    Case EnumCPower52CmdType.查询及设置ID号波特率
                        Try
                            ' A 1-byte body is the acknowledgement of a set. Longer bodies are a
                            ' query answer holding the result, the card ID and the baud rate code.
                            ' In both cases only a first byte of 1 counts as success.
                            If packet.Packet.Length = 1 Then
                                Dim index As Integer = 0
                                Dim r As EnumACKResult = EnumACKResult.失败
                                If packet.Packet(index) = &H1 Then r = EnumACKResult.成功_确认
                                RaiseEvent cpSetCardIDAndBauteRate(packet.Packet, r, ledSrc, itcp, ledId)
                            Else
                                Dim index As Integer = 0
                                Dim r As EnumACKResult = EnumACKResult.失败
                                If packet.Packet(index) = &H1 Then r = EnumACKResult.成功_确认
                                index += 1
                                Dim cardId As Byte = packet.Packet(index)
                                index += 1
                                Dim baute As EnumCPower52BaudRate = packet.Packet(index)
                                RaiseEvent cpQueryCardIDAndBauteRate(packet.Packet, r, ledSrc, itcp, ledId, cardId, baute)
                            End If
                        Catch ex As Exception
                            myLog.WriteException(ex, TraceEventType.Critical, "查询及设置ID号波特率")
                        End Try
                    Case EnumCPower52CmdType.查询及设置网络参数
                        Try

                            ' Bodies under 3 bytes are set acknowledgements. Longer ones follow
                            ' the 19-byte layout of GetNetWorkCfgToArray, with the result byte in
                            ' place of the marker.
                            If packet.Packet.Length < 3 Then
                                Dim index As Integer = 0
                                Dim r As EnumACKResult = EnumACKResult.失败
                                If packet.Packet(index) = &H1 Then r = EnumACKResult.成功_确认
                                RaiseEvent cpSetNetCfg(packet.Packet, r, ledSrc, itcp, ledId)
                            Else
                                Dim index As Integer = 0
                                Dim r As EnumACKResult = EnumACKResult.失败
                                If packet.Packet(index) = &H1 Then r = EnumACKResult.成功_确认
                                index += 1
                                ' Offsets are: result 0, IP 1 to 4, gateway 5 to 8, mask 9 to 12,
                                ' port 13 and 14, and netID from 15.
                                Dim ip As String = GetIpStrFromArr(packet.Packet, index)
                                index += 4
                                Dim gate As String = GetIpStrFromArr(packet.Packet, index)
                                index += 4
                                Dim subMask As String = GetIpStrFromArr(packet.Packet, index)
                                index += 4
                                Dim port As UInt16 = GetShortFromByteArray(packet.Packet, index)
                                index += 2
                                Dim netID As String = GetInt32FromByteArray(packet.Packet, index)
                                RaiseEvent cpQueryNetCfg(packet.Packet, r, ledSrc, itcp, ledId, ip, gate, subMask, port, netID)
                            End If
                        Catch ex As Exception
                            myLog.WriteException(ex, TraceEventType.Critical, "查询及设置网络参数")

                        End Try
                    Case EnumCPower52CmdType.查询剩余空间
                    Case EnumCPower52CmdType.交互式上传文件_Close
                    Case EnumCPower52CmdType.交互式上传文件_Open
                    Case EnumCPower52CmdType.交互式上传文件_Write
                    Case EnumCPower52CmdType.开关屏控制
                        Try
                            ' More than 4 bytes means a query answer holding the open and close
                            ' times in bytes 1 to 4; otherwise byte 0 is the set result.
                            If packet.Packet.Length > 4 Then
                                Dim index As Integer = 0
                                index += 1
                                Dim oHour As Byte = packet.Packet(index)
                                index += 1
                                Dim oMinute As Byte = packet.Packet(index)
                                index += 1
                                Dim cHour As Byte = packet.Packet(index)
                                index += 1
                                Dim cMinute As Byte = packet.Packet(index)
                                index += 1
                                RaiseEvent cpQueryLedOpenClose(packet.Packet, ledSrc, itcp, ledId, oHour, oMinute, cHour, cMinute) '开关屏控制
                            Else
                                ' r keeps the enum's default value when byte 0 is neither 0 nor 1.
                                Dim r As EnumACKResult
                                If packet.Packet(0) = &H0 Then r = EnumACKResult.失败
                                If packet.Packet(0) = &H1 Then r = EnumACKResult.成功_确认
                                RaiseEvent cpSetLedOpenClose(packet.Packet, r, ledSrc, itcp, ledId)
                            End If
                        Catch ex As Exception
                            myLog.WriteException(ex, TraceEventType.Critical, "开关屏控制")
                        End Try
                    Case EnumCPower52CmdType.快速更新文件或程序_Close
                    Case EnumCPower52CmdType.快速更新文件或程序_Open
                    Case EnumCPower52CmdType.快速更新文件或程序_Write
                    Case EnumCPower52CmdType.亮度查询和设置
                        Try
                            ' A query answer holds 24 brightness values after byte 0, the layout
                            ' that SetLedLight sends; shorter bodies are acknowledgements.
                            If packet.Packet.Length > 10 Then
                                Dim index As Integer = 1
                                Dim lightArr(24 - 1) As Byte
                                Array.Copy(packet.Packet, 1, lightArr, 0, lightArr.Length)
                                RaiseEvent cpQueryLedLight(packet, ledSrc, itcp, ledId, lightArr)
                            Else
                                Dim r As EnumACKResult
                                If packet.Packet(0) = &H0 Then r = EnumACKResult.失败
                                If packet.Packet(0) = &H1 Then r = EnumACKResult.成功_确认
                                RaiseEvent cpSetLedLight(packet, r, ledSrc, itcp, ledId)
                            End If
                        Catch ex As Exception
                            myLog.WriteException(ex, TraceEventType.Critical, "亮度查询和设置")
                        End Try
                    Case EnumCPower52CmdType.软件开关屏控制
                        ' Bodies under 4 bytes carry only the current state in byte 1; longer ones
                        ' add the open and close times in bytes 2 to 5. This case has no Try of
                        ' its own, so an exception here is logged under the handler's label.
                        If packet.Packet.Length < 4 Then
                            Dim index As Integer = 0
                            index += 1
                            Dim currentStatus As EnumCPower52OpenCloseLed = packet.Packet(index)
                            RaiseEvent cpSetSoftLedOpenClose(packet.Packet, ledSrc, itcp, ledId, currentStatus) '软件开关屏控制
                        Else
                            Dim index As Integer = 0
                            index += 1
                            Dim currentStatus As EnumCPower52OpenCloseLed = packet.Packet(index)
                            index += 1
                            Dim oHour As Byte = packet.Packet(index)
                            index += 1
                            Dim oMinute As Byte = packet.Packet(index)
                            index += 1
                            Dim cHour As Byte = packet.Packet(index)
                            index += 1
                            Dim cMinute As Byte = packet.Packet(index)
                            index += 1
                            RaiseEvent cpQuerySoftLedOpenClose(packet.Packet, ledSrc, itcp, ledId, oHour, oMinute, cHour, cMinute, currentStatus) '软件开关屏控制
                        End If
                    Case EnumCPower52CmdType.删除文件
                    Case EnumCPower52CmdType.时间查询和设置
                        With packet
                            ' Bodies under 8 bytes are set acknowledgements. An answer mirrors
                            ' GetCurrentTimeToArray, so bytes 1 to 7 are second, minute, hour,
                            ' weekday, day, month, and year minus 2000.
                            If .Packet.Length < 8 Then
                                Dim r As EnumACKResult
                                If .Packet(0) = &H0 Then r = EnumACKResult.失败
                                If .Packet(0) = &H1 Then r = EnumACKResult.成功_确认
                                RaiseEvent cpSetLedTime(packet, r, ledSrc, itcp, ledId) '时间查询和设置
                            Else
                                Dim index As Integer = 0
                                index += 1
                                Dim lSec As Byte = .Packet(index)
                                index += 1
                                Dim lMin As Byte = .Packet(index)
                                index += 1
                                Dim lHour As Byte = .Packet(index)
                                index += 1
                                Dim lWeek As Byte = .Packet(index)
                                index += 1
                                Dim lDay As Byte = .Packet(index)
                                index += 1
                                Dim lMonth As Byte = .Packet(index)
                                index += 1
                                ' A year byte n becomes 2000 + n. The DateTime constructor throws
                                ' on an impossible value such as month 0, and the outer handler
                                ' logs it without raising cpQueryLedTime.
                                Dim lYear As UInt16 = .Packet(index) + 2000
                                Dim lDate As New DateTime(lYear, lMonth, lDay, lHour, lMin, lSec)
                                RaiseEvent cpQueryLedTime(packet, ledSrc, itcp, ledId, lDate, lWeek) '时间查询和设置
                            End If
                        End With
                    Case EnumCPower52CmdType.温度湿度查询
                    Case EnumCPower52CmdType.显示命令
                        ' Display replies are forwarded to the cpRecDisplayCommand handler, which
                        ' decodes the sub-command.
                        RaiseEvent cpRecDisplayCommand(o, packet, ledSrc, itcp, ledId)
                    Case EnumCPower52CmdType.重启APP
                        With packet
                            Dim r As EnumACKResult
                            ' Restart replies are judged by the header result byte, not by the
                            ' body; the raw byte is also passed as errorCode, so values other than
                            ' 0 and 1 still reach the subscriber.
                            If .isNeedACKOrResult = &H0 Then r = EnumACKResult.失败
                            If .isNeedACKOrResult = &H1 Then r = EnumACKResult.成功_确认
                            RaiseEvent cpRestartAPP(packet, r, .isNeedACKOrResult, ledSrc, itcp, ledId)
                        End With
                    Case EnumCPower52CmdType.重启硬件
                        With packet
                            Dim r As EnumACKResult
                            If .isNeedACKOrResult = &H0 Then r = EnumACKResult.失败
                            If .isNeedACKOrResult = &H1 Then r = EnumACKResult.成功_确认
                            RaiseEvent cpRestartHardware(packet, r, .isNeedACKOrResult, ledSrc, itcp, ledId)
                        End With
                End Select
            End With
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "ClassCPower5200Led_RecProtocolData1")
        End Try

    End Sub
    ''' <summary>
    ''' Private hop between the two handlers, raised only for display-command replies.
    ''' </summary>
    Private Event cpRecDisplayCommand(o As Object, packet As ClassCPower52Packet, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    ''' <summary>
    ''' Public reply events. Acknowledgement events carry an EnumACKResult, and query events carry
    ''' the decoded values. o is the reply body, except in the time, brightness and restart events,
    ''' which pass the packet object.
    ''' </summary>
    Public Event cpQueryCardIDAndBauteRate(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, cardID As Byte, br As EnumCPower52BaudRate)
    Public Event cpQueryLedLight(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, lightArr() As Byte)
    Public Event cpQueryLedOpenClose(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, oHour As Byte, oMinute As Byte, cHour As Byte, cMinute As Byte)
    Public Event cpQueryLedTime(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, lDate As DateTime, lWeek As DayOfWeek)
    Public Event cpQueryLedVer(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, cardType As Byte, appVer As String, logicVer As String, biosVer As String)
    Public Event cpQueryNetCfg(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, ip As String, gate As String, subMask As String, port As UInt16, netID As UInt32)
    Public Event cpQuerySoftLedOpenClose(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, oHour As Byte, oMinute As Byte, cHour As Byte, cMinute As Byte, currentStatus As EnumCPower52OpenCloseLed)
    Public Event cpRestartAPP(o As Object, r As EnumACKResult, errorCode As Byte, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpRestartHardware(o As Object, r As EnumACKResult, errorCode As Byte, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetCardIDAndBauteRate(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetLedLight(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetLedOpenClose(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetLedTime(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetNetCfg(o As Object, r As EnumACKResult, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer)
    Public Event cpSetSoftLedOpenClose(o As Object, ledSrc As EnumLedDataSrcType, itcp As TITCP, ledId As Integer, currentStatus As EnumCPower52OpenCloseLed)


    ''' <summary>
    ''' 开始发送的指令：划分窗口
    ''' </summary>
    Public Function SetSplitWindow(wList As List(Of StruWindow), cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        ' At most 8 windows are accepted. The body is sized for 8 bytes per window, so 2 windows
        ' make a 17-byte body: the count plus two 8-byte entries. A window that gives more bytes
        ' overruns the body and makes Array.Copy throw.
        Try
            ' More than 8 windows returns Nothing without building a frame.
            If wList.Count > 8 Then Return Nothing
            Dim body(0 + 1 + wList.Count * 8 - 1) As Byte
            Dim index As Integer = 0
            body(index) = wList.Count
            index += 1
            For Each w As StruWindow In wList
                Dim tmp() As Byte = w.ToBytes
                Array.Copy(tmp, 0, body, index, tmp.Length)
                index += tmp.Length
            Next
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.划分显示窗口_区域, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SetSplitWindow")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 发送的指令：发送文字到指定窗口
    ''' </summary>
    Public Function SendTextDataToProgWindow(cardId As Byte, windowNo As Byte, ftxt As StruSendTxtToWindowContent, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' The body is ftxt's bytes as they are, with no extra prefix.
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.发送文本到指定节目的指定窗口, ftxt.ToBytes, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SendTextDataToWindow")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 开始发送的指令：发送图片到指定窗口
    ''' </summary>
    Public Function SendPhotoToWindow(cardId As Byte, windowNo As Byte, speed As Byte, stayTime As UInt16, pX As UInt16, pY As UInt16, pic() As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' Ten fixed bytes, then the image: window number, 0, speed, stay time in 2 bytes, the
            ' constant 1, and X and Y in 2 bytes each. A 100-byte image gives a 110-byte body.
            Dim body(0 + 1 + 1 + 1 + 2 + 1 + 2 + 2 + pic.Length - 1) As Byte
            Dim index As Integer = 0
            body(index) = windowNo
            index += 1
            body(index) = 0
            index += 1
            body(index) = speed
            index += 1
            Dim tmp() As Byte = ConvertShortToArray(stayTime)
            Array.Copy(tmp, 0, body, index, tmp.Length)
            index += tmp.Length
            body(index) = &H1
            index += 1
            tmp = ConvertShortToArray(pX)
            Array.Copy(tmp, 0, body, index, tmp.Length)
            index += tmp.Length
            tmp = ConvertShortToArray(pY)
            Array.Copy(tmp, 0, body, index, tmp.Length)
            index += tmp.Length
            Array.Copy(pic, 0, body, index, pic.Length)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.发送图像数据到指定窗口, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SendPhotoToWindow")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 开始发送的指令：发送静止文本数据到指定窗口
    ''' </summary>
    Public Function SendStaticTextToWindow(windowNo As Byte, staticText As StruStaticText, cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            Dim tmp() As Byte = staticText.ToBytes
            ' The body is the window number followed by the static-text bytes.
            Dim body(0 + 1 + tmp.Length - 1) As Byte
            Dim index As Integer = 0
            body(index) = windowNo
            index += 1
            Array.Copy(tmp, 0, body, index, tmp.Length)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.发送静止文本数据到指定窗口, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SendStaticTextToWindow")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 开始发送的指令：发送显示时钟数据到指定窗口
    ''' </summary>
    Public Function SendTime(winNo As Byte, strClock As StruLedClockFormat) As Byte()
        ' Unlike the other display builders, this returns the bare body, window number then clock
        ' format, with no sub-command and no framing; EscapePacketDisplay is public and can add
        ' both.
        Try
            Dim body(0 + 1 + strClock.ToBytes.Length - 1) As Byte
            Dim index As Integer = 0
            body(index) = winNo
            index += 1
            Dim tmp() As Byte = strClock.ToBytes
            Array.Copy(tmp, 0, body, index, tmp.Length)
            Return body
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SendTime")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 开始发送的指令：退出显示回到播放内部预存节目
    ''' </summary>
    Public Function ExitDisplayPlayInternalProgram(cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' The body is resized to zero bytes, so the frame carries only the sub-command byte.
            Dim body(0) As Byte
            Array.Resize(body, 0)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.退出显示_回到播放内部节目, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "ExitDisplayPlayInternalProgram")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 开始发送的指令：保存__清除数据
    ''' </summary>
    Public Function SaveClearData(sc As EnumSaveOrClear, cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' Three bytes: the save or clear code followed by two zero bytes.
            Dim body(0 + 1 + 1 + 1 - 1) As Byte
            Dim index As Integer = 0
            body(index) = sc
            index += 1
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.保存_清除数据, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SaveClearData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 开始发送的指令：选播预存节目-单字节
    ''' </summary>
    Public Function SelectDisplayInternalProgSingle(cardId As Byte, isSave As EnumYesOrNo, ProgramList() As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' Body: save flag, number of programs, then the program numbers. More than 255
            ' programs throws when the count is stored.
            Dim body(0 + 1 + 1 + ProgramList.Length - 1) As Byte
            Dim index As Integer = 0
            body(index) = isSave
            index += 1
            body(index) = ProgramList.Length
            index += 1
            Array.Copy(ProgramList, 0, body, index, ProgramList.Length)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.选播预存节目_单字节, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SelectDisplayInternalProg")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 开始发送的指令：发送文本到指定窗口
    ''' </summary>
    Public Function SendPureTextToWindow(winNo As Byte, pureTxt As StruPureText, cardId As Byte, isComm As Boolean, Optional ledId As Integer = 0) As Byte()
        Try
            ' Resizing appends one zero byte after the text: a 5-byte text becomes 6 bytes and,
            ' with the window number in front, a 7-byte body.
            Dim tmp() As Byte = pureTxt.ToBytes
            Array.Resize(tmp, tmp.Length + 1)
            Dim body(0 + 1 + tmp.Length - 1) As Byte
            Dim index As Integer = 0
            body(index) = winNo
            index += 1
            Array.Copy(tmp, 0, body, index, tmp.Length)
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.发送纯文本数据到指定窗口, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SendTextToWindow")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 开始发送的指令：设置节目模板
    ''' </summary>
    Public Function SetProgramModel(colorDepth As StruColorDepth, width As UInt16, height As UInt16, windowList As List(Of StruWindow),
                                   modelProperty As StruSetProgramModelProperty, model As StruProgramTemplateText,
                                    cardId As Byte, isComm As Boolean, ledId As Integer) As Byte()
        ' Body: color depth byte, width and height in 2 bytes each, window count, property byte,
        ' the template text, then each window's bytes in list order. With a 10-byte text and two
        ' windows giving 8 bytes each, the body is 7 + 10 + 16 = 33 bytes.
        Try
            Dim tmp() As Byte = model.ToBytes
            ' Starts empty and grows by each window's bytes; index tracks where the next window
            ' goes.
            Dim emptyTmp(1 - 1) As Byte '播放参数表文本
            Array.Resize(emptyTmp, 0)
            Dim index As Integer = 0
            For Each w As StruWindow In windowList
                Dim bufWin() As Byte = w.ToBytes
                Array.Resize(emptyTmp, emptyTmp.Length + bufWin.Length)
                Array.Copy(bufWin, 0, emptyTmp, index, bufWin.Length)
                index += bufWin.Length
            Next
            ' Sized from the fixed 7 bytes, the template text and the accumulated window bytes.
            Dim body(0 + 1 + 2 + 2 + 1 + 1 + tmp.Length + emptyTmp.Length - 1) As Byte '节目模板文本
            index = 0
            body(index) = colorDepth.ToByte
            index += 1
            Dim t() As Byte = ConvertShortToArray(width)
            Array.Copy(t, 0, body, index, t.Length)
            index += t.Length
            t = ConvertShortToArray(height)
            Array.Copy(t, 0, body, index, t.Length)
            index += t.Length
            ' The count is taken from the list, so it matches the window entries appended at the
            ' end.
            body(index) = windowList.Count
            index += 1
            body(index) = modelProperty.ToByte
            index += 1
            Array.Copy(tmp, 0, body, index, tmp.Length) '节目模板文本
            index += tmp.Length
            Array.Copy(emptyTmp, 0, body, index, emptyTmp.Length) '播放参数表
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.设置节目模板, body, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "SetProgramModel")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 开始发送的指令：进入或退出节目模板文
    ''' </summary>
    Public Function EnterExitProgramModel(ee As StruEnterExitProgram, cardId As Byte, isComm As Boolean, ledId As Integer) As Byte()
        Try
            Dim bufFlag As Byte = ee.ToByte
            ' The body is the single byte from ee.ToByte.
            Dim buf() As Byte = {ee.ToByte}
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.进入或退出节目模板方式, buf, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "EnterExitProgramModel")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 开始发送的指令：查询节目模板方式状态参数
    ''' </summary>
    Public Function QueryProgramModelPara(qm As StruQueryProgramModel, cardId As Byte, ledId As Integer, isComm As Boolean) As Byte()
        Try
            ' The parameter order here is cardId, ledId, isComm, unlike most builders, which take
            ' isComm before ledId.
            Dim buf() As Byte = {qm.ToByte}
            Return EscapePacketDisplay(EnumCPowerCCSubCommand.查询节目模板方式状态参数, buf, cardId, isComm, ledId)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "QueryProgramModelPara")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 封装显示命令数据包
    ''' </summary>
    Public Function EscapePacketDisplay(ByVal cc As EnumCPowerCCSubCommand, body() As Byte, cardId As Byte, isComm As Boolean, Optional LedId As Integer = -1) As Byte()
        ' Every display builder ends here. The sub-command byte is put before the body, and the
        ' result is sent as the display command with packet number 0 and last packet number 0. An
        ' empty body produces a frame body of just the sub-command byte, and a Nothing body
        ' returns Nothing. LedId defaults to -1 here rather than the 0 used elsewhere.
        If body Is Nothing Then Return Nothing
        Dim tmp(0 + body.Length + 1 - 1) As Byte
        Dim index As Integer = 0
        ' The sub-command goes first, at the body byte 0 from which the display reply handler also
        ' reads the sub-command.
        tmp(index) = cc
        index += 1
        Array.Copy(body, 0, tmp, index, body.Length)
        If isComm Then
            ' isComm selects the serial frame with flags and escaping; otherwise the network frame
            ' with the ID prefix is built.
            Return EscapeCommPacket(EnumCPower52CmdType.显示命令, cardId, tmp, EnumCPower52IsNeedACK.要, 0, 0)
        Else
            Return EscapeNetworkPacket(EnumCPower52CmdType.显示命令, LedId, cardId, tmp, EnumCPower52IsNeedACK.要, 0, 0)
        End If
    End Function


End Class

End Namespace
