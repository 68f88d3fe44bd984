Imports System.Text
Imports CommonDll
Imports NetLibrary
Imports WindowsControlLibrary.Voice

Public Class ClassAppCommServer
    ''' <summary>
    ''' Frame start marker. Escape writes it at offset 0, and the receive handler skips these two
    ''' bytes by starting its index at 2.
    ''' </summary>
    Dim headBytes() As Byte = {125, 125}
    Dim endBytes() As Byte = {126, 126}
    ''' <summary>
    ''' Field initializers run in declaration order, so headBytes and endBytes must stay above this
    ''' line; if they were declared below, the manager would be built with Nothing for both markers.
    ''' Complete frames come back through packetManager_RecEntirePacket and rejected ones through
    ''' packetManager_RecEntirePacketLog.
    ''' </summary>
    WithEvents packetManager As ClassBatchEntirePacket = New ClassBatchEntirePacket(headBytes, endBytes)
    ''' <summary>
    ''' File that SaveCmdHash writes and ReadCmdHash reads, so the pending-command table can be kept
    ''' across restarts.
    ''' </summary>
    Dim cmdHashFile As String = AppDomain.CurrentDomain.BaseDirectory & "\udpCmd.mem"
    Dim writeLog As Boolean

    Sub New(ByVal writeFile As Boolean)
        writeLog = writeFile
    End Sub


    ''' <summary>
    ''' Last serial number handed out. It is only read and written inside SyncLock serialLock, so
    ''' concurrent senders each get a distinct value.
    ''' </summary>
    Dim _serialNo As Integer = 0
    Private ReadOnly serialLock As New Object


    ''' <summary>
    ''' The sequence runs 1, 2, … 65531, then 0, then 1 again: when the stored value is 65531
    ''' (greater than 65530) it is reset to 0 and 0 is returned. Every outgoing frame built by
    ''' Escape takes its number here, so the value always fits the two-byte UInt16 field.
    ''' </summary>
    Public Function GetSerialNo() As UInt16
        SyncLock serialLock
            If _serialNo > 65530 Then
                _serialNo = 0
            Else
                _serialNo += 1
            End If
            Return _serialNo
        End SyncLock
    End Function

    ''' <summary>
    ''' Entry point for raw datagram bytes. ar travels with the bytes and comes back as the sender
    ''' of RecEntirePacket, where it is cast to UdpClientStateObject to find the reply address.
    ''' Exceptions are logged with a hex dump of the input and are not rethrown, so one bad datagram
    ''' does not stop the caller.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes() As Byte, ByVal ar As UdpClientStateObject)
        Try
            packetManager.BatchEntirePacket(recBytes, ar)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec:" & BitConverter.ToString(recBytes))
        End Try
    End Sub

    ''' <summary>
    ''' The handlers below pass different senders: RecPosition gets the UdpClientStateObject,
    ''' RecTempGroupChangeEvent gets the raw frame bytes, and the other events get this instance. A
    ''' handler should not assume one sender type.
    ''' </summary>
    Public Event RecDataTrans(ByVal sender As Object, ByVal dataTransType As EnumDataTransType, ByVal dstObj As String, ByVal transData() As Byte, ByVal transEntireData() As Byte, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
    Public Event RecClientAck(ByVal sender As Object, ByVal cmd As EnumAppUdpCmd, ByVal ackSerialNo As UInt16, ByVal recAUB As ClassAppCommBasic)
    Public Event RecMultimedia(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal recAUB As ClassAppCommBasic)
    Public Event RecMultimediaGroup(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal groupStr As String, ByVal recAUB As ClassAppCommBasic, ByVal srcObjId As String)
    Public Event RecMultimediaUser(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal groupStr As String, ByVal recAUB As ClassAppCommBasic, ByVal srcObjId As String)
    Public Event RecPosition(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal recAUB As ClassAppCommBasic, ByVal dstObj As String, ByVal dstType As EnumDataTransType, ByVal vehicleSN As Integer)
    Public Event RecTempGroupChangeEvent(ByVal sender As Object, ByVal tempGroupID As Integer, ByVal tempGroupName As String, ByVal oprState As EnumDatabaseOprState, ByVal oprMan As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal oriTid As String)

    ''' <summary>
    ''' Pending commands per terminal. The key is the terminal ID; the value is a synchronized
    ''' Hashtable mapping the send serial number (UInt16) to the full escaped packet.
    ''' SendCommandToTer adds entries, RemoveCmdBySerialNo removes them, and each frame received
    ''' from that terminal causes one pending entry to be sent again.
    ''' </summary>
    Dim sendCmdList As Hashtable = Collections.Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Login table keyed by terminal ID. BatchPosition records each terminal's latest ip, port and
    ''' position here, and the send methods that take only a terminal ID look up the address here.
    ''' </summary>
    Dim tm As ClassTerminalLoginInfoManager = New ClassTerminalLoginInfoManager(10)
    ''' <summary>
    ''' Text report: the first line is "共计:" plus the count, then one line per logged-in terminal
    ''' ID, each followed by a comma.
    ''' </summary>
    Public Function GetLoginTerminalList() As String
        Dim sb As StringBuilder = New StringBuilder
        sb.AppendLine("共计:" & tm.GetTerminalCount)
        For Each tinfo As ClassTerminalLoginInfo In tm.GetTerminalList
            sb.AppendLine(String.Format("{0},", tinfo.terminalID))
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Decodes the fixed 24-byte position block that starts at i: 7 date bytes, 4 longitude, 4
    ''' latitude, 2 speed, 2 altitude, 1 GPS-valid flag, 2 direction, 1 load state and 1 battery
    ''' byte. i is ByRef and ends just past the block, so callers continue reading their own fields
    ''' from there.
    ''' </summary>
    Public Function BatchPosition(ByRef i As Integer, ByVal tidIMEI As String, ByVal entirePacket() As Byte, ByVal ip As String, ByVal port As Integer) As ClassSendMsg
        Dim sm As ClassSendMsg = New ClassSendMsg
        With sm
            .MyTerminalID = tidIMEI
            .SystemTime = Now
            .MyRecDate = GetDateFromBCDStr(entirePacket, i)
            i += 7
            ' The digit string from GetBCDStr is parsed and divided by 100000; for example, the
            ' digits "11345678" give 113.45678. Latitude below is scaled the same way.
            .MyRecLongtitude = CDbl(GetBCDStr(entirePacket, 4, i)) / 100000
            i += 4
            .MyRecLatitude = CDbl(GetBCDStr(entirePacket, 4, i)) / 100000
            i += 4
            '速度2
            .MyRecSpeed = CInt(CDbl(GetBCDStr(entirePacket, 2, i)) / 10)
            i += 2
            '海拔高度，单位为米（m）
            .altitude = ModulePacket.GetShortFromByteArray(entirePacket, i)
            i += 2

            '是否为有效的GPS定位信息
            .IsValideGpsInfo = CType(entirePacket(i), EnumIsValideGps)
            i += 1

            '方向 2
            Dim tmpAngle As Int16 = ModulePacket.GetShortFromByteArray(entirePacket, i)
            ' A negative direction is stored as 0 rather than rejected.
            If tmpAngle < 0 Then
                .MyRecAngel = 0
            Else
                .MyRecAngel = tmpAngle
            End If
            i += 2

            .IsLoadOn = CType(entirePacket(i), EnumLoadOnState)

            .MyRemoteHostIP = ip
            .MyRemotePort = port
            ' Steps past the load-state byte read above; the ip and port assignments in between do
            ' not touch the frame.
            i += 1
            '电池电压
            .voltage = entirePacket(i) / 100
            i += 1
            .MySendInfoSeq = 0
            .MyProtocolNo = AckInfo.RecIntervalPosition
        End With
        ' Refreshes the login table on every position report. This is what makes the terminal
        ' reachable later by SendCommandToTer and by the ID-only SendCommandToTerDirect overload.
        tm.UpDateVehicle(tidIMEI, ip, port, Nothing, sm.IsValideGpsInfo, EnumTerminalLoginMode.UDP登录模式, sm.MyRecLongtitude, sm.MyRecLatitude, sm.MyRecAngel, sm.MyRecSpeed, "")
        Return sm
    End Function
    ''' <summary>
    ''' The frame layout read here matches what Escape writes: 2 marker bytes, a 2-byte serial, cmd,
    ''' user type, device type, a 1-byte ID length, the ASCII ID, a 2-byte content length, and then
    ''' the content that each Case parses from i. contentLen is only stepped over; each Case works
    ''' out its own field ends.
    ''' </summary>
    Private Sub packetManager_RecEntirePacket(ByVal sender As Object, ByVal entirePacket() As Byte) Handles packetManager.RecEntirePacket
        Try
            Dim udpClientState As UdpClientStateObject = CType(sender, UdpClientStateObject)
            Dim ip As String = udpClientState.RemoteIp
            Dim port As Integer = udpClientState.RemotePort
            ' Skips the two head marker bytes.
            Dim i As Integer = 2
            '序列号 2
            Dim serialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
            i += 2


            Dim cmd As EnumAppUdpCmd = CType(entirePacket(i), EnumAppUdpCmd)
            i += 1
            Dim userType As EnumClientUserType = CType(entirePacket(i), EnumClientUserType)
            i += 1
            Dim deviceType As EnumAccessDeviceType = CType(entirePacket(i), EnumAccessDeviceType)
            i += 1
            Dim tidImeiLen As Byte = entirePacket(i)
            i += 1
            Dim tidIMEI As String = Encoding.ASCII.GetString(entirePacket, i, tidImeiLen)
            i += tidImeiLen
            Dim contentLen As UInt16 = GetShortFromByteArray(entirePacket, i)
            i += 2
            Dim serialBytes() As Byte = ConvertShortToArray(serialNo)
            ' aub carries the header fields, the sender address and the whole frame to event
            ' handlers, so they can reply to the same ip and port.
            Dim aub As New ClassAppCommBasic
            With aub
                .cmd = cmd
                .cuserType = userType
                .deviceType = deviceType
                .ip = ip
                .port = port
                .recBytes = entirePacket
                .serialNo = serialNo
                .tidImei = tidIMEI
            End With
            ' Passed as vehicleSN in every RecPosition raised below; it is always -1 here.
            Dim createSN As Integer = -1
            Select Case cmd
                Case EnumAppUdpCmd.上传定位信息
                    ' If a RecPosition handler throws, the outer Catch logs it and the ack on the
                    ' next line is not sent. In the group variant below, the ack goes out before
                    ' the event is raised.
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    RaiseEvent RecPosition(sender, pos, aub, "", EnumDataTransType.无, createSN)
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)
                Case EnumAppUdpCmd.上传定位信息到分组
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到分组应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)
                    ' After the position block come a 1-byte group-name length and the group name,
                    ' which handlers receive as dstObj.
                    Dim groupLen As Byte = entirePacket(i)
                    i += 1
                    Dim groupStr As String = GetStringFromByteArray(entirePacket, groupLen, i)
                    RaiseEvent RecPosition(sender, pos, aub, groupStr, EnumDataTransType.转发给分组, createSN)

                Case EnumAppUdpCmd.上传定位信息到用户
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    Dim phoneLen As Byte = entirePacket(i)
                    i += 1
                    Dim phoneStr As String = GetStringFromByteArray(entirePacket, phoneLen, i)
                    RaiseEvent RecPosition(sender, pos, aub, phoneStr, EnumDataTransType.转发给用户, createSN)
                    SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到用户应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)
                Case EnumAppUdpCmd.上传多媒体信息
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    ' After the position block come a multimedia type byte, a 1-byte name length
                    ' and the name, which handlers receive as multiFlag. No ack is sent for this
                    ' command here.
                    Dim mm As EnumMultiMediaType = CType(entirePacket(i), EnumMultiMediaType)
                    i += 1
                    Dim multiMediaNameLen As Byte = entirePacket(i)
                    i += 1
                    Dim multiMediaName As String = GetStringFromByteArray(entirePacket, multiMediaNameLen, i)
                    RaiseEvent RecMultimedia(Me, pos, multiMediaName, mm, aub)
                Case EnumAppUdpCmd.上传多媒体信息到分组
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    Dim mm As EnumMultiMediaType = CType(entirePacket(i), EnumMultiMediaType)
                    i += 1
                    Dim multiMediaNameLen As Byte = entirePacket(i)
                    i += 1
                    Dim multiMediaName As String = GetStringFromByteArray(entirePacket, multiMediaNameLen, i)
                    i += multiMediaNameLen
                    ' After the multimedia name come a 1-byte group length and the group string.
                    ' The ack sent afterwards echoes the multimedia name back through
                    ' SendCommandMultiMediaAckToTer.
                    Dim groupStrLen As Byte = entirePacket(i)
                    i += 1
                    Dim groupStr As String = GetStringFromByteArray(entirePacket, groupStrLen, i)
                    RaiseEvent RecMultimediaGroup(Me, pos, multiMediaName, mm, groupStr, aub, tidIMEI)
                    SendCommandMultiMediaAckToTer(EnumAppUdpCmd.上传多媒体信息到分组应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo, multiMediaName)


                Case EnumAppUdpCmd.上传多媒体信息到用户
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    Dim mm As EnumMultiMediaType = CType(entirePacket(i), EnumMultiMediaType)
                    i += 1
                    Dim multiMediaNameLen As Byte = entirePacket(i)
                    i += 1
                    Dim multiMediaName As String = GetStringFromByteArray(entirePacket, multiMediaNameLen, i)
                    i += multiMediaNameLen
                    Dim userStrLen As Byte = entirePacket(i)
                    i += 1
                    Dim userStr As String = GetStringFromByteArray(entirePacket, userStrLen, i)
                    ' No ack is sent here for the user variant.
                    RaiseEvent RecMultimediaUser(Me, pos, multiMediaName, mm, userStr, aub, tidIMEI)

                Case EnumAppUdpCmd.心跳
                    ' A heartbeat only gets an ack here. It still reaches the resend check after
                    ' the Select, so a terminal that sends heartbeats receives its pending
                    ' commands.
                    SendCommandAckToTer(EnumAppUdpCmd.心跳应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)
                ' For these replies, the content starts with the 2-byte serial number the server
                ' used when it sent the original command. That is the key under which
                ' SendCommandToTer stored the command in sendCmdList.
                Case EnumAppUdpCmd.转发多媒体信息到用户应答, EnumAppUdpCmd.转发多媒体信息到分组应答, EnumAppUdpCmd.通知司机抢单结果应答, EnumAppUdpCmd.下发短消息应答
                    Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackSerialNo, aub)
                Case EnumAppUdpCmd.乘客叫车
                    ' Passenger calls are always answered with 系统服务失败, an empty reason and call
                    ' index 0, and no event is raised.
                    SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.系统服务失败, serialNo, "", 0)

                Case EnumAppUdpCmd.司机确认接到乘客
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    Dim callid As UInt16 = GetShortFromByteArray(entirePacket, i)

                Case EnumAppUdpCmd.司机确认订单结束
                    Dim pos As ClassSendMsg = BatchPosition(i, tidIMEI, entirePacket, ip, port)
                    Dim callid As UInt16 = GetShortFromByteArray(entirePacket, i)
                    i += 2

                    Dim mileage As UInt16 = entirePacket(i)
                Case EnumAppUdpCmd.通知乘客抢单结果应答, EnumAppUdpCmd.通知乘客订单结束并提示付款应答, EnumAppUdpCmd.通知司机有乘客叫车应答, EnumAppUdpCmd.转发数据转发应答, EnumAppUdpCmd.通知订单已取消应答, EnumAppUdpCmd.下发乘客语音叫车信息应答, EnumAppUdpCmd.临时分组变化通知应答
                    Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackSerialNo, aub)
                Case EnumAppUdpCmd.临时分组变化
                    '1.操作状态
                    '2.操作管理员，分组的创建者
                    '3.分组的ID index
                    '4.分组的名称
                    Dim oprState As EnumDatabaseOprState = CType(entirePacket(i), EnumDatabaseOprState)
                    i += 1
                    ' The field order matches what SendTempGroupChangeToTer writes: state byte,
                    ' 1-byte operator length, operator, 4-byte group ID, 1-byte name length, name.
                    Dim oprManLen As Integer = entirePacket(i)
                    i += 1
                    Dim oprMan As String = GetStringFromByteArray(entirePacket, oprManLen, i)
                    i += oprManLen

                    Dim tempGroupID As Integer = GetInt32FromByteArray(entirePacket, i)
                    i += 4


                    Dim groupNameLen As Integer = entirePacket(i)
                    i += 1

                    Dim groupName As String = GetStringFromByteArray(entirePacket, groupNameLen, i)

                    ' The sender passed here is the raw frame, not this instance.
                    RaiseEvent RecTempGroupChangeEvent(entirePacket, tempGroupID, groupName, oprState, oprMan, deviceType, userType, tidIMEI)
                    SendCommandAckToTer(EnumAppUdpCmd.临时分组变化通知应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)

                Case EnumAppUdpCmd.下发命令信息应答
                    Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                    RaiseEvent RecClientAck(Me, cmd, ackSerialNo, aub)
                Case EnumAppUdpCmd.数据转发
                    ' The inner Try means a malformed transfer is logged with its stack trace, and
                    ' the resend check and packet log after the Select still run.
                    Try

                        ' transBytes keeps everything from the transfer-type byte up to the last
                        ' three bytes of the frame, which are the byte before the tail marker and
                        ' the 2-byte marker itself. For example, a 40-byte frame with i = 20 gives
                        ' 17 bytes. Handlers receive it as transEntireData, which SendTransData
                        ' can forward unchanged as content.
                        Dim transBytes(0 To entirePacket.Length - i - 3 - 1) As Byte
                        Array.Copy(entirePacket, i, transBytes, 0, transBytes.Length)
                        '1.转发类型
                        Dim dataTransType As EnumDataTransType = CType(entirePacket(i), EnumDataTransType)
                        i += 1
                        '2.，转发标识的长度,其内容为分组名或者手机号码
                        Dim transObjLen As Byte = entirePacket(i)
                        i += 1
                        Dim transObj As String = GetStringFromByteArrayAscii(entirePacket, transObjLen, i)
                        i += transObjLen
                        '3.，数据的长度
                        Dim dataLen As UInt16 = GetShortFromByteArray(entirePacket, i)
                        i += 2
                        '4.，数据
                        Dim data(0 To dataLen - 1) As Byte
                        Array.Copy(entirePacket, i, data, 0, dataLen)
                        RaiseEvent RecDataTrans(Me, dataTransType, transObj, data, transBytes, deviceType, userType)
                        SendCommandAckToTer(EnumAppUdpCmd.下发数据转发应答, ip, port, tidIMEI, deviceType, userType, EnumTaxiCallAckResult.成功, serialNo)


                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "数据转发:" & ex.StackTrace)
                    End Try
            End Select
            ' Any frame from a terminal with pending commands triggers a resend of exactly one of
            ' them, to the address the frame came from. Hashtable enumeration order is not
            ' defined, so which pending command goes first is not fixed. Entries stay until
            ' RemoveCmdBySerialNo removes them, so an unacknowledged command is sent again on each
            ' later frame.
            If sendCmdList.Contains(tidIMEI) Then
                Dim cmdList As Hashtable = CType(sendCmdList(tidIMEI), Collections.Hashtable)
                For Each entry As DictionaryEntry In cmdList
                    RaiseEvent NeedSendToTerminal(entry.Value, ip, port, entry.Value)
                    Exit For
                Next
            End If

            ' Each frame that gets through parsing without an outer exception is logged with its
            ' command name, terminal ID, address and hex dump, whatever the command.
            ClassMyLog.WriteEntry(String.Format("cmd:{4},{0},ip:{1},port:{2},entirePacket:{3}", tidIMEI, ip, port, BitConverter.ToString(entirePacket), [Enum].GetName(GetType(EnumAppUdpCmd), cmd)))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "packetManager_RecEntirePacket:" & BitConverter.ToString(entirePacket))
        End Try

    End Sub
    ''' <summary>
    ''' The content is the 2-byte sub-command followed by the text encoded as ASCII, which turns any
    ''' non-ASCII character into '?'. It is sent through SendCommandToTer, so it is queued for
    ''' resend until it is acknowledged.
    ''' </summary>
    Public Sub SendAppUdpSubCmd(ByVal subCmd As EnumAppUdpSubCmd, ByVal tid As String, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal content As String)
        Try
            Dim contentBytes() As Byte = Encoding.ASCII.GetBytes(content)
            Dim entireData(0 To 2 + contentBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim subCmdBytes() As Byte = ConvertShortToArray(subCmd)
            Array.Copy(subCmdBytes, 0, entireData, i, subCmdBytes.Length)
            i += 2
            Array.Copy(contentBytes, 0, entireData, i, contentBytes.Length)
            SendCommandToTer(EnumAppUdpCmd.下发命令信息, entireData, tid, deviceType, userType)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendAppUdpSubCmd")
        End Try

    End Sub

    ''' <summary>
    ''' transEntireData is used as the content as-is, for example the transBytes taken from a
    ''' received data-transfer frame.
    ''' </summary>
    Public Sub SendTransData(ByVal tid As String, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal transEntireData() As Byte)
        Try
            SendCommandToTer(EnumAppUdpCmd.转发数据转发, transEntireData, tid, deviceType, userType)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTransdata")
        End Try
    End Sub
    ''' <summary>
    ''' Appends the 2-byte call index to the call bytes, then queues and sends the same content to
    ''' every listed driver; each copy gets its own serial number from Escape. ReDim Preserve
    ''' creates a new array, so the caller's array keeps its old length.
    ''' </summary>
    Public Sub SendCallMsgToDriver(ByVal tidList As List(Of String), ByVal tcm As ClassTaxiCallMsg, ByVal callInfoBytes() As Byte, ByVal callIndex As UInt16)
        Try
            Dim callIndexBs() As Byte = ConvertShortToArray(callIndex)
            Dim j As Integer = callInfoBytes.Length
            ReDim Preserve callInfoBytes(0 To callInfoBytes.Length + 2 - 1)
            Array.Copy(callIndexBs, 0, callInfoBytes, j, callIndexBs.Length)

            Dim sb As StringBuilder = New StringBuilder
            For Each tid As String In tidList
                SendCommandToTer(EnumAppUdpCmd.通知司机有乘客叫车, callInfoBytes, tid, tcm.callSrc, EnumClientUserType.汇联出租车)
                sb.Append("," & tid)
            Next
            ClassMyLog.WriteEntry(String.Format("给司机发送信息" & sb.ToString))
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCallMsgToDriver")
        End Try
    End Sub

    ''' <summary>
    ''' The output is a 2-byte length followed by the bytes from ConvertStringToArray; for example,
    ''' 6 content bytes give an 8-byte array.
    ''' </summary>
    Public Function GetSendMsgBytes(ByVal content As String) As Byte()
        Dim contentBytes() As Byte = ConvertStringToArray(content)
        Dim entireData(0 To 2 + contentBytes.Length - 1) As Byte
        Dim i As Integer = 0
        Dim lenBs() As Byte = ConvertShortToArray(CUShort(contentBytes.Length))
        Array.Copy(lenBs, 0, entireData, i, lenBs.Length)
        i += lenBs.Length
        Array.Copy(contentBytes, 0, entireData, i, contentBytes.Length)
        Return entireData
    End Function
    ''' <summary>
    ''' Three length-prefixed fields in the order phone, departure, destination, each with a 2-byte
    ''' length. For example, 11 phone bytes and address fields of 8 and 10 bytes give 2+11+2+8+2+10
    ''' = 35 bytes.
    ''' </summary>
    Public Function GetPassengerVoiceCallMsgBytes(ByVal phone As String, ByVal depAddr As String, ByVal destAddr As String) As Byte()
        Dim depBs() As Byte = ConvertStringToArray(depAddr)
        Dim destBs() As Byte = ConvertStringToArray(destAddr)
        Dim phoneBs() As Byte = ConvertStringToArray(phone)
        Dim entireData(0 To 2 + phoneBs.Length + 2 + depBs.Length + 2 + destBs.Length - 1) As Byte
        Dim i As Integer = 0
        Dim lenBs() As Byte = ConvertShortToArray(CUShort(phoneBs.Length))
        Array.Copy(lenBs, 0, entireData, i, lenBs.Length)
        i += lenBs.Length
        Array.Copy(phoneBs, 0, entireData, i, phoneBs.Length)
        i += phoneBs.Length

        lenBs = ConvertShortToArray(CUShort(depBs.Length))
        Array.Copy(lenBs, 0, entireData, i, lenBs.Length)
        i += lenBs.Length
        Array.Copy(depBs, 0, entireData, i, depBs.Length)
        i += depBs.Length

        lenBs = ConvertShortToArray(CUShort(destBs.Length))
        Array.Copy(lenBs, 0, entireData, i, lenBs.Length)
        i += lenBs.Length
        Array.Copy(destBs, 0, entireData, i, destBs.Length)
        i += destBs.Length
        Return entireData
    End Function
    ''' <summary>
    ''' Builds the frame, stores it in sendCmdList under the terminal ID and its new serial number,
    ''' and sends it at once only if the terminal is in the login table. For an unknown terminal the
    ''' command is still queued, and it goes out through the resend check when that terminal next
    ''' sends any frame.
    ''' </summary>
    Public Sub SendCommandToTer(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim sendSerialNo As UInt16
            Dim entirePacket() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            ' Locks the outer table so that two concurrent sends to a new terminal cannot both
            ' create its inner table.
            SyncLock sendCmdList.SyncRoot
                If sendCmdList.ContainsKey(tid) Then
                    Dim terCmdList As Hashtable = CType(sendCmdList(tid), Hashtable)
                    ' Serial numbers repeat after 65532 sends (1 through 65531, then 0). An older
                    ' unacknowledged entry with the same number keeps its place; the new packet is
                    ' then sent but not queued.
                    If terCmdList.ContainsKey(sendSerialNo) = False Then
                        terCmdList.Add(sendSerialNo, entirePacket)
                    End If
                Else
                    Dim newCmdList As Hashtable = Collections.Hashtable.Synchronized(New Hashtable)
                    newCmdList.Add(sendSerialNo, entirePacket)
                    sendCmdList.Add(tid, newCmdList)
                End If
            End SyncLock
            Dim tinfo As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            If tinfo IsNot Nothing Then
                RaiseEvent NeedSendToTerminal(entirePacket, tinfo.tIP, tinfo.tPort, entirePacket)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTer")
        End Try
    End Sub

    Public Event NeedSendToTerminal(ByVal sender As Object, ByVal ip As String, ByVal port As Integer, ByVal sendBytes() As Byte)
    ''' <summary>
    ''' FileMode.Create overwrites any earlier file.
    ''' </summary>
    Public Sub SaveCmdHash()
        SaveMemFileFromHashtable(cmdHashFile, sendCmdList, "SaveCmdHash", IO.FileMode.Create)
    End Sub
    ''' <summary>
    ''' Replaces the table only when the file could be read into a Hashtable; otherwise the current
    ''' table is kept.
    ''' </summary>
    Public Sub ReadCmdHash()
        Dim h As Hashtable = ReadMemFile2Hashtable(Of Hashtable)(cmdHashFile)
        If h IsNot Nothing Then
            sendCmdList = h
        End If
    End Sub
    ''' <summary>
    ''' Indexing a Hashtable with a missing key returns Nothing, so an unknown terminal or serial
    ''' number is ignored. Removing an entry here is what stops a pending command from being resent.
    ''' </summary>
    Public Sub RemoveCmdBySerialNo(ByVal tid As String, ByVal ackSerialNo As UInt16)
        Dim terCmdList As Hashtable = CType(sendCmdList(tid), Hashtable)
        If terCmdList IsNot Nothing Then
            If terCmdList.ContainsKey(ackSerialNo) Then
                terCmdList.Remove(ackSerialNo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the full frame: head marker, serial, cmd, user type, device type, 1-byte ID length,
    ''' ASCII ID, 2-byte content length, content, one byte left at 0, and the tail marker. For
    ''' example, ID "A1" with 3 content bytes gives an 18-byte array, with the ID at offsets 8-9,
    ''' the content at 12-14, byte 15 zero and the tail at 16-17. sendSerialNo returns the number
    ''' taken from GetSerialNo so callers can queue the frame under it.
    ''' </summary>
    Public Function Escape(ByVal tid As String, ByVal content() As Byte, ByVal cmd As EnumAppUdpCmd, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByRef sendSerialNo As UInt16) As Byte()
        Dim tidBytes() As Byte = Encoding.ASCII.GetBytes(tid)
        Dim entireData(0 To 5 + tidBytes.Length + 2 + 1 + 2 + content.Length + 1 + 2 - 1) As Byte
        Dim i As Integer = 0
        Dim numBytes() As Byte = {}
        Array.Copy(headBytes, 0, entireData, i, headBytes.Length)
        i += headBytes.Length
        sendSerialNo = GetSerialNo()
        numBytes = ConvertShortToArray(sendSerialNo)
        Array.Copy(numBytes, 0, entireData, i, numBytes.Length)
        i += numBytes.Length
        entireData(i) = cmd
        i += 1
        entireData(i) = userType
        i += 1
        entireData(i) = deviceType
        i += 1

        ' The ASCII ID must be at most 255 bytes to fit this one-byte length.
        entireData(i) = tidBytes.Length
        i += 1
        Array.Copy(tidBytes, 0, entireData, i, tidBytes.Length)
        i += tidBytes.Length
        numBytes = ConvertShortToArray(CUShort(content.Length))
        Array.Copy(numBytes, 0, entireData, i, numBytes.Length)
        i += numBytes.Length


        Array.Copy(content, 0, entireData, i, content.Length)
        i += content.Length

        ' The byte after the content is skipped and stays 0 from array creation.
        i += 1
        Array.Copy(endBytes, 0, entireData, i, endBytes.Length)
        Return entireData
    End Function
    ''' <summary>
    ''' Content: the 2-byte serial being acknowledged, the result byte, a 1-byte name length and the
    ''' name bytes; for example, a 10-byte name gives 14 bytes. It is sent straight to ip and port
    ''' and is not queued.
    ''' </summary>
    Public Sub SendCommandMultiMediaAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal multiMediaDir As String)
        Try
            Dim msgBytes() As Byte = ConvertStringToArray(multiMediaDir)
            Dim entireData(0 To 4 + msgBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim serialBytes() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(serialBytes, 0, entireData, i, serialBytes.Length)
            i += serialBytes.Length

            entireData(i) = result
            i += 1
            entireData(i) = msgBytes.Length
            i += 1
            Array.Copy(msgBytes, 0, entireData, i, msgBytes.Length)
            Dim sendSerialNo As UInt16
            Dim entirePacket() As Byte = Escape(tid, entireData, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(entirePacket, ip, port, entirePacket)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandMultiMediaAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' Content: the 2-byte serial being acknowledged, the result byte, a 2-byte call index, a
    ''' 1-byte reason length and the reason; an empty reason gives 6 bytes. It is sent straight to
    ''' ip and port and is not queued.
    ''' </summary>
    Public Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)
        Try
            Dim msgBytes() As Byte = ConvertStringToArray(failReason)
            Dim entireData(0 To 6 + msgBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim serialBytes() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(serialBytes, 0, entireData, i, serialBytes.Length)
            i += serialBytes.Length

            entireData(i) = result
            i += 1
            serialBytes = ConvertShortToArray(callIndex)
            Array.Copy(serialBytes, 0, entireData, i, serialBytes.Length)
            i += serialBytes.Length

            entireData(i) = msgBytes.Length
            i += 1
            Array.Copy(msgBytes, 0, entireData, i, msgBytes.Length)
            Dim sendSerialNo As UInt16
            Dim entirePacket() As Byte = Escape(tid, entireData, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(entirePacket, ip, port, entirePacket)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' Wraps caller-built content in a frame and sends it to the given address without queueing.
    ''' </summary>
    Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal content() As Byte, ByVal ackSerialNo As UInt16)
        Try
            Dim sendSerialNo As UInt16
            Dim entirePacket() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)

            RaiseEvent NeedSendToTerminal(entirePacket, ip, port, entirePacket)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub
    ''' <summary>
    ''' The content layout matches what the 临时分组变化 case parses: state byte, 1-byte operator length,
    ''' operator, 4-byte group ID, 1-byte name length, name. For example, a 5-byte operator and a
    ''' 6-byte name give 2+5+4+1+6 = 18 bytes.
    ''' </summary>
    Public Sub SendTempGroupChangeToTer(ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal oprMan As String, ByVal tempGroupId As Integer, ByVal tempGroupName As String, ByVal oprState As EnumDatabaseOprState)
        Try
            Dim oprManBs() As Byte = ConvertStringToArray(oprMan)
            Dim groupNameBs() As Byte = ConvertStringToArray(tempGroupName)
            Dim content(0 To 2 + oprManBs.Length + 4 + 1 + groupNameBs.Length - 1) As Byte
            Dim i As Integer = 0
            content(i) = CType(oprState, Byte)
            i += 1
            content(i) = oprManBs.Length
            i += 1
            Array.Copy(oprManBs, 0, content, i, oprManBs.Length)
            i += oprManBs.Length

            Dim nbs() As Byte = ConvertInt32ToArray(tempGroupId)
            Array.Copy(nbs, 0, content, i, nbs.Length)
            i += nbs.Length
            content(i) = groupNameBs.Length
            i += 1

            Array.Copy(groupNameBs, 0, content, i, groupNameBs.Length)

            Dim sendSerialNo As UInt16
            Dim entirePacket() As Byte = Escape(tid, content, EnumAppUdpCmd.临时分组变化通知, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(entirePacket, ip, port, entirePacket)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTempGroupChangeToTer")
        End Try
    End Sub

    ''' <summary>
    ''' The content is 3 bytes: the 2-byte serial being acknowledged and the result byte. This is
    ''' the reply the receive handler uses for most commands, and it is not queued.
    ''' </summary>
    Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16)
        Try
            Dim content(0 To 2) As Byte
            Dim i As Integer = 0
            Dim sendSerialNo As UInt16

            Dim ackSerialBs() As Byte = ConvertShortToArray(ackSerialNo)
            Array.Copy(ackSerialBs, 0, content, i, ackSerialBs.Length)
            i += ackSerialBs.Length
            content(i) = result
            Dim entirePacket() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)

            RaiseEvent NeedSendToTerminal(entirePacket, ip, port, entirePacket)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
        End Try
    End Sub

    ''' <summary>
    ''' Sends without queueing. If the terminal is not in the login table, nothing is sent and
    ''' nothing is logged.
    ''' </summary>
    Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim tinfo As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
            Dim sendSerialNo As UInt16
            If tinfo IsNot Nothing Then
                Dim cmdBytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(cmdBytes, tinfo.tIP, tinfo.tPort, cmdBytes)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
        End Try
    End Sub
    ''' <summary>
    ''' Sends without queueing to the given address, without consulting the login table.
    ''' </summary>
    Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        Try
            Dim cmdBytes() As Byte
            Dim sendSerialNo As UInt16

            cmdBytes = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
            RaiseEvent NeedSendToTerminal(cmdBytes, ip, port, cmdBytes)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
        End Try
    End Sub
    ''' <summary>
    ''' Logs the frames the packet manager rejected, but only when it passes isWriteLog as True.
    ''' </summary>
    Private Sub packetManager_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet() As Byte, ByVal isWriteLog As Boolean) Handles packetManager.RecEntirePacketLog
        If isWriteLog Then
            ClassMyLog.WriteEntry(String.Format("收到错误的数据包：{0}", BitConverter.ToString(entirePakcet)))
        End If
    End Sub

End Class
