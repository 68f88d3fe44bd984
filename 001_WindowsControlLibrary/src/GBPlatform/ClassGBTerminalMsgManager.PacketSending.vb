' Builds protocol frames and sends them to terminals over TCP or UDP. BatchSendMsg cuts a message
' body into blockSize chunks and passes each chunk to BatchSendSubMsgMc, which takes the
' connection from a ClassGBMsgContent; BatchSendSubMsg does the same work for callers that pass
' the connection, ip and port directly. For each chunk, a serial number comes from crcList,
' ModuleGB.BatchMsgHeadCombin builds the header, and GetEscapeBasicPacket frames the result.
' Framing appends an XOR check byte, escapes flag bytes through Escap and IsContainsFlag, and adds
' headFlag delimiters at both ends. Acknowledged messages go to crcList or sendCacheManager, and
' each direct Send call is followed by SendDataToTerminalEvent.
Imports CommonDll
Imports System.Net.Sockets
Imports NetLibrary
Imports WindowsControlLibrary.ClassMsgFromWeb

Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager
    '#定义常量
    '------------------------------------------------------------------------


    Public Event SendDataToTerminalEvent As SendDataToTerminalEventEventHandler '发送数据到终端

    ''' <summary>
    ''' 分包
    ''' </summary>
    ''' <param name="itcp"></param>
    ''' <param name="tmpMsg"></param>
    ''' <param name="simCard"></param>
    ''' <param name="isPacketSplit"></param>
    ''' <param name="msgId"></param>
    ''' <param name="subMsgTotal"></param>
    Public Sub BatchSendSubMsg(ByVal itcp As TITCP, ByVal tmpMsg() As Byte, ByVal simCard As String, ByVal isPacketSplit As EnumGBIsPacketSplit, ByVal msgId As EnumGBMsgDefine, ByVal subMsgTotal As UInt16, ByVal isNeedACK As EnumGBIsNeedAck, ByRef serialNo As UInt16, ByVal i As Integer, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        ' The caller chooses the transport: itcp for TCP, otherwise udpServer with ip and port. If
        ' both are Nothing, nothing is sent. serialNo is ByRef, so the caller sees the serial
        ' number given to this sub-packet. i is the 1-based index of the sub-packet out of
        ' subMsgTotal.
        Try
            Dim sendPacketHead() As Byte
            ReDim sendPacketHead(0)
            Array.Resize(Of Byte)(sendPacketHead, 0)
            Dim sendPacket() As Byte
            ReDim sendPacket(0)
            Array.Resize(Of Byte)(sendPacket, 0)
            ' The serial number is requested for each sub-packet before the header is built,
            ' because the header embeds it together with the chunk length, subMsgTotal and index
            ' i.
            serialNo = crcList.GetSerialNo(tmpMsg, itcp)
            sendPacketHead = ModuleGB.BatchMsgHeadCombin(msgId, isPacketSplit, EnumGBIsEncrypt.无加密, simCard, serialNo, tmpMsg.Length, subMsgTotal, i)
            sendPacket = GetEscapeBasicPacket(sendPacketHead, tmpMsg, headFlag, replaceFlag)
            ' When acknowledgement is required, each sub-packet is first stored in
            ' sendCacheManager under its SIM card, serial number and message id, whatever the
            ' transport.
            If isNeedACK = EnumGBIsNeedAck.需要确认 Then
                sendCacheManager.add(simCard, sendPacket, serialNo, msgId)
                ' For message ids other than route setting, a TCP packet is passed to crcList.Add
                ' instead of being written to the socket here.
                If msgId <> EnumGBMsgDefine.设置路线 Then
                    If itcp IsNot Nothing Then
                        crcList.Add(sendPacket, itcp, msgId, serialNo)
                    ElseIf udpServer IsNot Nothing Then '如果是udp协议的话，那么直接发送，不等ack了。
                        udpServer.Send(sendPacket, ip, port)
                        RaiseEvent SendDataToTerminalEvent(Me, sendPacket, ip, port, EnumTerminalLoginMode.udp, simCard)
                    End If
                Else
                    ' For the route-setting message, only sub-packet 1 is written immediately.
                    ' Later sub-packets are only cached and logged by this method.
                    If i = 1 Then
                        ClassMyLog.WriteEntry(String.Format("发送第一包：simcard:{0},msgID:{1},sendPacket:{2},index:{3}", simCard, msgId, BitConverter.ToString(sendPacket), i))
                        If itcp IsNot Nothing Then
                            itcp.Send(sendPacket)
                            RaiseEvent SendDataToTerminalEvent(Me, sendPacket, ip, port, EnumTerminalLoginMode.tcp, simCard)
                        ElseIf udpServer IsNot Nothing Then
                            udpServer.Send(sendPacket, ip, port)
                            RaiseEvent SendDataToTerminalEvent(Me, sendPacket, ip, port, EnumTerminalLoginMode.udp, simCard)
                        End If
                    End If
                    ClassMyLog.WriteEntry(String.Format("向Cache中添加：simCard{0}, sendPacket{1}, serialNo{2}, msgId{3},index:{4}", simCard, BitConverter.ToString(sendPacket), serialNo, msgId, i))
                End If
                If isWriteLog Then
                    ClassMyLog.WriteEntry("send ack:" & BitConverter.ToString(sendPacket))
                End If
            Else '如果发送的为调度端手动更新程序，需要终端即时上传更新状态时，有的终端设置的参数为不需要确认，但是长包却没有发完，上层程序继续发送长包的话，在设置过程中终端没有参数，显示为未知，导致升级无法完成 2012-11-23
                ' Without acknowledgement, every sub-packet is written at once on whichever
                ' transport is present, and nothing is cached.
                If itcp IsNot Nothing Then
                    itcp.Send(sendPacket)
                    RaiseEvent SendDataToTerminalEvent(Me, sendPacket, ip, port, EnumTerminalLoginMode.tcp, simCard)
                ElseIf udpServer IsNot Nothing Then
                    udpServer.Send(sendPacket, ip, port)
                    RaiseEvent SendDataToTerminalEvent(Me, sendPacket, ip, port, EnumTerminalLoginMode.udp, simCard)
                End If
                If isWriteLog Then
                    ClassMyLog.WriteEntry("send noack:" & BitConverter.ToString(sendPacket))
                End If
            End If
        Catch ex As Exception
            ' Building the diagnostic string can throw too, for example BitConverter.ToString on a
            ' Nothing tmpMsg. It therefore has its own Try, which falls back to a bare log entry.
            Try
                Dim s As String = String.Format("tmpMsg:{0}, simCard:{1}, isPacketSplit:{2}, msgId:{3}, subMsgTotal:{4}, isNeedACK:{5}, serialNo:{6}, i:{7}, ip:{8}, port:{9}", BitConverter.ToString(tmpMsg), simCard, isPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i, ip, port)
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendSubMsg:" & ex.StackTrace & "  --s:" & s)
            Catch ex1 As Exception
                ClassMyLog.WriteException(ex1, TraceEventType.Critical, "BatchSendSubMsg:")
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' 批量发送
    ''' </summary>
    ''' <param name="msgId"></param>
    ''' <param name="msgBody"></param>
    ''' <param name="mc"></param>
    ''' <param name="isNeedACK"></param>
    Public Sub BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal msgBody() As Byte, ByVal mc As ClassGBMsgContent, ByVal isNeedACK As EnumGBIsNeedAck)
        ' serialNo lives across the whole loop and is overwritten through the ByRef parameter by
        ' each sub-packet send.
        Dim serialNo As UInt16 = 0
        Try
            Dim ispPacketSplit As EnumGBIsPacketSplit = Nothing
            Dim bodyLen As Integer = msgBody.Length
            ' The split flag is set only when the body is strictly longer than blockSize, so a
            ' body of exactly blockSize is sent as one short message.
            If bodyLen > blockSize Then
                ispPacketSplit = EnumGBIsPacketSplit.长消息需分包
            Else
                ispPacketSplit = EnumGBIsPacketSplit.短消息不需分包
            End If
            ' Worked with blockSize 1000: a bodyLen of 2500 gives 2, plus 1 for the 500 remainder,
            ' so 3 packets. A bodyLen of 2000 stays at 2. A bodyLen of 0 gives 0 plus 1, so an
            ' empty body still yields one packet.
            Dim subMsgTotal As UInt16 = bodyLen \ blockSize
            If ((bodyLen \ blockSize = 0) Or ((bodyLen Mod blockSize) <> 0)) Then subMsgTotal += 1
            For i As Integer = 1 To subMsgTotal Step 1
                ' Every chunk except the last is a full blockSize. With 2500 bytes, i=1 and i=2
                ' copy 1000 bytes from offsets 0 and 1000. i=3 fails this test because 3000 is not
                ' below 2500.
                If (i * blockSize) < bodyLen Then
                    Dim tmpMsg(blockSize - 1) As Byte
                    Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    BatchSendSubMsgMc(mc, tmpMsg, ispPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i)
                Else
                    ' The last chunk is sized to what remains: 2500 - 2*1000 = 500 bytes from
                    ' offset 2000. For an empty body the upper bound is -1, which gives a
                    ' zero-length array, and the copy is skipped.
                    Dim tmpMsg(bodyLen - (i - 1) * blockSize - 1) As Byte
                    If bodyLen <> 0 Then Array.Copy(msgBody, (i - 1) * blockSize, tmpMsg, 0, tmpMsg.Length)
                    BatchSendSubMsgMc(mc, tmpMsg, ispPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i)
                End If
            Next
        Catch ex As Exception
            ' BatchSendSubMsgMc catches its own exceptions. This handler therefore sees only
            ' failures in the splitting itself, such as msgBody being Nothing, and then no
            ' sub-packet is sent.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMsgForArray2")
        End Try
    End Sub

    Private Sub BatchSendSubMsgMc(ByVal mc As ClassGBMsgContent, ByVal tmpMsg() As Byte, ByVal isPacketSplit As EnumGBIsPacketSplit, ByVal msgId As EnumGBMsgDefine, ByVal subMsgTotal As UInt16, ByVal isNeedACK As EnumGBIsNeedAck, ByRef serialNo As UInt16, ByVal i As Integer)
        ' Framing matches BatchSendSubMsg, but the transport comes from mc: mc.TITCP for TCP,
        ' otherwise mc.Tag read as a UdpClientStateObject. The event reports that object's own
        ' remote endpoint.
        Try
            Dim itcp As TITCP = mc.TITCP
            Dim simCard As String = mc.SimCard
            Dim sendPacketHead() As Byte
            Dim sendPacket() As Byte
            ReDim sendPacketHead(0)
            ReDim sendPacket(0)
            Array.Resize(Of Byte)(sendPacketHead, 0)
            Array.Resize(Of Byte)(sendPacket, 0)
            serialNo = crcList.GetSerialNo(tmpMsg, itcp)
            sendPacketHead = ModuleGB.BatchMsgHeadCombin(msgId, isPacketSplit, EnumGBIsEncrypt.无加密, simCard, serialNo, tmpMsg.Length, subMsgTotal, i)
            sendPacket = GetEscapeBasicPacket(sendPacketHead, tmpMsg, headFlag, replaceFlag)
            If isNeedACK = EnumGBIsNeedAck.需要确认 Then
                ' Unlike BatchSendSubMsg, only the route-setting message is stored in
                ' sendCacheManager here. Other acknowledged TCP packets go to crcList, and UDP
                ' packets are sent at once.
                If msgId <> EnumGBMsgDefine.设置路线 Then '设置路线要求发送的所有分包都需要在终端返回ack，所以设置路线的发送放在cache中。
                    If itcp IsNot Nothing Then
                        crcList.Add(sendPacket, itcp, msgId, serialNo)
                    Else
                        ' If mc.Tag holds some other type, the conversion throws and the Catch
                        ' below logs it. If mc.Tag is Nothing, nothing is sent.
                        Dim usco As UdpClientStateObject = mc.Tag
                        If usco IsNot Nothing Then
                            usco.Send(sendPacket)
                            RaiseEvent SendDataToTerminalEvent(Me, sendPacket, usco.RemoteIp, usco.RemotePort, EnumTerminalLoginMode.udp, simCard)
                        End If
                    End If
                Else
                    sendCacheManager.add(simCard, sendPacket, serialNo, msgId)
                    ' Every route-setting sub-packet is added to the cache just above, but only
                    ' sub-packet 1 is passed on to SendCacheHead.
                    If i = 1 Then
                        ClassMyLog.WriteEntry(String.Format("发送第一包：simcard:{0},msgID:{1},sendPacket:{2},index:{3}", simCard, msgId, BitConverter.ToString(sendPacket), i))
                        SendCacheHead(mc, sendPacket)
                    End If
                    ClassMyLog.WriteEntry(String.Format("向Cache中添加：simCard{0}, sendPacket{1}, serialNo{2}, msgId{3},index:{4}", simCard, BitConverter.ToString(sendPacket), serialNo, msgId, i))
                End If
                If isWriteLog Then
                    ClassMyLog.WriteEntry("tcp send need ack:" & BitConverter.ToString(sendPacket))
                End If
            Else
                If itcp IsNot Nothing Then
                    itcp.Send(sendPacket)
                    RaiseEvent SendDataToTerminalEvent(Me, sendPacket, itcp.RemoteIp, itcp.RemotePort, EnumTerminalLoginMode.tcp, simCard)
                Else
                    Dim usco As UdpClientStateObject = mc.Tag
                    If usco IsNot Nothing Then
                        usco.Send(sendPacket)
                        RaiseEvent SendDataToTerminalEvent(Me, sendPacket, usco.RemoteIp, usco.RemotePort, EnumTerminalLoginMode.udp, simCard)
                    End If
                End If
                If isWriteLog Then
                    ClassMyLog.WriteEntry("tcp send need no ack:" & BitConverter.ToString(sendPacket))
                End If
            End If
        Catch ex As Exception
            Try
                Dim s As String = String.Format("tmpMsg:{0}, simCard:{1}, isPacketSplit:{2}, msgId:{3}, subMsgTotal:{4}, isNeedACK:{5}, serialNo:{6}, i:{7}", BitConverter.ToString(tmpMsg), "", isPacketSplit, msgId, subMsgTotal, isNeedACK, serialNo, i)
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendSubMsgMc:" & ex.StackTrace & "  --s:" & s)
            Catch ex1 As Exception
                ClassMyLog.WriteException(ex1, TraceEventType.Critical, "BatchSendSubMsgMc:")
            End Try
        End Try
    End Sub

    ''' <summary>
    '''9.1.5  对公共信息平台下发的符合终端的时间信息的回复
    ''' </summary>
    ''' <param name="terminalSerialNo"></param>
    ''' <param name="terminalCmdID"></param>
    ''' <param name="result"></param>
    Public Sub SendCorrectDateToTerminal(ByVal mc As ClassGBMsgContent, ByVal terminalSerialNo As UInt16, ByVal terminalCmdID As EnumGBMsgDefine, ByVal result As EnumACKResult)
        Try
            ' The body is the current local time converted to BCD by ModuleDate.ConvertDateToBcd.
            ' It goes through the normal split-and-frame path and asks for no acknowledgement.
            BatchSendMsg(EnumGBMsgDefine.终端相关时间信息下发, ModuleDate.ConvertDateToBcd(Now), mc, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCorrectDateToTerminal")
        End Try
    End Sub

    ''' <summary>
    '''9.1.2  同意登入的回复
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <param name="terminalSerialNo"></param>
    ''' <param name="terminalCmdID"></param>
    ''' <param name="result"></param>
    Public Sub SendNormalACKToTerminal(ByVal mc As ClassGBMsgContent, ByVal terminalSerialNo As UInt16, ByVal terminalCmdID As EnumGBMsgDefine, ByVal result As EnumACKResult)
        Try
            ' msgBody(4) declares five bytes, indices 0 to 4: serial number high then low byte,
            ' command id high then low byte, then the result. For example, serial &H1234, command
            ' &H0102 and result 0 give 12 34 01 02 00.
            Dim msgBody(4) As Byte
            Dim startPos As Integer = 0
            msgBody(startPos) = ((terminalSerialNo >> 8) And &HFF)
            startPos += 1
            msgBody(startPos) = (terminalSerialNo And &HFF)
            startPos += 1
            msgBody(startPos) = ((terminalCmdID >> 8) And &HFF)
            startPos += 1
            msgBody(startPos) = ((terminalCmdID) And &HFF)
            startPos += 1
            msgBody(startPos) = result
            Me.BatchSendMsg(EnumGBMsgDefine.通用应答, msgBody, mc, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendNormalACKToTerminal")
        End Try
    End Sub

    ''' <summary>
    ''' 将备包头转移后的包加包头，尾，crc校验
    ''' </summary>
    ''' <param name="packetHeader"></param>
    ''' <param name="packetBody"></param>
    ''' <param name="headFlag"></param>
    ''' <param name="replaceFlag"></param>
    ''' <returns></returns>
    Private Function GetEscapeBasicPacket(ByVal packetHeader() As Byte, ByVal packetBody() As Byte, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Byte()
        Try
            ' Order matters here. The check byte covers the unescaped header and body. Escaping
            ' happens before the delimiters are added, so the two outer headFlag bytes stay
            ' literal. A 2-byte header and 3-byte body give 5 bytes, then 6 with the check byte,
            ' plus one per escaped byte, plus 2 delimiters.
            Dim packetAll(packetHeader.Length + packetBody.Length - 1) As Byte
            Dim startPos As Integer = 0
            Array.Copy(packetHeader, 0, packetAll, startPos, packetHeader.Length)
            startPos += packetHeader.Length
            Array.Copy(packetBody, 0, packetAll, startPos, packetBody.Length)
            startPos += packetBody.Length
            Dim xorcrc As Byte = ModuleCRC.GetXorCrcBasic(packetAll)
            ' Growing the array by one leaves startPos pointing at the new last slot, where the
            ' check byte goes.
            Array.Resize(Of Byte)(packetAll, packetAll.Length + 1)
            packetAll(startPos) = xorcrc
            ' Escap replaces packetAll through ByRef with a longer array when escaping is needed.
            ' resultPacket must therefore be sized after this call.
            Escap(packetAll, 0, headFlag, replaceFlag)
            Dim resultPacket(packetAll.Length + 1 + 1 - 1) As Byte
            startPos = 0
            resultPacket(startPos) = headFlag
            startPos += 1
            Array.Copy(packetAll, 0, resultPacket, startPos, packetAll.Length)
            startPos += packetAll.Length
            resultPacket(startPos) = headFlag
            Return resultPacket
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        ' After a logged failure the function returns Nothing rather than throwing, so callers get
        ' Nothing.
        Return Nothing
    End Function

    Public Function GetEscapeBasicPacket(ByVal packet() As Byte) As Byte()
        Try
            ' This overload expects packet to already hold header and body, and it uses the
            ' class-level headFlag and replaceFlag. Array.Resize changes only the ByVal
            ' parameter's local reference, so the caller's array keeps its length and contents.
            Dim startPos As Integer = packet.Length
            Dim xorcrc As Byte = ModuleCRC.GetXorCrcBasic(packet)
            Array.Resize(Of Byte)(packet, packet.Length + 1)
            packet(startPos) = xorcrc
            Escap(packet, 0, headFlag, replaceFlag)
            Dim resultPacket(packet.Length + 1 + 1 - 1) As Byte
            startPos = 0
            resultPacket(startPos) = headFlag
            startPos += 1
            Array.Copy(packet, 0, resultPacket, startPos, packet.Length)
            startPos += packet.Length
            resultPacket(startPos) = headFlag
            Return resultPacket
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetEscapeBasicPacket")
        End Try
        Return Nothing
    End Function


    Public Sub Escap(ByRef b() As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte)
        Dim flagRep2 As Byte
        ' The escaping rule: a replaceFlag byte becomes replaceFlag followed by 1, and a headFlag
        ' byte becomes replaceFlag followed by 2. Each replacement lengthens the array by one.
        ' Each call handles a single occurrence, then recurses for the next one.
        Try
            Dim flagRep As Byte = 0
            Dim flagReplaced As Integer = IsContainsFlag(b, flagRep, startPos, headFlag, replaceFlag)
            If flagReplaced = -1 Then Exit Sub
            Select Case flagRep
                Case replaceFlag
                    flagRep2 = 1
                Case headFlag
                    flagRep2 = 2
            End Select
            ' b2(b.Length) has b.Length+1 slots, and the tail copy length b2.Length - flagReplaced
            ' - 2 equals the number of bytes after the replaced one. For example, [A,H,B] with H
            ' at index 1 gives four slots: A is copied, R and 2 are written, then 4-1-2 = 1 byte,
            ' B, is copied, giving [A,R,2,B].
            Dim b2(b.Length) As Byte
            Array.Copy(b, 0, b2, 0, flagReplaced)
            b2(flagReplaced) = replaceFlag
            b2(flagReplaced + 1) = flagRep2
            Array.Copy(b, flagReplaced + 1, b2, flagReplaced + 2, b2.Length - flagReplaced - 2)
            b = b2
            ' Resuming at flagReplaced+2 skips the pair just inserted. Starting any earlier would
            ' find the inserted replaceFlag and escape it again, over and over.
            Escap(b, flagReplaced + 2, headFlag, replaceFlag)
        Catch ex As Exception
            ' b is reassigned only after a full step, so a failure leaves b as the array from the
            ' last completed step, possibly only partly escaped.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub
    ''' <summary>
    ''' 判断报文中是否含有0x7e或0x7d字符
    ''' </summary>
    ''' <param name="b"></param>
    ''' <param name="f"></param>
    ''' <param name="startPos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsContainsFlag(ByVal b() As Byte, ByRef f As Byte, ByVal startPos As Integer, ByVal headFlag As Byte, ByVal replaceFlag As Byte) As Integer
        ' Returns the index of the first byte at or after startPos that equals either flag, and
        ' sets f to that flag. headFlag is tested first at each position. It returns -1 when b is
        ' Nothing, when no flag is found, or when startPos is at or past the end.
        Try
            If b Is Nothing Then Return -1
            For i As Integer = startPos To b.Length - 1 Step 1
                If b(i) = headFlag Then
                    f = headFlag
                    Return i
                ElseIf b(i) = replaceFlag Then
                    f = replaceFlag
                    Return i
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("ClassGBTerminalMsgManager_ IsContainsFlag,b:{0},f:{1}, startPos:{2}, headFlag:{3}, replaceFlag:{4}", BitConverter.ToString(b), f, startPos, headFlag, replaceFlag))
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 收到终端注册消息
    ''' </summary>
    Public Event recTerminalRegMsg As recTerminalRegMsgEventHandler

    ''' <summary>
    ''' 收到报文的ACK
    ''' </summary>
    Public Event recTerminalRetransReq As recTerminalRetransReqEventHandler

    ''' <summary>
    ''' DTF数据
    ''' </summary>
    Public Event recDTFProtocolData As recDTFProtocolDataEventHandler

    ''' <summary>
    ''' 下发读取检全状态，检全结果数据
    ''' </summary>
    Public Event recTerminalJianQuan As recTerminalJianQuanEventHandler

    ''' <summary>
    ''' 下发终端升级结果
    ''' </summary>
    Public Event recTerminalUpdateResult As recTerminalUpdateResultEventHandler

    ''' <summary>
    ''' 收到一个定位数据包的事件
    ''' </summary>
    Public Event recTerminalBasicPositionInfo As recTerminalBasicPositionInfoEventHandler

End Class

End Namespace
