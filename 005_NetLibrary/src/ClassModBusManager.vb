' Builds and checks Modbus-style frames for boards on a 485 bus: a CRC-16 routine, builders for
' request and reply frames, and a parser that checks a received frame's CRC, splits it into
' address, function code and body, and raises one typed event per function code. The builders and
' the parser all use the same CRC routine, so the CRC byte order that a builder appends is the
' order the parser compares against the last two bytes. A second class lets one thread block in
' SendCmd until another thread hands over a matching terminal and sensor result through
' RecSensorData, or until the wait runs out.
Imports CommonDll
Imports CommonDll.ClassMyLog

''' <summary>
''' Holds no state. Each builder appends CRCModbus output to the frame, and GetDataBody raises the
''' events declared below, with the caller's tag as sender.
''' </summary>
Public Class ClassModBusManager
    ''' <summary>
    ''' Computes CRC-16 with initial value FFFF and reflected polynomial A001. Each byte is XORed
    ''' into the low bits, then the register shifts right eight times, and A001 is XORed in whenever
    ''' the dropped bit was 1. For example, input byte 01 gives FFFE; the first shift drops a 0 and
    ''' gives 7FFF; the second drops a 1 and gives 3FFF xor A001 = 9FFE.
    ''' </summary>
    Public Function CRCModbus(data() As Byte) As Byte()
        Dim tmp() As Byte = data.Clone()
        Dim len As Integer = tmp.Length
        Dim crc As Integer = &HFFFF
        Dim ret() As Byte

        For i As Integer = 0 To len - 1
            If tmp(i) < 0 Then
                crc = crc Xor (tmp(i) + 256)
            Else

                crc = crc Xor tmp(i)

            End If

            ' The counter is only used to repeat the step eight times, once per bit of the current
            ' byte.
            For j As Integer = 8 To 1 Step -1

                If (crc And &H1) <> 0 Then
                    crc = crc >> 1
                    crc = crc Xor &HA001
                Else

                    crc = crc >> 1


                End If
            Next
        Next


        ' The two bytes from ConvertShortToArray come back in swapped order. Every builder appends
        ' them unchanged, and the parsers compare index 0 with the second-to-last received byte,
        ' so that order is the wire order.
        ret = ModulePacket.ConvertShortToArray(CUShort(crc))
        Return {ret(1), ret(0)}
    End Function


    ''' <summary>
    ''' Same algorithm and output as CRCModbus, but Shared, so GetSendBytesShared can run without an
    ''' instance.
    ''' </summary>
    Public Shared Function CRCModbusShared(data() As Byte) As Byte()
        Dim tmp() As Byte = data.Clone()
        Dim len As Integer = tmp.Length
        Dim crc As Integer = &HFFFF
        Dim ret() As Byte

        For i As Integer = 0 To len - 1
            If tmp(i) < 0 Then
                crc = crc Xor (tmp(i) + 256)
            Else

                crc = crc Xor tmp(i)

            End If

            For j As Integer = 8 To 1 Step -1

                If (crc And &H1) <> 0 Then
                    crc = crc >> 1
                    crc = crc Xor &HA001
                Else

                    crc = crc >> 1


                End If
            Next
        Next


        ret = ModulePacket.ConvertShortToArray(CUShort(crc))
        Return {ret(1), ret(0)}
    End Function

    ''' <summary>
    ''' Returns True only when the trailing two bytes equal the CRC of everything before them, and
    ''' then reports the first byte as the sensor address. sensorID is left unchanged when the
    ''' result is False.
    ''' </summary>
    Public Function IsModbus(data() As Byte, ByRef sensorID As Byte) As Boolean
        ' Five bytes is the smallest frame accepted here: address, function code, at least one
        ' body byte, and two CRC bytes.
        If data.Length < 5 Then
            Return False
        End If

        Dim tmp(0) As Byte
        ' tmp grows from one element to the frame length minus two, so it holds exactly the bytes
        ' the CRC covers.
        Array.Resize(tmp, data.Length - 2)
        Array.Copy(data, 0, tmp, 0, tmp.Length)

        Dim crc() As Byte = CRCModbus(tmp)

        If crc(0) <> data(data.Length - 2) Or crc(1) <> data(data.Length - 1) Then
            Return False
        End If


        Dim c As Integer = 0
        sensorID = data(c)

        Return True
    End Function

    ''' <summary>
    '''  生成发往485板的发送字节
    ''' </summary>
    ''' <param name="d485">485板物理地址</param>
    ''' <param name="cmd">命令</param>
    ''' <param name="dstReg">目标寄存器</param>
    ''' <param name="data">数据</param>
    ''' <returns></returns>
    Public Function GenerateRecBytes(d485 As Byte, cmd As EnumModbusFuncCode, dstReg As Integer, data() As Byte) As Byte()
        ' Builds a frame in the same shape the board sends back, so a board's reply can be
        ' simulated. For codes in neither group, the result is an empty array.
        Select Case cmd
            Case EnumModbusFuncCode.读取线圈状态, EnumModbusFuncCode.读取输入位状态, EnumModbusFuncCode.读取保持寄存器, EnumModbusFuncCode.读取输入寄存器
                ' The array is 3 + data.Length bytes: address, function code, byte count, then
                ' data. CRC is computed over all of it before two more bytes are added to hold it.
                Dim snd(3 + data.Length - 1 + 1 - 1) As Byte
                Dim c As Integer = 0
                snd(c) = d485
                c += 1
                snd(c) = cmd
                c += 1
                snd(c) = CByte(data.Length)
                c += 1
                Array.Copy(data, 0, snd, c, data.Length)
                c += 2
                Dim tmp As Byte() = CRCModbus(snd)
                c = snd.Length
                Array.Resize(snd, snd.Length + 2)
                Array.Copy(tmp, 0, snd, c, tmp.Length)
                Return snd
            Case EnumModbusFuncCode.写单线圈, EnumModbusFuncCode.写单寄存器
                'xx XX yyyy ZZZZ crc
                'XXX 功能码
                'yyyy 寄存器起始地址
                Dim snd(3 + data.Length - 1 + 1 + 1 - 1) As Byte
                ' The array is 4 + data.Length bytes: address, function code, two register bytes,
                ' then data, which should be two bytes for a single write.
                Dim c As Integer = 0
                snd(c) = d485
                c += 1
                snd(c) = cmd
                c += 1
                ' dstReg is cast to UShort, so it must lie between 0 and 65535 or the conversion
                ' throws.
                Dim tmp As Byte() = ModulePacket.ConvertShortToArray(CUShort(dstReg))
                Array.Copy(tmp, 0, snd, c, tmp.Length)
                c += 2
                Array.Copy(data, 0, snd, c, data.Length)
                c += 2
                tmp = CRCModbus(snd)
                c = snd.Length
                Array.Resize(snd, snd.Length + 2)
                Array.Copy(tmp, 0, snd, c, tmp.Length)
                Return snd
        End Select

        Return {}
    End Function

    ''' <summary>
    ''' Each event passes the full received frame as recData together with decoded fields, so
    ''' handlers can re-read anything that was not decoded.
    ''' </summary>
    Public Event RecWriteResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, addr As UInt16, value As UInt16, status() As Byte)
    Public Event RecReadResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, count As Byte, status() As Byte)
    Public Event RecReadFaultResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, faultValue As Byte)
    Public Event RecReadSlaveIdResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, count As Byte, slaveId As Byte, runIndicateor As Byte, additionalData() As Byte)
    Public Event RecReadEventResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, status As UInt16, eventCount As UInt16)
    Public Event RecReadCommEventResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, status As UInt16, eventCount As UInt16, msgCount As UInt16, events() As Byte)


    ''' <summary>
    ''' 输入485板发过来的原始数据，分析出数据结构体
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    Public Function GetDataBody(data() As Byte, ByRef sensorID As Byte, ByRef funcCode As EnumModbusFuncCode, tag As Object) As Byte()
        ' Steps are: reject null or short input, check the CRC, read address and function code,
        ' copy the body, then decode the body per function code and raise the matching event. Any
        ' exception, such as a count byte larger than the bytes present, is logged and gives
        ' Nothing.
        Try
            If data Is Nothing Then
                Return Nothing
            End If

            If data.Length < 5 Then
                Return Nothing
            End If

            Dim tmp(0) As Byte
            Array.Resize(tmp, data.Length - 2)
            Array.Copy(data, 0, tmp, 0, tmp.Length)

            Dim crc() As Byte = CRCModbus(tmp)

            If crc(0) <> data(data.Length - 2) Or crc(1) <> data(data.Length - 1) Then
                Return Nothing
            End If


            ' sensorID and funcCode are ByRef, so the caller sees them even when a later decoding
            ' step throws.
            Dim c As Integer = 0
            sensorID = data(c)
            c += 1
            funcCode = data(c)
            c += 1

            ' ret is the body between the function code and the CRC, data.Length - 4 bytes; an
            ' 8-byte write echo gives a 4-byte body.
            Dim ret(data.Length - c - 2 - 1) As Byte
            Array.Copy(data, c, ret, 0, ret.Length)

            Select Case funcCode
                Case EnumModbusFuncCode.写单线圈, EnumModbusFuncCode.写单寄存器, EnumModbusFuncCode.写多线圈, EnumModbusFuncCode.写多寄存器
                    ' Address and value are read high byte first; bytes 00 10 give register 16.
                    Dim addr As Integer = data(c)
                    addr = addr << 8
                    c += 1
                    addr += data(c)

                    c += 1
                    Dim value As Integer = data(c)
                    value = value << 8
                    c += 1
                    value += data(c)

                    c += 1
                    Dim status(1) As Byte
                    ' After c moves past the value, c - 2 points back at the value's two bytes, so
                    ' status holds them as raw bytes.
                    Array.Copy(data, c - 2, status, 0, status.Length)
                    RaiseEvent RecWriteResult(tag, data, sensorID, funcCode, CUShort(addr), CUShort(value), status)
                Case EnumModbusFuncCode.读取线圈状态, EnumModbusFuncCode.读取输入位状态, EnumModbusFuncCode.读取保持寄存器, EnumModbusFuncCode.读取输入寄存器
                    ' The first body byte is the byte count, and exactly that many bytes after it
                    ' go into status.
                    Dim count As Integer = data(c)
                    c += 1

                    Dim status(count - 1) As Byte
                    Array.Copy(data, c, status, 0, status.Length)

                    RaiseEvent RecReadResult(tag, data, sensorID, funcCode, CByte(count), status)
                Case EnumModbusFuncCode.读取异常状态
                    Dim faultValue As Integer = data(c)
                    RaiseEvent RecReadFaultResult(tag, data, sensorID, funcCode, CByte(faultValue))
                Case EnumModbusFuncCode.报告从机标识
                    Dim count As Byte = data(c)
                    c += 1
                    Dim slave_id As Byte = data(c)
                    c += 1
                    Dim idf As Byte = data(c)
                    c += 1
                    ' The upper bound count - 3 gives count - 2 bytes: the byte count includes the
                    ' slave id and run indicator bytes already read.
                    Dim ad(count - 1 - 1 - 1) As Byte
                    Array.Copy(data, c, ad, 0, ad.Length)
                    RaiseEvent RecReadSlaveIdResult(tag, data, sensorID, funcCode, count, slave_id, idf, ad)
                Case EnumModbusFuncCode.读取事件计数
                    Dim status As UInt16 = data(c)
                    c += 1
                    status = status << 8
                    status += data(c)
                    c += 1

                    Dim eventCount As UInt16 = data(c)
                    c += 1
                    eventCount = eventCount << 8
                    eventCount += data(c)
                    c += 1

                    RaiseEvent RecReadEventResult(tag, data, sensorID, funcCode, status, eventCount)
                Case EnumModbusFuncCode.读取通信事件记录
                    Dim b_num As Byte = data(c)
                    c += 1
                    ' Status, event count and message count are three 16-bit fields read with the
                    ' shared helper, six bytes in all.
                    Dim status As UInt16 = ModulePacket.GetShortFromByteArray(data, c)
                    c += 2
                    Dim eventCount As UInt16 = ModulePacket.GetShortFromByteArray(data, c)
                    c += 2
                    Dim msgCount As UInt16 = ModulePacket.GetShortFromByteArray(data, c)
                    c += 2

                    ' events gets b_num - 6 bytes, the byte count minus those three 16-bit fields.
                    Dim events(b_num - 6 - 1) As Byte
                    Array.Copy(data, c, events, 0, events.Length)
                    RaiseEvent RecReadCommEventResult(tag, data, sensorID, funcCode, status, eventCount, msgCount, events)
            End Select
            ' The body is returned for any CRC-valid frame, including function codes that raise no
            ' event.
            Return ret
        Catch ex As Exception
            WriteException(ex, "ClassModBusManager_ GetDataBody")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an 8-byte frame: address, function byte 1, then 0, newID, 0, 0, and the CRC of those
    ''' six bytes at index 6.
    ''' </summary>
    Public Function GetWritePM25IDBytes(addr As Byte, ByVal newID As Byte) As Byte()
        Dim ret() As Byte = {addr, 1, 0, newID, 0, 0, 0, 0}
        Dim crcAddrIndex As Integer = 6
        Dim tmp(ret.Length - 2 - 1) As Byte
        Array.Copy(ret, 0, tmp, 0, tmp.Length)
        Dim tmp_crc() As Byte = CRCModbus(tmp)
        Array.Copy(tmp_crc, 0, ret, crcAddrIndex, tmp_crc.Length)
        Return ret
    End Function

    Public Function GetSendBytes(_485ID As Byte, funcCode As EnumModbusFuncCode, registerAddr As Integer, registerNum As Integer, Optional data() As Byte = Nothing) As Byte()
        If data Is Nothing Then
            ' A missing data array becomes empty, so the write branch copies nothing and adds no
            ' length.
            ReDim data(-1)
        End If

        Dim tmp As Byte() = ModulePacket.ConvertShortToArray(CUShort(registerAddr))
        ' The buffer starts at eight bytes and is later cut or grown to c + 2. Data longer than
        ' four bytes does not fit, and Array.Copy throws.
        Dim ret(6 + 1) As Byte
        Dim c As Integer = 0
        ret(c) = _485ID
        c += 1
        ret(c) = funcCode
        c += 1


        Select Case funcCode
            ' These codes add nothing after the function code, so c stays 2 and the frame is four
            ' bytes: address, function code, CRC.
            Case EnumModbusFuncCode.读取异常状态
            Case EnumModbusFuncCode.写多寄存器
            Case EnumModbusFuncCode.写多线圈
            Case EnumModbusFuncCode.报告从机标识
            ' Register address and register count are each added as two bytes from
            ' ConvertShortToArray, giving an 8-byte frame.
            Case EnumModbusFuncCode.读取线圈状态, EnumModbusFuncCode.读取输入位状态,
                EnumModbusFuncCode.读取保持寄存器, EnumModbusFuncCode.读取输入寄存器
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2
                tmp = ModulePacket.ConvertShortToArray(CUShort(registerNum))
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2

            Case EnumModbusFuncCode.写单寄存器, EnumModbusFuncCode.写单线圈
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2
                Array.Copy(data, 0, ret, c, data.Length)
                c += data.Length
        End Select

        ' The frame is c + 2 bytes and the CRC covers the first c. It is written at c, which is
        ' index 6 for the read codes and for write codes given two data bytes.
        Dim p1(c - 1) As Byte
        Array.Copy(ret, 0, p1, 0, p1.Length)
        Dim crc As Byte() = CRCModbus(p1)
        Array.Resize(ret, c + 2)
        Array.Copy(crc, 0, ret, c, crc.Length)
        Return ret
    End Function

    ''' <summary>
    ''' Same frame as GetSendBytes, built with CRCModbusShared so no instance is needed.
    ''' </summary>
    Public Shared Function GetSendBytesShared(_485ID As Byte, funcCode As EnumModbusFuncCode, registerAddr As Integer, registerNum As Integer, Optional data() As Byte = Nothing) As Byte()
        If data Is Nothing Then
            ReDim data(-1)
        End If

        Dim tmp As Byte() = ModulePacket.ConvertShortToArray(CUShort(registerAddr))
        Dim ret(6 + 1) As Byte
        Dim c As Integer = 0
        ret(c) = _485ID
        c += 1
        ret(c) = funcCode
        c += 1


        Select Case funcCode
            Case EnumModbusFuncCode.读取异常状态
            Case EnumModbusFuncCode.写多寄存器
            Case EnumModbusFuncCode.写多线圈
            Case EnumModbusFuncCode.报告从机标识
            Case EnumModbusFuncCode.读取线圈状态, EnumModbusFuncCode.读取输入位状态,
                EnumModbusFuncCode.读取保持寄存器, EnumModbusFuncCode.读取输入寄存器
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2
                tmp = ModulePacket.ConvertShortToArray(CUShort(registerNum))
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2

            Case EnumModbusFuncCode.写单寄存器, EnumModbusFuncCode.写单线圈
                Array.Copy(tmp, 0, ret, c, tmp.Length)
                c += 2
                Array.Copy(data, 0, ret, c, data.Length)
                c += data.Length
        End Select

        Dim p1(c - 1) As Byte
        Array.Copy(ret, 0, p1, 0, p1.Length)
        Dim crc As Byte() = CRCModbusShared(p1)
        Array.Resize(ret, c + 2)
        Array.Copy(crc, 0, ret, c, crc.Length)
        Return ret
    End Function
End Class

''' <summary>
''' Pairs one waiting SendCmd call with a result delivered from another thread. The caller must
''' route incoming results to RecSensorData of this instance.
''' </summary>
Public Class ClassSendCmdToModBusSensorSync
    ''' <summary>
    ''' AutoResetEvent releases one waiter per Set and then resets itself.
    ''' </summary>
    Dim sp As New System.Threading.AutoResetEvent(False)

    Private _sensorID As String
    Private _terminalID As String
    Private _waitSecond As Integer

    Private hasRecResultValue As Boolean
    Private _guidValue As String
    ''' <summary>
    ''' This value is returned when no matching result arrives before the wait ends.
    ''' </summary>
    Private _result As String = "发送失败"

    ReadOnly Property hasRecResult As Boolean
        Get
            Return hasRecResultValue
        End Get
    End Property

    ReadOnly Property _guid As String
        Get
            Return _guidValue
        End Get
    End Property

    ''' <summary>
    ''' waitSecond is passed to WaitOne as milliseconds, so the default 30000 is thirty seconds. The
    ''' guid tells instances apart in TimeOut handlers.
    ''' </summary>
    Public Sub New(Optional waitSecond As Integer = 30000)
        _waitSecond = waitSecond
        _guidValue = Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' A result is accepted only when both ids equal those stored by SendCmd, so results that
    ''' arrive before SendCmd runs are logged as unmatched. writeLog only controls logging.
    ''' </summary>
    Public Sub RecSensorData(sensorID As String, terminalID As String, result As String, writeLog As Boolean)
        If sensorID.Equals(_sensorID) AndAlso terminalID.Equals(_terminalID) Then
            If writeLog Then
                WriteEntry(String.Format("找到terminalID:{0}, sensorID:{1}, result:{2}", terminalID, sensorID, result))
            End If

            hasRecResultValue = True
            _result = result
            ' The result and flag are stored before Set, so the woken SendCmd reads the new
            ' values.
            sp.Set()
        Else
            If writeLog Then
                WriteEntry(String.Format("不匹配terminalID:{0}, sensorID:{1}, result:{2}", terminalID, sensorID, result))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the ids, then blocks the calling thread for up to the wait time. Both outcomes return
    ''' the vehicle number followed by the current result text.
    ''' </summary>
    Public Function SendCmd(terminalID As String, sensorID As String, vehicleNo As String) As String
        Try
            _terminalID = terminalID
            _sensorID = sensorID
            sp.WaitOne(_waitSecond)
            If hasRecResult Then
                Return String.Format("{0} {1}", vehicleNo, _result)
            Else
                ' On timeout TimeOut is raised with this instance's guid, and the default result
                ' text is returned.
                RaiseEvent TimeOut(Me, _guid)
                Return String.Format("{0} {1}", vehicleNo, _result)
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassModBusManager_ SendCmd")
            Return _result
        End Try
    End Function

    Public Event TimeOut(sender As Object, guid As String)

End Class
