' Simulates a Jet terminal over TCP: it connects on construction, and every 60 seconds sends a
' sync frame and a fixed position frame. EscapBasicPakcet builds each outgoing frame from header
' 55 7A, a command byte, a big-endian body length, a spare byte, the body and a trailing checksum.
' Incoming bytes flow from itcp_DataArrival through BatchRec into the packet assembler.
' batchEntir_RecEntirePacket parses and checks each complete frame, then passes it on through the
' private recProtocolData event. The dispatcher answers registration and dispatch-call commands
' over the connection reported as sender, and logs text messages.
Imports System.Timers
Imports CommonDll
Imports NetLibrary

Namespace TordaTor
Public Class ClassJetTerminalProtocol
    Dim terminalID As String
    Dim WithEvents heartTimer As New Timers.Timer
    Dim WithEvents itcp As New ClassTcpClient
    ''' <summary>
    ''' Frame header for received data (AA 75), handed to the assembler; outgoing frames start with
    ''' 55 7A instead.
    ''' </summary>
    Dim recHeader() As Byte = {&HAA, &H75}
    ''' <summary>
    ''' Fed by BatchRec; its RecEntirePacket event delivers complete frames to
    ''' batchEntir_RecEntirePacket.
    ''' </summary>
    Dim WithEvents batchEntir As New ClassBatchEntirePacket(recHeader, Nothing)
    Public Sub New(ByVal tid As String, ByVal ip As String, ByVal port As Integer)
        terminalID = tid
        With heartTimer
            ' 60000 ms, so heartTimer_Elapsed sends its sync and position frames once per minute.
            .Interval = 60000
            .Start()
        End With
        itcp.Connect(ip, port, True)
    End Sub
    Public Function EscapBasicPakcet(ByVal cmd As EnumCommand, ByVal data() As Byte) As Byte()
        Try
            ' Seven framing bytes surround the body: for a 2-byte body the array is 9 bytes, with
            ' header at 0-1, command at 2, length at 3-4, byte 5 left zero, body at 6-7 and
            ' checksum at 8.
            Dim array(6 + data.Length + 1 - 1) As Byte
            Dim index = 0
            array(index) = &H55
            index += 1
            array(index) = &H7A
            index += 1
            array(index) = cmd
            index += 1
            ' Body length is written big-endian in two bytes, so only the low 16 bits of the
            ' length are carried.
            array(index) = data.Length >> 8 And &HFF
            index += 1
            array(index) = data.Length And &HFF
            index += 1
            ' Byte 5 is skipped and stays zero; on received frames the same position carries the
            ' result code.
            index += 1
            System.Array.Copy(data, 0, array, index, data.Length)
            index += data.Length
            ' The checksum is computed over the whole array while its final slot is still zero,
            ' then stored in that slot.
            array(index) = ModuleCRC.GetXorCrcLastIsCrc(array)
            Return array
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EscapBasicPakcet")
        End Try
        Return Nothing
    End Function
    Public Function GetEmptyPacket(ByVal cmd As EnumCommand) As Byte()
        Try
            ' A one-element array is shrunk to length zero, so the empty frame is just the seven
            ' framing bytes.
            Dim emptyData(0) As Byte
            Array.Resize(emptyData, 0)
            Return EscapBasicPakcet(cmd, emptyData)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEmptyPacket")
        End Try
        Return Nothing
    End Function
    Public Function SendTxt(ByVal txt As String) As Byte()
        Try
            Dim data2 = System.Text.Encoding.BigEndianUnicode.GetBytes(txt)
            ' UTF-16BE gives two bytes per character, so the body is fixed at 140 bytes: 70
            ' characters at most, longer text cut off, shorter text zero-padded; "Hi" is 4 bytes
            ' plus 136 zeros.
            Array.Resize(data2, 140)
            Return EscapBasicPakcet(EnumCommand.下发GPRS短信, data2)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTxt")
        End Try
        Return Nothing
    End Function
    Public Function SendDianZhao(ByVal srcStrPos As String, ByVal dstStrPos As String, serialNo As Byte) As Byte()
        Try
            Dim date1 = ConvertDateToBcd(Now)
            Dim des1 = System.Text.Encoding.BigEndianUnicode.GetBytes("客户位置")
            Dim des2 = System.Text.Encoding.BigEndianUnicode.GetBytes("目的地")
            Dim data1 = System.Text.Encoding.BigEndianUnicode.GetBytes(srcStrPos)
            Dim data2 = System.Text.Encoding.BigEndianUnicode.GetBytes(dstStrPos)
            ' Size is the serial byte, the BCD timestamp, both labels, both values and three
            ' two-byte separators.
            Dim array(1 + date1.Length + des1.Length + 2 + data1.Length + 2 + des2.Length + 2 + data2.Length - 1) As Byte
            Dim index = 0
            array(index) = serialNo
            index += 1
            System.Array.Copy(date1, 0, array, index, date1.Length)
            index += date1.Length
            System.Array.Copy(des1, 0, array, index, des1.Length)
            index += des1.Length
            ' 00 3A is a UTF-16BE colon between a label and its value; the 00 3B written later is
            ' a UTF-16BE semicolon between the two label/value pairs.
            array(index) = 0
            index += 1
            array(index) = &H3A
            index += 1
            System.Array.Copy(data1, 0, array, index, data1.Length)
            index += data1.Length
            array(index) = 0
            index += 1
            array(index) = &H3B
            index += 1
            System.Array.Copy(des2, 0, array, index, des2.Length)
            index += des2.Length
            array(index) = 0
            index += 1
            array(index) = &H3A
            index += 1
            System.Array.Copy(data2, 0, array, index, data2.Length)
            index += data2.Length
            Return EscapBasicPakcet(EnumCommand.电召命令, array)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDianZhao")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Raised only for frames whose checksum matches, and handled by
    ''' ClassJetProtocol_recProtocolData in this class.
    ''' </summary>
    Private Event recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, body() As Byte)
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal itcp As NetLibrary.TITCP)
        Try
            batchEntir.BatchEntirePacketForTordaTor(recBytes, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub
    ''' <summary>
    ''' Reads command at offset 2, big-endian length at 3-4, result at 5, body from 6 and checksum
    ''' right after the body. A frame shorter than 7 plus the declared length makes the copy or
    ''' index throw, which is logged. A checksum mismatch drops the frame without notice; otherwise
    ''' the assembler's sender is passed on unchanged.
    ''' </summary>
    Private Sub batchEntir_RecEntirePacket(sender As Object, ByVal entirePakcet() As Byte) Handles batchEntir.RecEntirePacket
        Try
            Dim index = 0
            Dim buf() As Byte
            index += 2
            Dim cmd As EnumCommand = entirePakcet(index)
            index += 1
            Dim len As UInt16 = entirePakcet(index)
            len = len << 8
            index += 1
            len = len + entirePakcet(index)
            index += 1
            Dim result As EnumResult = entirePakcet(index)
            index += 1
            ReDim buf(len - 1)
            Array.Copy(entirePakcet, index, buf, 0, len)
            index += len
            Dim crc As Byte = entirePakcet(index)
            Dim acrc As Byte = ModuleCRC.GetXorCrcLastIsCrc(entirePakcet)
            If acrc <> crc Then Exit Sub
            RaiseEvent recProtocolData(sender, cmd, result, buf)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "batchEntir_RecEntirePacket")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the 32-byte registration body: terminal ID bytes, "jet01", then the fixed groups 01
    ''' 21 19, 01 01 and 02 02 back to back, with the rest zero. There is no Try, so a terminal ID
    ''' long enough to overrun 32 bytes throws into the caller.
    ''' </summary>
    Public Function GenerateRegisterPacket() As Byte()
        Dim body(32 - 1) As Byte
        Dim data() As Byte
        data = ModuleString.ConvertStringToArray(terminalID)
        Dim index = 0
        Array.Copy(data, 0, body, index, data.Length)
        index += data.Length
        data = ModuleString.ConvertStringToArray("jet01")
        Array.Copy(data, 0, body, index, data.Length)

        index += data.Length
        data = New Byte() {1, &H21, &H19}
        Array.Copy(data, 0, body, index, data.Length)
        index += data.Length
        data = New Byte() {1, 1}
        Array.Copy(data, 0, body, index, data.Length)
        index += data.Length
        data = New Byte() {2, 2}
        Array.Copy(data, 0, body, index, data.Length)
        index += data.Length
        Return body
    End Function
    ''' <summary>
    ''' Dispatches verified frames by command and replies on the connection carried as sender; a
    ''' sender that is not a TITCP makes the cast throw, which is logged.
    ''' </summary>
    Private Sub ClassJetProtocol_recProtocolData(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, body() As Byte) Handles Me.recProtocolData
        Try
            Dim tcpa As TITCP = CType(sender, TITCP)
            Dim index = 0
            Select Case cmd
                Case EnumCommand.设备注册包
                    tcpa.Send(EscapBasicPakcet(cmd, GenerateRegisterPacket))
                Case EnumCommand.电召命令
                    Dim serialNo = body(index)
                    index += 1
                    ' Each of the six bytes is BCD: Hex turns &H24 into the text 24, read as
                    ' decimal, so the year becomes 24 + 2000 = 2024; the order is year, month,
                    ' day, hour, minute, second.
                    Dim dt = New DateTime(Hex(body(index)) + 2000, Hex(body(index + 1)), Hex(body(index + 2)), Hex(body(index + 3)), Hex(body(index + 4)), Hex(body(index + 5)))
                    index += 6
                    ' Everything after the serial and timestamp is decoded as UTF-16BE text.
                    Dim txt = System.Text.Encoding.BigEndianUnicode.GetString(body, index, body.Length - index)
                    ClassMyLog.WriteEntry(String.Format("收到电召命令：序号：{0},日期：{1},内容：{2}", serialNo, dt, txt))
                    Dim sendBody(1) As Byte
                    sendBody(0) = serialNo
                    ' The acknowledgement body echoes the received serial number followed by the
                    ' fixed code 2.
                    sendBody(1) = &H2
                    tcpa.Send(EscapBasicPakcet(cmd, sendBody))
                Case EnumCommand.下发GPRS短信
                    Dim smsTxt = System.Text.Encoding.BigEndianUnicode.GetString(body)
                    ClassMyLog.WriteEntry("收到短信" + smsTxt)
                Case Else
                    ClassMyLog.WriteEntry("收到未知命令" + BitConverter.ToString(body))
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassJetProtocol_recProtocolData")
        End Try
    End Sub

    Private Function GetStringFromBytesSplitWithDot(ByVal b() As Byte, ByVal index As Integer, ByVal len As Byte) As String
        Try
            Dim i = 0
            Dim s = String.Empty
            While i < len
                s = s & b(index + i) & "."
                i += 1
            End While
            ' Drops the trailing dot; with len 0 the string is empty, Left receives -1 and throws,
            ' so the Catch logs and String.Empty is returned.
            s = Left(s, s.Length - 1)
            Return s
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetStringFromBytesSplitWithDot")
        End Try
        Return String.Empty
    End Function
    Public Event RecDianZhaoAckResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumDianZhaoResult, ByVal data() As Byte, serialNo As Byte, tid As String)
    Public Event RecQueryVer(ByVal sender As Object, ByVal cmd As EnumCommand, model As String, hardVer As String, lcdVer As String, ByVal data() As Byte, tid As String)
    Public Event RecPosPacket(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal sm As ClassSendMsg, ByVal data() As Byte)
    Public Event RecCancelAlertCutOilResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, tid As String)
    Public Event RecNormalCommandResult(ByVal sender As Object, ByVal cmd As EnumCommand, ByVal result As EnumResult, ByVal data() As Byte, tid As String)

    Private Sub heartTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles heartTimer.Elapsed
        ' An empty sync frame followed by a position frame for the fixed coordinates 113.25, 36.5
        ' with angle 10 and speed 10.
        itcp.Send(GetEmptyPacket(EnumCommand.同步包))
        itcp.Send(GeneratePos(113.25, 36.5, 10, 10))
    End Sub
    ''' <summary>
    ''' Fills a 30-byte position body and frames it with the position command; bytes not written by
    ''' the fields stay zero.
    ''' </summary>
    Public Function GeneratePos(ByVal lng As Double, ByVal lat As Double, ByVal angle As Short, ByVal speed As Short) As Byte()
        Dim data(30 - 1) As Byte
        Dim buf() As Byte
        buf = New Byte() {1, 1, 1}
        Dim index = 0
        Array.Copy(buf, 0, data, index, buf.Length)
        index += buf.Length
        ' Degrees stay in the upper digits and the fraction becomes thousandths of a minute:
        ' 113.25 gives 113 * 100000 + 0.25 * 60 * 1000 = 11315000, requested as 8 BCD digits.
        buf = GetBCDArray(Int(lng) * 100000 + (lng - Int(lng)) * 60 * 1000, 8, "")
        Array.Copy(buf, 0, data, index, buf.Length)
        ' Advances a fixed 4 bytes regardless of buf.Length.
        index += 4
        ' Same scaling for latitude: 36.5 gives 3600000 + 30000 = 3630000.
        buf = GetBCDArray(Int(lat) * 100000 + (lat - Int(lat)) * 60 * 1000, 8, "")
        Array.Copy(buf, 0, data, index, buf.Length)
        index += 4
        data(index) = &HD1
        index += 1
        ' Angle is sent in hundredths (10 becomes 1000) and speed, below, in tenths (10 becomes
        ' 100).
        buf = ConvertShortToArray(CInt(angle * 100))
        Array.Copy(buf, 0, data, index, buf.Length)
        index += buf.Length
        buf = ConvertShortToArray(CInt(speed * 10))
        Array.Copy(buf, 0, data, index, buf.Length)
        index += buf.Length
        buf = ConvertDateToBcd(Now)
        Array.Copy(buf, 0, data, index, buf.Length)
        index += buf.Length
        buf = ConvertInt32ToArray(0)
        Array.Copy(buf, 0, data, index, buf.Length)
        index += buf.Length
        Return EscapBasicPakcet(EnumCommand.经纬度包, data)
    End Function
    Private Sub itcp_ConnectedState(sender As Object, connectState As TcpClientConnState) Handles itcp.ConnectedState

    End Sub
    Private Sub itcp_DataArrival(sender As Object, ar As TcpClientConnState, data() As Byte) Handles itcp.DataArrival
        ' Passes each received chunk with the connection it arrived on, so the dispatcher can
        ' reply through that connection.
        BatchRec(data, ar.Itcp)
    End Sub
End Class
End Namespace
