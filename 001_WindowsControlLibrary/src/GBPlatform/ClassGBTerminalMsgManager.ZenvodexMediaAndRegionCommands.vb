' Builds the binary bodies of outgoing terminal commands and reads incoming location reports, then
' hands each body to a send helper. Commands go out by one of three paths: BatchSendMsg with a
' terminal id, TITCP and UDP endpoint; BatchSendMsg with a received ClassGBMsgContent, which
' replies to that message's sender; or ClassTerminalManager.SendMsgToTerminal with a
' ClassCrcSendByte list. Each ZENVODEX control wrapper packs a small payload and funnels it
' through BatchZENVODEXTerminalControlSet, which prefixes the subcommand byte. Almost every method
' catches exceptions and logs them through ClassMyLog, so a bad input drops the message and the
' caller is not told.
Imports NetLibrary
Imports WindowsControlLibrary.GPRSLocation
Imports Newtonsoft.Json
Imports CommonDll
Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager

    ''' <summary>
    ''' Packs a 3-byte payload: a 16-bit temperature in tenths of a degree in sign-magnitude form,
    ''' then one control-mode byte. For example, -12.5 becomes 125, and setting bit 15 gives 0x807D,
    ''' while 25.3 becomes 253 (0x00FD).
    ''' </summary>
    Public Sub BatchZENVODEXTerminalControlSet_Temp(terminalId As String, temp As Decimal, controlMode As EnumZenvodexTempControlMode, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Dim sendBuffer(2) As Byte
        Dim sendTemp As UInt16
        If temp < 0 Then
            ' Convert.ToUInt16 rounds a Decimal to the nearest integer, so a hundredths digit is
            ' lost. It throws OverflowException above 6553.5 in magnitude, and this method has no
            ' Try, so that exception reaches the caller.
            sendTemp = Convert.ToUInt16(temp * -1 * 10)
            '负数时，最高位置1
            sendTemp = sendTemp Or &H8000
        Else
            sendTemp = Convert.ToUInt16(temp * 10)
        End If

        Dim i As Integer = 0
        ' Array.Copy takes arr.Length bytes, and the following i += 2 assumes that length is 2.
        Dim arr() As Byte = ModulePacket.ConvertShortToArray(sendTemp)
        Array.Copy(arr, 0, sendBuffer, i, arr.Length)
        i += 2
        sendBuffer(i) = controlMode
        ' BatchZENVODEXTerminalControlSet puts the subcommand byte in front, so the terminal
        ' receives 4 bytes in total.
        BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.温度控制参数, sendBuffer, itcp, udpServer, ip, port)
    End Sub
    Public Sub BatchZENVODEXTerminalControlSet_Daily(terminalId As String, NotCutStartTime As TimeSpan, cutStartTime As TimeSpan, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        ' Builds a 12-digit string of two HHmmss times, turning-on time first, and converts it to
        ' BCD, two digits per byte. Only the Hours, Minutes and Seconds components are used, so
        ' any whole days in a TimeSpan are dropped. For example, 08:00:00 and 22:30:00 give
        ' "080000223000".
        Dim sendBuffer() As Byte = ModuleBCD.GetBCDArray(String.Format("{0}{1}{2}{3}{4}{5}", NotCutStartTime.Hours.ToString("d2"), NotCutStartTime.Minutes.ToString("d2"), NotCutStartTime.Seconds.ToString("d2"), cutStartTime.Hours.ToString("d2"), cutStartTime.Minutes.ToString("d2"), cutStartTime.Seconds.ToString("d2")), 12, "")
        ' This buffer is one byte longer than the BCD result to make room for the separator byte
        ' between the two times.
        Dim tmpByte(sendBuffer.Length) As Byte
        Dim i As Integer = 0
        ' The two 3-byte copies assume the BCD result holds at least 6 bytes. The final layout is
        ' 3 bytes of time, 0x3B, then 3 bytes of time, for example 08 00 00 3B 22 30 00.
        Array.Copy(sendBuffer, 0, tmpByte, 0, 3)
        i += 3
        tmpByte(i) = &H3B
        i += 1
        Array.Copy(sendBuffer, 3, tmpByte, i, 3)
        sendBuffer = tmpByte
        BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.终端每日自动通断电执行, sendBuffer, itcp, udpServer, ip, port)
    End Sub
    Public Sub BatchZENVODEXTerminalControlSet_Cut(terminalId As String, interval As UInt32, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        ' The payload is the interval as ConvertInt32ToArray encodes it. The turning-off and
        ' turning-on wrappers differ only in the subcommand they send.
        BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.终端断电时间待执行值, ConvertInt32ToArray(interval), itcp, udpServer, ip, port)

    End Sub
    Public Sub BatchZENVODEXTerminalControlSet_NotCut(terminalId As String, interval As UInt32, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.终端通电时间待执行值, ConvertInt32ToArray(interval), itcp, udpServer, ip, port)
    End Sub
    Public Sub BatchZENVODEXTerminalControlSet_Stop(terminalId As String, stopType As EnumZenvodexStopType, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        ' Dim sendBuffer(0) creates a one-element array, so the payload is the single stop-type
        ' byte.
        Dim sendBuffer(0) As Byte
        sendBuffer(0) = stopType
        BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.立即停止动作, sendBuffer, itcp, udpServer, ip, port)
    End Sub
    ''' <summary>
    ''' Every ZENVODEX control message is one subcommand byte followed by its payload, sent as 单点数据设置
    ''' with no acknowledgement. Exceptions are logged, not rethrown, so callers are not told when a
    ''' send fails.
    ''' </summary>
    Private Sub BatchZENVODEXTerminalControlSet(terminalId As String, subCmd As EnumZenvodexControlSubMsgId, sendData() As Byte, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' The buffer holds one subcommand byte followed by the payload. An empty payload
            ' yields a one-byte body. A Nothing payload throws here, is caught and logged, and
            ' nothing is sent.
            Dim sendBuffer(1 + sendData.Length - 1) As Byte
            Dim i As Integer = 0
            sendBuffer(i) = subCmd
            i += 1
            Array.Copy(sendData, 0, sendBuffer, i, sendData.Length)

            BatchSendMsg(EnumGBMsgDefine.单点数据设置, terminalId, sendBuffer, itcp, EnumGBIsNeedAck.不需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchZENVODEXTerminalControlSet")
        End Try
    End Sub
    Public Sub BatchReqTerminalState_ZENVODEX(terminalId As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' Dim sendData(-1) creates a zero-length array, so the body is just the status-query
            ' subcommand byte.
            Dim sendData(-1) As Byte
            BatchZENVODEXTerminalControlSet(terminalId, EnumZenvodexControlSubMsgId.服务器查询终端状态信息指令, sendData, itcp, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchReqTerminalState_ZENVODEX")
        End Try
    End Sub
    Public Sub BatchTerminalUpgrade(updateType As EnumUpdateModule, manualID As String, firmwareVer As String, updateData() As Byte, terminalId As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        '0x8108
        Try
            ' Sizes the upgrade body as type (1), manual ID (5), version length (1), version, data
            ' length and data, where "6" covers the type byte plus the 5 ID bytes. For example,
            ' "V1.2" and 1000 data bytes give 1+5+1+4+4+1000 = 1015 bytes.
            Dim sendBytes(0 + 6 + 1 + firmwareVer.Length + 4 + updateData.Length - 1) As Byte
            Dim i As Integer = 0
            sendBytes(i) = updateType
            i += 1
            Dim tmp() As Byte = System.Text.Encoding.ASCII.GetBytes(manualID)
            ' Exactly 5 ASCII bytes of manualID are copied. A longer ID is cut to its first 5
            ' characters, and a shorter one makes Array.Copy throw, so it is logged and not sent.
            Array.Copy(tmp, 0, sendBytes, i, 5)
            i += 5
            ' The version length is written as a single byte. A length above 255 cannot be stored
            ' in a Byte, so it throws and the message is dropped.
            sendBytes(i) = firmwareVer.Length
            i += 1
            ' The buffer was sized from the character count, so this copy fits only when
            ' ConvertStringToArray returns one byte per character.
            tmp = ModuleString.ConvertStringToArray(firmwareVer)
            Array.Copy(tmp, 0, sendBytes, i, tmp.Length)
            i += tmp.Length
            ' The 4 bytes reserved in the size calculation assume ConvertInt32ToArray returns 4
            ' bytes for the data length.
            tmp = ConvertInt32ToArray(updateData.Length)
            Array.Copy(tmp, 0, sendBytes, i, tmp.Length)
            i += tmp.Length
            Array.Copy(updateData, 0, sendBytes, i, updateData.Length)
            i += updateData.Length

            ' Unlike the ZENVODEX control sends, an upgrade package is sent with acknowledgement
            ' required.
            BatchSendMsg(EnumGBMsgDefine.车载终端升级包_上报, terminalId, sendBytes, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchTerminalUpgrade")
        End Try
    End Sub
    '补传数据请求指令
    Public Sub BatchRetransRequest(oriSerialNo As Short, requestPacketIdList As List(Of Short), terminalId As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            Dim i As Integer = 0
            ' The body is the original serial (2 bytes), the count (2 bytes), then 2 bytes per
            ' requested packet id. For example, three ids give 4 + 3*2 = 10 bytes, and an empty
            ' list gives a 4-byte body with count 0.
            Dim sendBytes(4 + requestPacketIdList.Count * 2 - 1) As Byte
            Array.Copy(ModulePacket.ConvertShortToArray(oriSerialNo), 0, sendBytes, i, 2)
            i += 2
            ' The count is passed to ConvertShortToArray, so a list of more than 32767 ids cannot
            ' be encoded.
            Array.Copy(ModulePacket.ConvertShortToArray(requestPacketIdList.Count), 0, sendBytes, i, 2)
            i += 2
            For k As Integer = 0 To requestPacketIdList.Count - 1
                Array.Copy(ModulePacket.ConvertShortToArray(requestPacketIdList(k)), 0, sendBytes, i, 2)
                i += 2
            Next
            BatchSendMsg(EnumGBMsgDefine.补传分包请求_上报, terminalId, sendBytes, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRetransRequest")
        End Try
    End Sub
    '位置信息查询应答
    Public Sub BatchLocTerminalPosition(mc As ClassGBMsgContent, sender As Object, cmd As EnumGBMsgDefine, recData As Byte())
        Try
            Dim i As Integer = 0
            ' Only bit 0 of the 4-byte status word is kept and treated as an EnumIsPowerOn value.
            Dim isBatteryLow As EnumIsPowerOn = GetInt32FromByteArray(mc.Msgbody, i) And 1
            i += 4
            Dim gpsTime As DateTime = ModuleDate.GetDateFromBCDStrYYMMDDHHmmss(mc.Msgbody, i)
            i += 6

            Dim v As Short = GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            Dim powerType As Byte = mc.Msgbody(i)
            i += 1
            ' Each of the three StruLocInfo records uses the same 5-byte layout: loc (2), cell
            ' (2), rx (1). They are read in a fixed order: on, off, then ga.
            Dim onInfo As StruLocInfo
            onInfo.loc = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            onInfo.cell = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            onInfo.rx = mc.Msgbody(i)
            i += 1
            Dim offInfo As StruLocInfo
            offInfo.loc = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            offInfo.cell = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            offInfo.rx = mc.Msgbody(i)
            i += 1
            Dim gaInfo As StruLocInfo
            gaInfo.loc = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            gaInfo.cell = ModulePacket.GetShortFromByteArray(mc.Msgbody, i)
            i += 2
            gaInfo.rx = mc.Msgbody(i)
            i += 1
            ' The signed 16-bit raw speed is divided by 1000. For example, a raw value of 1500
            ' gives 1.5.
            Dim speed As Decimal = ModulePacket.GetShortFromByteArray(mc.Msgbody, i) / 1000
            ' lon and lat are declared with value zero and passed to the event. The 基站终端请示位置 reply
            ' below encodes their values after the event handlers have run.
            Dim lon, lat As Decimal
            ' RaiseEvent runs the handlers synchronously before any reply is built. An exception
            ' thrown from a handler lands in the Catch, and no reply is sent.
            RaiseEvent recLocInfo(sender, mc, isBatteryLow, speed, gpsTime, onInfo, offInfo, gaInfo, lon, lat)

            Dim tmpBytes As Byte()
            ' The 10-byte reply starts with the current time as BCD, followed by two 2-byte
            ' fields. That fits a 6-byte BCD date from ConvertDateToBcd.
            Dim sendData(9) As Byte
            i = 0
            tmpBytes = (ModuleDate.ConvertDateToBcd(Now))
            Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
            i += tmpBytes.Length
            ' Only the three listed message types get a reply. Any other cmd value is parsed and
            ' raised as an event with no answer.
            Select Case cmd
                Case EnumGBMsgDefine.基站终端历史数据上报
                    '应答流水号
                    tmpBytes = ModulePacket.ConvertShortToArray(mc.SerialNo)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    ' The history reply writes the received serial number a second time, so both
                    ' 2-byte fields hold the same value.
                    tmpBytes = ModulePacket.ConvertShortToArray(mc.SerialNo)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    BatchSendMsg(EnumGBMsgDefine.基站终端历史数据上报_应答, sendData, mc, EnumGBIsNeedAck.不需要确认)
                Case EnumGBMsgDefine.基站终端请示位置
                    ' ReDim Preserve keeps the time already written and grows the reply to 15
                    ' bytes for the coordinate-system flag and the two coordinates.
                    ReDim Preserve sendData(14)
                    sendData(i) = 0 '基站是GCJ-02坐标系
                    i += 1
                    ' Coordinates are scaled by one million before encoding. For example, a
                    ' latitude of 31.5 is sent as 31500000.
                    tmpBytes = ModulePacket.ConvertDoubleToArray(CDbl(lat) * 1000000)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    tmpBytes = ModulePacket.ConvertDoubleToArray(CDbl(lon) * 1000000)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    BatchSendMsg(EnumGBMsgDefine.基站终端请示位置_应答, sendData, mc, EnumGBIsNeedAck.不需要确认)
                Case EnumGBMsgDefine.基站终端上报
                    '位置信息长度
                    tmpBytes = ModulePacket.ConvertShortToArray(10)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    '应答流水号
                    tmpBytes = ModulePacket.ConvertShortToArray(mc.SerialNo)
                    Array.Copy(tmpBytes, 0, sendData, i, tmpBytes.Length)
                    i += tmpBytes.Length
                    BatchSendMsg(EnumGBMsgDefine.基站终端上报_应答, sendData, mc, EnumGBIsNeedAck.不需要确认)
            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchLocTerminalPosition" & ex.StackTrace & BitConverter.ToString(recData))
        End Try
    End Sub
    Public Sub CmdRecordMultiMedia(mc As ClassGBMsgContent, recordAction As EnumRecordAction, recordTime As UInt16, saveFlag As EnumSaveFlag, sampleRate As EnumSampleRate)
        Try
            ' The 5-byte body is action (1), recording time (2), save flag (1), then sample rate
            ' (1). It is sent back to the sender of mc with acknowledgement required.
            Dim sendData(4) As Byte
            Dim i As Integer = 0
            sendData(i) = recordAction
            i += 1
            Dim tmp() As Byte = ModulePacket.ConvertShortToArray(recordTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            sendData(i) = saveFlag
            i += 1
            sendData(i) = sampleRate
            BatchSendMsg(EnumGBMsgDefine.录音开始命令, sendData, mc, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdRecordMultiMedia")
        End Try
    End Sub
    Public Sub CmdAlertManualAck(simCard As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, ackSerialNo As UInt16, ackAlertType As EnumGBAlertManualAckType)
        Try
            ' The 6-byte body is the serial being confirmed (2 bytes), followed by the alert type
            ' as ConvertInt32ToArray encodes it (4 bytes).
            Dim sendData(5) As Byte
            Dim i As Integer = 0
            Dim tmp() As Byte = ModulePacket.ConvertShortToArray(ackSerialNo)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            tmp = ConvertInt32ToArray(CInt(ackAlertType))
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            BatchSendMsg(EnumGBMsgDefine.报警手工确认, simCard, sendData, itcp, EnumGBIsNeedAck.不需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdAlertManualAck")
        End Try
    End Sub
    Public Sub CmdTerminalLinkDetect(simCard As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' The link check carries an empty body, so only the message id and terminal reach the
            ' terminal.
            Dim sendData(-1) As Byte
            BatchSendMsg(EnumGBMsgDefine.终端链路检查, simCard, sendData, itcp, EnumGBIsNeedAck.不需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalLinkDetect")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same 5-byte recording body as the overload that takes a ClassGBMsgContent. It
    ''' sends through the terminal manager with crcList instead of replying to a received message.
    ''' </summary>
    Public Sub CmdRecordMultiMedia(terminalid As String, tm As ClassTerminalManager, crcList As ClassCrcSendByte, recordAction As EnumRecordAction, recordTime As UInt16, saveFlag As EnumSaveFlag, sampleRate As EnumSampleRate)
        Try
            Dim sendData(4) As Byte
            Dim i As Integer = 0
            sendData(i) = recordAction
            i += 1
            Dim tmp() As Byte = ModulePacket.ConvertShortToArray(recordTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            sendData(i) = saveFlag
            i += 1
            sendData(i) = sampleRate
            tm.SendMsgToTerminal(EnumGBMsgDefine.录音开始命令, terminalid, sendData, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdRecordMultiMedia")
        End Try
    End Sub

    Public Sub CmdStoreMultiMediaDataUpLoad(terminalid As String, tm As ClassTerminalManager, crcList As ClassCrcSendByte, multiMediaType As EnumMultiMediaType, channelId As Byte, actionType As EnumGBMutiMediaEventCode, startTime As DateTime, endTime As DateTime, deleteFlag As EnumDeleteFlag)
        Try
            Dim i As Integer = 0
            ' The 16 bytes are type, channel and event (one byte each), two 6-byte BCD dates, then
            ' the delete flag. The last index is exactly 15 only when ConvertDateToBcd yields 6
            ' bytes.
            Dim sendData(15) As Byte
            '多媒体类型
            sendData(i) = multiMediaType
            i += 1
            '通道ID
            sendData(i) = channelId
            i += 1
            '事件编码
            sendData(i) = actionType
            i += 1
            '起始时间
            Dim tmp() As Byte = ModuleDate.ConvertDateToBcd(startTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            '结束时间
            tmp = ModuleDate.ConvertDateToBcd(endTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length

            ' No i += 1 follows because the delete flag fills the last byte of the buffer.
            sendData(i) = deleteFlag

            tm.SendMsgToTerminal(EnumGBMsgDefine.存储多媒体数据上传命令, terminalid, sendData, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdStoreMultiMediaDataUpLoad")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same 16-byte upload body as the overload above, but replies to the sender of mc
    ''' with acknowledgement required.
    ''' </summary>
    Public Sub CmdStoreMultiMediaDataUpLoad(mc As ClassGBMsgContent, multiMediaType As EnumMultiMediaType, channelId As Byte, actionType As EnumGBMutiMediaEventCode, startTime As DateTime, endTime As DateTime, deleteFlag As EnumDeleteFlag)
        Try
            Dim i As Integer = 0
            Dim sendData(15) As Byte
            '多媒体类型
            sendData(i) = multiMediaType
            i += 1
            '通道ID
            sendData(i) = channelId
            i += 1
            '事件编码
            sendData(i) = actionType
            i += 1
            '起始时间
            Dim tmp() As Byte = ModuleDate.ConvertDateToBcd(startTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            '结束时间
            tmp = ModuleDate.ConvertDateToBcd(endTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length

            sendData(i) = deleteFlag

            BatchSendMsg(EnumGBMsgDefine.存储多媒体数据上传命令, sendData, mc, EnumGBIsNeedAck.需要确认)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdStoreMultiMediaDataUpLoad")
        End Try
    End Sub

    Public Sub CmdBatchRoadSet(cr As ClassRoad, tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' ToBytes produces the whole route body. A Nothing result makes the method return
            ' without sending or logging anything.
            Dim sendBuffer() As Byte = cr.ToBytes
            If sendBuffer Is Nothing Then Exit Sub
            BatchSendMsg(EnumGBMsgDefine.设置路线, tid, sendBuffer, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdBatchRoadSet")
        End Try
    End Sub
    ''' <summary>
    ''' The message id comes from the caller, so this one method sends deletions for any region or
    ''' route type that ClassRegionDelete serializes.
    ''' </summary>
    Public Sub CmdBatchRegionDelete(rd As ClassRegionDelete, cmd As EnumGBMsgDefine, tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            Dim sendBuffer() As Byte = rd.ToBytes
            If sendBuffer Is Nothing Then Exit Sub
            BatchSendMsg(cmd, tid, sendBuffer, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdRegionDelete")
        End Try
    End Sub
    Public Sub CmdBatchPolyGonRegion(pr As ClassPolyGon, tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' As with the route and the other region shapes, a Nothing from ToBytes ends the call
            ' silently.
            Dim sendBuffer() As Byte = pr.ToBytes
            If sendBuffer Is Nothing Then Exit Sub
            BatchSendMsg(EnumGBMsgDefine.设置多边形区域, tid, sendBuffer, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdPolyGonRegion")
        End Try
    End Sub
    Public Sub CmdBatchRectangleRegion(rr As ClassRectangleRegion, tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            Dim sendBuffer() As Byte = rr.ToBytes
            If sendBuffer Is Nothing Then Exit Sub
            BatchSendMsg(EnumGBMsgDefine.设置矩形区域, tid, sendBuffer, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdRectangleRegion")
        End Try
    End Sub
    Public Sub CmdBatchCircleRegion(cr As ClassCircleRegion, tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            Dim sendBuffer() As Byte = cr.ToBytes
            If sendBuffer Is Nothing Then Exit Sub
            BatchSendMsg(EnumGBMsgDefine.设置圆形区域, tid, sendBuffer, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdCircleRegion")
        End Try
    End Sub
    Public Sub CmdSavedMultimediaSearch(terminalId As String, tm As ClassTerminalManager, crcList As ClassCrcSendByte, multiMediaType As EnumMultiMediaType, channelID As Byte, actionType As EnumGBMutiMediaEventCode, startTime As Date, endTime As Date)
        Try

            ' The search body is 15 bytes: type, channel and event bytes, then the start and end
            ' times as 6-byte BCD dates. There is no delete flag, unlike the upload command.
            Dim sendData(14) As Byte
            Dim i As Integer = 0

            sendData(i) = multiMediaType
            i += 1
            sendData(i) = channelID
            i += 1
            sendData(i) = actionType
            i += 1
            Dim tmp() As Byte = ModuleDate.ConvertDateToBcd(startTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            tmp = ModuleDate.ConvertDateToBcd(endTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length

            tm.SendMsgToTerminal(EnumGBMsgDefine.存储多媒体数据检索, terminalId, sendData, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSavedMultimediaSearch")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same 15-byte search body as the overload above, sent as a reply to mc with
    ''' acknowledgement required.
    ''' </summary>
    Public Sub CmdSavedMultimediaSearch(mc As ClassGBMsgContent, multiMediaType As EnumMultiMediaType, channelID As Byte, actionType As EnumGBMutiMediaEventCode, startTime As Date, endTime As Date)
        Try

            Dim sendData(14) As Byte
            Dim i As Integer = 0

            sendData(i) = multiMediaType
            i += 1
            sendData(i) = channelID
            i += 1
            sendData(i) = actionType
            i += 1
            Dim tmp() As Byte = ModuleDate.ConvertDateToBcd(startTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length
            tmp = ModuleDate.ConvertDateToBcd(endTime)
            Array.Copy(tmp, 0, sendData, i, tmp.Length)
            i += tmp.Length

            BatchSendMsg(EnumGBMsgDefine.存储多媒体数据检索, sendData, mc, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSavedMultimediaSearch")
        End Try
    End Sub
    Public Sub CmdTakePhoto(tid As String, itcp As TITCP, tc As ClassMultiMediaTakePhoto, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' The photo request body comes entirely from ClassMultiMediaTakePhoto.ToBytes and is
            ' sent without acknowledgement. A Nothing result is skipped silently.
            Dim sendData() As Byte = tc.ToBytes
            If sendData Is Nothing Then Exit Sub
            BatchSendMsg(EnumGBMsgDefine.摄像头立即拍摄命令, tid, sendData, itcp, EnumGBIsNeedAck.不需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTakePhoto")
        End Try
    End Sub

    Public Sub BatchPositionQueryAck(mc As ClassGBMsgContent, recBytes() As Byte, isBatchUpload As Boolean, oriData() As Byte)
        Try
            ' The first 2 bytes of the answer hold the serial of the query it responds to. That
            ' serial is removed from crcList before parsing, so the entry is gone even if
            ' BatchPosition throws.
            Dim replySerialNo As UInt16 = GetWordFromByte(mc.Msgbody, 0)
            crcList.Remove(replySerialNo)
            ' Copies the body minus its 2-byte serial prefix, so BatchPosition sees the same
            ' layout it gets from an ordinary position report.
            Dim tmp(mc.Msgbody.Length - 2 - 1) As Byte
            Array.Copy(mc.Msgbody, 2, tmp, 0, tmp.Length)
            BatchPosition(tmp, mc, crcList, EnumGBIsNeedAck.需要确认, recBytes, isBatchUpload, mc.MsgID, oriData, _is24bitLoadOn)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPositionQueryAck")
        End Try
    End Sub

    Public Sub BatchPositionNoAck(mc As ClassGBMsgContent, recBytes() As Byte, isBatchUpload As Boolean, oriData() As Byte, isNeedAck As EnumGBIsNeedAck)
        Try
            ' Passes the whole body unchanged. Whether an acknowledgement is sent depends on the
            ' isNeedAck value from the caller, not on this method.
            BatchPosition(mc.Msgbody, mc, crcList, isNeedAck, recBytes, isBatchUpload, mc.MsgID, oriData, _is24bitLoadOn)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPositionQueryAck")
        End Try
    End Sub

End Class
End Namespace
