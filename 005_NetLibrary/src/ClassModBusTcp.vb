''' <summary>
''' Parses and builds Modbus TCP frames: a 6-byte header of transaction identifier, protocol
''' identifier and length, then unit identifier, function code and data. GetDatabody checks a
''' received frame against its declared length and decodes the fields for its function code. It
''' reports them through one of the Rec* events, and for a read reply with zero data bytes it sends
''' an acknowledgment built by GetAck back through the given connection. GetSendBytes builds fixed
''' 12-byte request frames, and IsModbus repeats the header checks so a buffer can be screened
''' before parsing. The class keeps no state of its own; results reach callers only through return
''' values, ByRef arguments and events.
''' </summary>
Public Class ClassModBusTcpManager

    ''' <summary>
    ''' 获取数据体
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="transFlag"></param>
    ''' <param name="proFlag"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <returns></returns>
    Public Function GetDatabody(
                               data() As Byte,
                               ByRef transFlag As UShort, ByRef proFlag As UShort, ByRef sensorId As Byte, ByRef funcCode As EnumModbusFuncCode,
                               tag As Object, itcp As TITCP) As Byte()
        ' A frame needs the 6-byte header plus unit identifier and function code, so buffers under
        ' 8 bytes return Nothing before any field is read.
        If data.Length < 1 + 1 + 1 + 1 + 2 + 2 Then
            Return Nothing
        End If
        Dim index As Integer = 0
        ' transFlag and proFlag are handed back through ByRef, and proFlag is reused when an
        ' acknowledgment is sent below.
        transFlag = GetShortFromByteArray(data, index)
        index += 2
        proFlag = GetShortFromByteArray(data, index)
        index += 2
        ' The declared length covers unit identifier, function code and data, so a length of 6
        ' means 4 data bytes and a 12-byte frame.
        Dim length As Integer = GetShortFromByteArray(data, index)
        index += 2
        ' A length below 2 cannot hold even the unit identifier and function code, and a buffer
        ' shorter than the declared frame is incomplete; both return Nothing. Bytes beyond the
        ' declared frame are ignored.
        If length < 2 OrElse data.Length < index + length Then
            Return Nothing
        End If
        ' frameEnd is the exclusive end of this frame; later reads are checked against it through
        ' HasBytes rather than against data.Length, so trailing bytes past the frame are not read.
        Dim frameEnd As Integer = index + length
        sensorId = data(index)
        index += 1
        ' The raw byte is stored as the enum without a range check, so codes not listed below
        ' reach Case Else.
        funcCode = data(index)
        index += 1

        ' dataBody holds length - 2 bytes, the data after the function code, and is the usual
        ' return value; with length 6 it holds the 4 bytes starting at offset 8.
        Dim dataBody((length - 2 - 1) + 1 - 1) As Byte
        Array.Copy(data, index, dataBody, 0, dataBody.Length)
        ' Each branch first confirms that its fixed fields end before frameEnd, so a truncated
        ' frame returns Nothing without raising an event.
        Select Case funcCode
            ' Write replies echo a 2-byte address and a 2-byte value, each built high byte first.
            ' The two value bytes are also passed as the status array, and after the event the
            ' branch falls through to the final Return dataBody.
            Case EnumModbusFuncCode.写单线圈
                If Not HasBytes(index, 4, frameEnd) Then
                    Return Nothing
                End If
                Dim addr As Integer = 0
                addr = data(index)
                addr <<= 8
                index += 1
                addr += data(index)
                index += 1
                Dim value As Integer = 0
                value = data(index)
                value <<= 8
                index += 1
                value += data(index)
                index += 1
                RaiseEvent RecWriteResult(tag, data, sensorId, funcCode, addr, value, itcp, New Byte() {data(index - 2), data(index - 1)})
            ' Same layout and handling as the single-coil write reply.
            Case EnumModbusFuncCode.写单寄存器
                If Not HasBytes(index, 4, frameEnd) Then
                    Return Nothing
                End If
                Dim addr As Integer = 0
                addr = data(index)
                addr <<= 8
                index += 1
                addr += data(index)
                index += 1
                Dim value As Integer = 0
                value = data(index)
                value <<= 8
                index += 1
                value += data(index)
                index += 1
                RaiseEvent RecWriteResult(tag, data, sensorId, funcCode, addr, value, itcp, New Byte() {data(index - 2), data(index - 1)})
            ' Multiple-write replies are decoded with the same layout; the second word is passed
            ' to the event as value.
            Case EnumModbusFuncCode.写多线圈
                If Not HasBytes(index, 4, frameEnd) Then
                    Return Nothing
                End If
                Dim addr As Integer = 0
                addr = data(index)
                addr <<= 8
                index += 1
                addr += data(index)
                index += 1
                Dim value As Integer = 0
                value = data(index)
                value <<= 8
                index += 1
                value += data(index)
                index += 1
                RaiseEvent RecWriteResult(tag, data, sensorId, funcCode, addr, value, itcp, New Byte() {data(index - 2), data(index - 1)})
            ' Same layout and handling as the multiple-coil write reply.
            Case EnumModbusFuncCode.写多寄存器
                If Not HasBytes(index, 4, frameEnd) Then
                    Return Nothing
                End If
                Dim addr As Integer = 0
                addr = data(index)
                addr <<= 8
                index += 1
                addr += data(index)
                index += 1
                Dim value As Integer = 0
                value = data(index)
                value <<= 8
                index += 1
                value += data(index)
                index += 1
                RaiseEvent RecWriteResult(tag, data, sensorId, funcCode, addr, value, itcp, New Byte() {data(index - 2), data(index - 1)})
            ' Read replies carry a byte count followed by that many data bytes, and the count is
            ' checked against frameEnd before the copy. Example: length 5 gives frameEnd 11; the
            ' count sits at offset 8, so a count of 2 from index 9 passes since 9 + 2 = 11.
            Case EnumModbusFuncCode.读取线圈状态
                If Not HasBytes(index, 1, frameEnd) Then
                    Return Nothing
                End If
                Dim count As Integer = 0
                count = data(index)
                index += 1
                If Not HasBytes(index, count, frameEnd) Then
                    Return Nothing
                End If
                Dim statusData((count - 1) + 1 - 1) As Byte
                Array.Copy(data, index, statusData, 0, statusData.Length)
                ' A zero byte count is answered instead of reported: GetAck builds a reply with
                ' two zero data bytes, it is sent on itcp and logged, and the whole received frame
                ' is returned rather than dataBody.
                If statusData.Length = 0 Then
                    Dim ackData((2) - 1) As Byte
                    Dim sendBytes() As Byte = GetAck(proFlag, sensorId, funcCode, ackData)
                    itcp.Send(sendBytes)
                    RaiseEvent NeedWriteLog1(Me, "发送回复：" & BitConverter.ToString(sendBytes))
                    Return data
                End If
                RaiseEvent RecReadResult(tag, data, sensorId, funcCode, count, statusData, itcp)
                Return dataBody
            ' Same handling as the coil-status read above, shared by the three other read codes.
            Case EnumModbusFuncCode.读取输入位状态,
                 EnumModbusFuncCode.读取保持寄存器,
                 EnumModbusFuncCode.读取输入寄存器
                If Not HasBytes(index, 1, frameEnd) Then
                    Return Nothing
                End If
                Dim count As Integer = 0
                count = data(index)
                index += 1
                If Not HasBytes(index, count, frameEnd) Then
                    Return Nothing
                End If
                Dim statusData((count - 1) + 1 - 1) As Byte
                Array.Copy(data, index, statusData, 0, statusData.Length)
                If statusData.Length = 0 Then
                    Dim ackData((2) - 1) As Byte
                    Dim sendBytes() As Byte = GetAck(proFlag, sensorId, funcCode, ackData)
                    itcp.Send(sendBytes)
                    RaiseEvent NeedWriteLog1(Me, "发送回复：" & BitConverter.ToString(sendBytes))
                    Return data
                End If
                RaiseEvent RecReadResult(tag, data, sensorId, funcCode, count, statusData, itcp)
                Return dataBody
            ' The reply holds one status byte, passed on as faultValue.
            Case EnumModbusFuncCode.读取异常状态
                If Not HasBytes(index, 1, frameEnd) Then
                    Return Nothing
                End If
                Dim faultValue As Integer = 0
                faultValue = data(index)
                index += 1
                RaiseEvent RecReadFaultResult(tag, data, sensorId, funcCode, faultValue, itcp)
                Return dataBody
            ' The reply starts with a byte count, slave id and run indicator, so those three bytes
            ' must fit before any is read.
            Case EnumModbusFuncCode.报告从机标识
                If Not HasBytes(index, 3, frameEnd) Then
                    Return Nothing
                End If
                Dim byteCount As Integer = 0 '字节数
                byteCount = data(index)
                index += 1

                Dim slaveId As Integer = 0
                slaveId = data(index)
                index += 1

                Dim runIndicateor As Integer = 0
                runIndicateor = data(index)
                index += 1
                ' byteCount below 2 is rejected so the additional-data array size below cannot go
                ' negative. The additional data is byteCount - 2 bytes.
                If byteCount < 2 OrElse Not HasBytes(index, byteCount - 2, frameEnd) Then
                    Return Nothing
                End If

                ' The array holds byteCount - 2 bytes, the additional data after slave id and run
                ' indicator, which the count includes; byteCount 2 yields an empty array.
                Dim additionalData((byteCount - 1 - 1 - 1) + 1 - 1) As Byte
                Array.Copy(data, index, additionalData, 0, additionalData.Length)

                RaiseEvent RecReadSlaveIdResult(tag, data, sensorId, funcCode, byteCount, slaveId, runIndicateor, additionalData, itcp)
                Return dataBody
            ' Status and event count are two words built high byte first in UShort, so values up
            ' to 0xFFFF fit.
            Case EnumModbusFuncCode.读取事件计数
                If Not HasBytes(index, 4, frameEnd) Then
                    Return Nothing
                End If
                Dim status As UShort = 0
                status = data(index)
                index += 1
                status <<= 8
                status += data(index)
                index += 1

                Dim eventCount As UShort = 0
                eventCount = data(index)
                index += 1
                eventCount <<= 8
                eventCount += data(index)
                index += 1

                RaiseEvent RecReadEventResult(tag, data, sensorId, funcCode, status, eventCount, itcp)
                Return dataBody
            ' Seven fixed bytes are needed: the byte count plus three 2-byte words for status,
            ' event count and message count.
            Case EnumModbusFuncCode.读取通信事件记录
                If Not HasBytes(index, 7, frameEnd) Then
                    Return Nothing
                End If
                Dim byteCount As Integer = 0 '字节数
                byteCount = data(index)
                index += 1

                Dim status As UShort = ModulePacket.GetShortFromByteArray(data, index)
                index += 2

                Dim eventCount As UShort = ModulePacket.GetShortFromByteArray(data, index)
                index += 2

                Dim msgCount As UShort = ModulePacket.GetShortFromByteArray(data, index)
                index += 2
                ' The byte count includes the six bytes of those three words, so byteCount - 6
                ' event bytes follow and a count below 6 is rejected. Example: byteCount 9 means 3
                ' event bytes.
                If byteCount < 6 OrElse Not HasBytes(index, byteCount - 6, frameEnd) Then
                    Return Nothing
                End If

                Dim events((byteCount - 6 - 1) + 1 - 1) As Byte
                Array.Copy(data, index, events, 0, events.Length)

                RaiseEvent RecReadCommEventResult(tag, data, sensorId, funcCode, status, eventCount, msgCount, events, itcp)
                Return dataBody
            ' Unlisted function codes raise no event and return only the data body.
            Case Else

                Return dataBody

        End Select
        ' The four write branches reach this return after raising their event.
        Return dataBody
    End Function

    ''' <summary>
    ''' Bounds check for GetDatabody: count bytes from index must end at or before the exclusive
    ''' frameEnd, and a negative count fails. Example: index 9, count 2, frameEnd 11 passes; with
    ''' frameEnd 10 it fails.
    ''' </summary>
    Private Shared Function HasBytes(index As Integer, count As Integer, frameEnd As Integer) As Boolean
        Return count >= 0 AndAlso index + count <= frameEnd
    End Function

    ''' <summary>
    ''' 功能码
    ''' </summary>
    ''' <param name="funcCode"></param>
    Public Function GetAck(proFlag As UShort, d485 As Short, funcCode As EnumModbusFuncCode, Optional data() As Byte = Nothing) As Byte()
        ' A missing payload becomes an empty array so the size and copy steps below still work.
        If data Is Nothing Then
            ReDim data(0 - 1)
        End If
        ' length counts the byte-count field plus the payload, and the buffer is 8 bytes plus
        ' that; 2 payload bytes give an 11-byte frame.
        Dim length As Byte = 1 + data.Length
        Dim sdata((8 + length - 1) + 1 - 1) As Byte
        ' 2字节，传输标识0x0000
        Dim index As Integer = 0
        Dim sendData() As Byte
        ' The transaction identifier is written as 0, not taken from the received frame.
        Dim transFlag As UShort = 0
        sendData = ConvertShortToArray(transFlag)
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2
        sendData = ConvertShortToArray(proFlag)
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2
        ' The length field is the buffer size minus the 6 bytes up to and including itself; with 2
        ' payload bytes it is 11 - 6 = 5.
        sendData = ConvertShortToArray(sdata.Length - 6) '0x0006
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2

        sdata(index) = d485 '0x01
        index += 1

        sdata(index) = funcCode
        index += 1

        ' 1字节，字节数
        sdata(index) = data.Length
        index += 1

        Array.Copy(data, 0, sdata, index, data.Length)
        index += data.Length

        Return sdata
    End Function

    ''' <summary>
    ''' Builds a 12-byte request: transaction 0, the given protocol identifier, a length of 6, unit
    ''' identifier d485 and the function code, then fields chosen by function code. Bytes not
    ''' written stay zero.
    ''' </summary>
    Public Function GetSendBytes(proFlag As UShort, d485 As Short, funcCode As EnumModbusFuncCode, registerAddr As Integer, registerNum As Integer, Optional data() As Byte = Nothing) As Byte()
        If data Is Nothing Then
            ReDim data(0 - 1)
        End If

        Dim addrArray() As Byte = ConvertShortToArray(registerAddr)


        Dim sdata((12) - 1) As Byte
        ' 2字节，传输标识0x0000
        Dim index As Integer = 0
        Dim sendData() As Byte
        Dim transFlag As UShort = 0
        sendData = ConvertShortToArray(transFlag)
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2
        sendData = ConvertShortToArray(proFlag)
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2
        ' The length is 12 - 6 = 6 for every function code because the buffer size is fixed.
        sendData = ConvertShortToArray(sdata.Length - 6) '0x0006
        Array.Copy(sendData, 0, sdata, index, sendData.Length)
        index += 2

        sdata(index) = d485 '0x01
        index += 1

        sdata(index) = funcCode
        index += 1

        ' Slave-id and exception-status requests add no fields here, so bytes 8 to 11 stay zero;
        ' the multiple-write codes at the end are left the same way.
        Select Case funcCode
            Case EnumModbusFuncCode.报告从机标识,
                 EnumModbusFuncCode.读取异常状态

            ' Read requests carry the start address and then registerNum as the quantity, filling
            ' bytes 8 to 11.
            Case EnumModbusFuncCode.读取输入寄存器,
                 EnumModbusFuncCode.读取线圈状态,
                 EnumModbusFuncCode.读取输入位状态,
                 EnumModbusFuncCode.读取保持寄存器
                ' 2字节，起始地址
                Array.Copy(addrArray, 0, sdata, index, addrArray.Length)
                index += 2
                addrArray = ConvertShortToArray(registerNum)
                ' 2字节，数量
                Array.Copy(addrArray, 0, sdata, index, addrArray.Length)
                index += 2

            ' Single writes carry the address and then the payload at offset 10, so only 2 payload
            ' bytes fit in the 12-byte buffer; a longer array makes Array.Copy throw.
            Case EnumModbusFuncCode.写单线圈,
                 EnumModbusFuncCode.写单寄存器
                ' 2字节，寄存器地址
                Array.Copy(addrArray, 0, sdata, index, addrArray.Length)
                index += 2
                ' 2字节，寄存器数据
                Array.Copy(data, 0, sdata, index, data.Length)
                index += data.Length
            Case EnumModbusFuncCode.写多线圈,
                 EnumModbusFuncCode.写多寄存器
        End Select

        Return sdata
    End Function

    ''' <summary>
    ''' 是否符合modbus的数据
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    Public Function IsModbus(data() As Byte, ByRef sensorID As Byte) As Boolean
        ' Same 8-byte minimum as GetDatabody.
        If data.Length < 1 + 1 + 1 + 1 + 2 + 2 Then
            Return False
        End If
        Dim index As Integer = 0
        Dim transFlag As UShort = GetShortFromByteArray(data, index)
        index += 2
        Dim proFlag As UShort = GetShortFromByteArray(data, index)
        ' Only protocol identifier 0 is accepted.
        If proFlag <> 0 Then
            Return False
        End If
        index += 2
        Dim length As Integer = GetShortFromByteArray(data, index)
        index += 2
        ' The buffer must hold the whole declared frame, and extra trailing bytes still pass;
        ' unlike GetDatabody, a declared length below 2 is not rejected here.
        If data.Length < index + length Then
            Return False
        End If
        Return True
    End Function

#Region "事件"
    ''' <summary>
    ''' Raised by GetDatabody with the hex text of each acknowledgment it sends.
    ''' </summary>
    Public Event NeedWriteLog1(sender As Object, txt As String)
    ''' <summary>
    ''' 主动读到写指令的回复
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="recData"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <param name="addr"></param>
    ''' <param name="value"></param>
    ''' <param name="itcp"></param>
    ''' <param name="status">从机返回的写入状态  0xff：写入成功, 0x00：写入失败</param>
    Public Event RecWriteResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, addr As UShort, value As UShort, itcp As TITCP, status() As Byte)
    ''' <summary>
    ''' Raised for read replies with a non-zero byte count; status holds exactly count data bytes
    ''' and recData the whole frame.
    ''' </summary>
    Public Event RecReadResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, count As Byte, status() As Byte, itcp As TITCP)
    ''' <summary>
    ''' 读到异常状态
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="recData"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <param name="faultValue"></param>
    ''' <param name="itcp"></param>
    Public Event RecReadFaultResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, faultValue As Byte, itcp As TITCP)

    ''' <summary>
    ''' 读到从机标识
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="recData"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <param name="count">字节数</param>
    ''' <param name="slaveId">从机识别码</param>
    ''' <param name="runIndicateor">运行指示状态</param>
    ''' <param name="additionalData">附加数据</param>
    ''' <param name="itcp"></param>
    Public Event RecReadSlaveIdResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, count As Byte, slaveId As Byte, runIndicateor As Byte, additionalData() As Byte, itcp As TITCP)

    ''' <summary>
    ''' 读到通信事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="recData"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <param name="status"></param>
    ''' <param name="eventCount"></param>
    ''' <param name="itcp"></param>
    Public Event RecReadEventResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, status As UShort, eventCount As UShort, itcp As TITCP)
    ''' <summary>
    ''' 读到通信事件记录
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="recData"></param>
    ''' <param name="sensorId"></param>
    ''' <param name="funcCode"></param>
    ''' <param name="status">状态字成功执行的上一条 Modbus 命令, FFFF：屏障仍然处于激活状态,</param>
    ''' <param name="eventCount">事件计数</param>
    ''' <param name="msgCount">消息计数:从上一次通信事件发生后从机总线消息的数量</param>
    ''' <param name="events">事件列表</param>
    ''' <param name="itcp"></param>
    Public Event RecReadCommEventResult(sender As Object, recData() As Byte, sensorId As Byte, funcCode As EnumModbusFuncCode, status As UShort, eventCount As UShort, msgCount As UShort, events() As Byte, itcp As TITCP)

#End Region


End Class

''' <summary>
''' Property holder for the Modbus TCP header fields and the function code, with no logic of its
''' own.
''' </summary>
Public Class ClassModBusTcpBase
    ''' <summary>
    ''' 1字节，功能码
    ''' </summary>
    ''' <returns></returns>
    Public Property funCode As EnumModbusFuncCode
    ''' <summary>
    ''' 1字节，单元标识
    ''' </summary>
    ''' <returns></returns>
    Public Property unitFlag As Byte
    ''' <summary>
    ''' 2字节,后面所有数据的字节数
    ''' </summary>
    ''' <returns></returns>
    Public Property len As UShort
    ''' <summary>
    ''' 2字节,协议标识0x0000
    ''' </summary>
    ''' <returns></returns>
    Public Property proFlag As UShort
    ''' <summary>
    ''' 2字节，传输标识0x0000
    ''' </summary>
    ''' <returns></returns>
    Public Property transFlag As UShort
End Class

Public Module ArrayExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetRow(Of T)(ByVal source As T(,), ByVal rowIndex As Integer) As T()
        ' The row length comes from the upper bound of the second dimension, so every column of
        ' rowIndex is copied into a new array; an out-of-range row throws while the selection
        ' runs.
        Return Enumerable.Range(0, source.GetUpperBound(1) + 1).[Select](Function(i As Integer) source(rowIndex, i)).ToArray()
    End Function '获取指定行
    ''' <summary>
    ''' The source argument is not read: a new T is created through Activator, so T must be
    ''' constructible without arguments, and the lowercase name of T is returned.
    ''' </summary>
    Public Function GetClassName(Of T)(source As T) As String
        Dim oInstance_getclassname As T = Activator.CreateInstance(Of T)()
        Dim str_ClassName As String = Nothing
        str_ClassName = oInstance_getclassname.GetType().Name.ToLower
        GetClassName = str_ClassName
    End Function '取出类型名称函数：GetClassName(对象实例)
End Module
