' Parses messages from the superior platform and builds the byte bodies this side sends back to
' it, for vehicle dynamic exchange (EXG) and platform-level messages. Each public sender lays its
' fields into a fixed-size sub-body. It then passes that sub-body to Batch_Send_Up_EXG_Msg or
' Batch_Send_Up_PlatForm_Msg, which prepend the sub-type and a 4-byte length (and, for EXG, the
' plate and colour) and hand the result to BatchSendMsg with SendUpSerialNo. The receive methods
' read fields at fixed offsets in the message body. Exceptions raised inside the Try blocks are
' logged through ClassMyLog and not rethrown, so callers see a default, empty or Nothing result
' instead of an error.
Imports System.Net.Sockets
Imports NetLibrary
Imports CommonDll
Imports ClassLibraryGB
Imports WindowsControlLibrary.GBPlatform.ClassGBPlatformTYYTool
Imports NetLibrary.ModuleEnum

Namespace GBPlatform
Partial Public Class ClassGBUPFLinkManager

#Region "解析上级平台发送的命令"

    ''' <summary>
    '''  批量上报_接收_主动关闭通知
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <returns></returns>
    Public Function Batch_Rec_Down_Disconnect_Inform(mc As MsgContentPlatform) As EnumGBDownPlatformDisconnectInform
        ' The whole notice is the first body byte, cast straight to the enum; an empty body throws
        ' inside the Try. In that case the function falls off the end and returns the enum's zero
        ' value.
        Try
            Dim type As EnumGBDownPlatformDisconnectInform = mc.Msgbody(0)
            ' The log text is the enum member name, so a byte with no matching member logs an
            ' empty name but is still returned.
            ClassMyLog.WriteEntry([Enum].GetName(GetType(EnumGBDownPlatformDisconnectInform), type), TraceEventType.Information)
            Return type
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Down_Disconnect_Inform")
        End Try
    End Function

    ''' <summary>
    '''  批量上报_接收_关闭链路通知
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <returns></returns>
    Public Sub Batch_Rec_Down_CloseLink_Inform(mc As MsgContentPlatform, mainITCP As TITCP, slaveITCP As TITCP)
        ' Only the first body byte is read, and only for the log entry; the links are closed
        ' whatever value it holds.
        Try
            Dim type As EnumGBUpPlatformCloseLinkeInfom = mc.Msgbody(0)
            ClassMyLog.WriteEntry([Enum].GetName(GetType(EnumGBUpPlatformCloseLinkeInfom), type), TraceEventType.Information)
            ' Both connections are closed in this order. If closing the first throws, the Catch is
            ' reached before the second Close runs.
            mainITCP.Close()
            slaveITCP.Close()

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Down_CloseLink_Inform")
        End Try
    End Sub

    ''' <summary>
    '''  批量上报_接收_上级平台的主动注销响应
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <param name="itcp"></param>
    ''' <param name="listener"></param>
    Public Sub Batch_Rec_Up_Disconnect_Rsp(mc As MsgContentPlatform, itcp As TITCP, listener As TITCP)
        ' The message content is not inspected; receiving this response is enough to close both
        ' the connection and the listener passed in.
        Try
            itcp.Close()
            listener.Close()

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Rec_Up_Disconnect_Rsp")
        End Try
    End Sub

    ''' <summary>
    '''  批量上报_接收_发起上级平台链路连接请求
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <param name="verifyCode"></param>
    Public Function Batch_Rec_UP_CONNECT_RSP(mc As MsgContentPlatform, ByRef verifyCode As UInt32) As EnumGBUpPlatformLinkConnectStatus
        ' Body layout is one status byte at offset 0, then a 4-byte verify code at offsets 1 to 4,
        ' read by ModulePacket.GetDWordFromByte.
        Try
            Dim type As Byte = mc.Msgbody(0)
            ' verifyCode is ByRef, so the caller receives the code through the argument. If the
            ' body is too short, the Catch runs before this assignment completes, and the caller's
            ' variable keeps its old value.
            verifyCode = ModulePacket.GetDWordFromByte(mc.Msgbody, 1)
            ' The Byte is widened to the enum on return. After an exception the function returns
            ' the enum's zero value instead.
            Return type
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Rec_UP_CONNECT_RSP")
        End Try
    End Function

    ''' <summary>
    '''  上级平台对注册信息的应答
    ''' </summary>
    ''' <param name="mc"></param>
    ''' <returns></returns>
    Public Function Batch_Slave_Rec_Down_Total_Recv_Back_Msg(mc As MsgContentPlatform) As String
        ' Body layout: bytes 0 to 3 are the message count, bytes 4 to 11 the start time and bytes
        ' 12 to 19 the end time, both as 8-byte UTC values converted by ModuleDate.
        Try
            Dim index As Integer = 0

            Dim msgCount As UInteger = ModulePacket.GetDWordFromByte(mc.Msgbody, index)
            ' Each index step matches the width of the field just read (4 for the count, 8 for a
            ' time), so the offsets stay aligned with the layout.
            index += 4
            Dim startTime As Date = ModuleDate.GetDateFromUtc(ModulePacket.GetLongFromByte(mc.Msgbody, index))
            index += 8
            Dim endTime As Date = ModuleDate.GetDateFromUtc(ModulePacket.GetLongFromByte(mc.Msgbody, index))

            ' The placeholders are ordered so the sentence reads start, end and count, even though
            ' the count is argument {0}.
            Dim msg As String = String.Format("从{1}到{2}共收到车辆定位信息{0}条", msgCount, startTime, endTime)

            ClassMyLog.WriteEntry(msg)

            Return msg
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_Total_Recv_Back_Msg")
        End Try
        ' Reached only after an exception, so an empty string tells the caller the body could not
        ' be decoded.
        Return String.Empty
    End Function

#End Region

#Region "批量发送EXG类消息"

    ''' <summary>
    ''' 批量发送EXG类信息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="vehicle_color"></param>
    ''' <param name="subDataType"></param>
    ''' <param name="subDataBody"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isWriteLog"></param>
    Private Sub Batch_Send_Up_EXG_Msg(vno As String, vehicle_color As EnumPlateColor, subDataType As GBUpPlatformSubDataType,
                                      subDataBody() As Byte, itcp As TITCP, isWriteLog As Boolean)

        ' The shared EXG envelope is a 21-byte plate, 1 colour byte, a 2-byte sub-type, a 4-byte
        ' sub-body length, then the sub-body. A VB bound of 25 + n + 2 allocates n + 28 bytes,
        ' which is exactly that total; an empty sub-body gives 28 bytes.
        Try
            Dim msgBody(25 + subDataBody.Length + 2) As Byte
            Dim bufferTemp As Byte()
            Dim index As Integer = 0

            ' The plate is forced to a fixed 21-byte field, so every later field sits at a
            ' constant offset regardless of plate length.
            bufferTemp = ModuleString.ConvertStringToArray(vno, 21) '车牌号
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length
            ' The enum value is stored as a single byte, so the colour codes must fit in 0 to 255.
            msgBody(index) = vehicle_color '车颜色
            index += 1
            bufferTemp = ModulePacket.ConvertShortToArray(subDataType) '信息子类
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            ' The length field counts only the sub-body bytes, not the plate, colour or sub-type
            ' before it.
            bufferTemp = ConvertInt32ToArray(subDataBody.Length)
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            bufferTemp = subDataBody
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            ' The assembled body goes to BatchSendMsg tagged as UP_EXG_MSG, along with the current
            ' SendUpSerialNo, the plate and the log flag; framing beyond this body happens there.
            BatchSendMsg(GBUpPlatFormDataType.UP_EXG_MSG, msgBody, itcp, SendUpSerialNo, vno, isWriteLog)


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_EXG_Msg")
        End Try

    End Sub

    ''' <summary>
    '''  批量发送车辆动态信息交换_上传车辆注册信息
    ''' </summary>
    ''' <param name="vno">车牌号</param>
    ''' <param name="carColor">车牌分类</param>
    ''' <param name="itcp"></param>
    ''' <param name="platFormID">接入码</param>
    ''' <param name="producerID">制造商ID</param>
    ''' <param name="terminalModel">终端型号</param>
    ''' <param name="terminalid">终端ID</param>
    ''' <param name="simCard">终端SIM卡电控号码</param>
    ''' <param name="pcode">省域ID</param>
    ''' <param name="isWriteLog"></param>
    Public Sub Batch_Send_Up_Exg_Msg_Register(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                          platFormID As String, producerID As String,
terminalModel As String, terminalid As String, simCard As String, pcode As String, isWriteLog As Boolean)


        ' A bound of 60 gives 61 bytes, which matches the five fixed fields below: 11 + 11 + 20 +
        ' 7 + 12.
        Try
            Dim buff(60) As Byte
            Dim index As Integer
            Dim byteTemp As Byte()
            ' The province code pcode is placed in front of both the platform ID and the producer
            ' ID, and each combined string is fit into an 11-byte field.
            byteTemp = ModuleString.ConvertStringToArray(pcode & platFormID, 11)
            Array.Copy(byteTemp, 0, buff, index, byteTemp.Length)
            index += byteTemp.Length
            byteTemp = ModuleString.ConvertStringToArray(pcode & producerID, 11)
            Array.Copy(byteTemp, 0, buff, index, byteTemp.Length)
            index += byteTemp.Length
            byteTemp = ModuleString.ConvertStringToArray(terminalModel, 20)
            Array.Copy(byteTemp, 0, buff, index, byteTemp.Length)
            index += byteTemp.Length
            byteTemp = ModuleString.ConvertStringToArray(terminalid, 7)
            Array.Copy(byteTemp, 0, buff, index, byteTemp.Length)
            index += byteTemp.Length
            ' The SIM number uses ConvertStringToArrayPrefix rather than ConvertStringToArray,
            ' still yielding a 12-byte field so the total stays 61.
            byteTemp = ModuleString.ConvertStringToArrayPrefix(simCard, 12)
            Array.Copy(byteTemp, 0, buff, index, byteTemp.Length)
            index += byteTemp.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_REGISTER, buff, itcp, isWriteLog)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_Exg_Msg_Register")
        End Try
    End Sub

    ''' <summary>
    ''' 批量发送实时车辆定位数据
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <param name="gnssData"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_up_exg_msg_real_location(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                      gnssData As ClassGBPlatformGNSSData, isWriteLog As Boolean)


        ' The sub-body is whatever gnssData.ToBytes returns, wrapped unchanged in the EXG
        ' envelope.
        Try
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_REAL_LOCATION, gnssData.ToBytes, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_up_exg_msg_real_location")
        End Try

    End Sub

    ''' <summary>
    ''' 批量发送主动上报历史车辆定位信息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <param name="gnssDataList"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_up_exg_msg_history_location(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                      gnssDataList As List(Of ClassGBPlatformGNSSData), isWriteLog As Boolean)

        ' A bound of Count * 36 allocates Count * 36 + 1 bytes: a leading record-count byte, then
        ' one 36-byte slot per record. For three records that is 109 bytes.
        Try
            Dim msgBody(gnssDataList.Count * 36) As Byte
            Dim index As Integer = 0

            ' The record count occupies one byte, so it carries values up to 255.
            msgBody(index) = gnssDataList.Count
            index += 1

            ' Records are copied back to back in list order, each advancing index by the length
            ' ToBytes actually returned.
            For Each data As ClassGBPlatformGNSSData In gnssDataList
                Dim bb() As Byte = data.ToBytes
                Array.Copy(bb, 0, msgBody, index, bb.Length)
                index += bb.Length
            Next

            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_HISTORY_LOCATION, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_up_exg_msg_history_location")
        End Try

    End Sub

    ''' <summary>
    ''' 批量发送上报启动车辆定位信息交换请求的应答
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_RETURN_STARTUP_ACK(vno As String, carColor As EnumPlateColor, itcp As TITCP, isWriteLog As Boolean)
        ' Dim msgBody(0) creates one element and the Resize to 0 empties it, so the EXG envelope
        ' goes out with a zero length field and no sub-body (28 bytes in total).
        Try
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0) '空数据包体
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_RETURN_STARTUP_ACK, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_RETURN_STARTUP_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' 批量发送上报结束车辆定位信息交换请求的应答
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_RETURN_End_ACK(vno As String, carColor As EnumPlateColor, itcp As TITCP, isWriteLog As Boolean)
        ' Same empty-sub-body pattern as the startup ack; only the sub-type sent differs.
        Try
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0) '空数据包体
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_RETURN_END_ACK, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_RETURN_End_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' 发送补报车辆定位信息请求
    ''' </summary>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP(vno As String, carColor As EnumPlateColor, itcp As TITCP, startTime As Date, endTime As Date, isWriteLog As Boolean)
        ' A bound of 7 + 8 gives 16 bytes: the start time at offsets 0 to 7 and the end time at 8
        ' to 15, each a date turned into UTC seconds and then into 8 bytes.
        Try
            Dim msgBody(7 + 8) As Byte
            Dim index As Integer = 0
            Dim bb() As Byte

            ' Start must be written before end, because the receiver reads the two times by
            ' position.
            bb = ModulePacket.ConvertLongToArray(ModuleDate.ConvertDateToUtc(startTime))
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            bb = ModulePacket.ConvertLongToArray(ModuleDate.ConvertDateToUtc(endTime))
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_APPLY_FOR_MONITOR_STARTUP")
        End Try
    End Sub


    ''' <summary>
    ''' 发送结束补发车辆定位信息请求
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_END(vno As String, carColor As EnumPlateColor, itcp As TITCP, isWriteLog As Boolean)

        ' Ending the request carries no fields, so the sub-body is emptied the same way as in the
        ' acks above.
        Try
            Dim msgBody(0) As Byte
            Array.Resize(msgBody, 0)
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_APPLY_FOR_MONITOR_END, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_APPLY_FOR_MONITOR_END")
        End Try

    End Sub

    ''' <summary>
    ''' 发送补发车辆定位信息请求
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="carColor"></param>
    ''' <param name="itcp"></param>
    ''' <param name="startTime"></param>
    ''' <param name="endTime"></param>
    ''' <param name="isWriteLog"></param>
    Public Sub Batch_Send_UP_EXG_MSG_APPLY_HisGnssdata_Req(vno As String, carColor As EnumPlateColor, itcp As TITCP, startTime As Date, endTime As Date, isWriteLog As Boolean)
        ' Same 16-byte start and end time layout as the monitor-startup request; only the sub-type
        ' passed below differs.
        Try
            Dim msgBody(7 + 8) As Byte
            Dim index As Integer = 0
            Dim bb() As Byte

            bb = ModulePacket.ConvertLongToArray(ModuleDate.ConvertDateToUtc(startTime))
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            bb = ModulePacket.ConvertLongToArray(ModuleDate.ConvertDateToUtc(endTime))
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_APPLY_HISGNSSDATA_REQ, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_APPLY_HisGnssdata_Req")
        End Try
    End Sub

    ''' <summary>
    ''' 上报驾驶员身份信息请求的应答
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="driverName"></param>
    ''' <param name="driverid"></param>
    ''' <param name="licence"></param>
    ''' <param name="orgName"></param>
    ''' <param name="isWriteLog"></param>
    Public Sub Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO_ACK(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                            driverName As String, driverid As String, licence As String, orgName As String,
                                                            isWriteLog As Boolean)
        ' A bound of 275 gives 276 bytes, matching the four fixed fields: name 16, ID 20, licence
        ' 40 and organisation 200.
        Try
            Dim msgBody(275) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            ' Each string is fit to its fixed width, so the fields always start at offsets 0, 16,
            ' 36 and 76.
            bb = ModuleString.ConvertStringToArray(driverName, 16)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(driverid, 20)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(licence, 40)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(orgName, 200)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_REPORT_DRIVER_INFO_ACK, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' 上传实时交换驾驶员身份信息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="driverName"></param>
    ''' <param name="driverid"></param>
    ''' <param name="licence"></param>
    ''' <param name="orgName"></param>
    ''' <param name="isWriteLog"></param>
    Public Sub Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                            driverName As String, driverid As String, licence As String, orgName As String,
                                                            isWriteLog As Boolean)
        ' Byte-for-byte the same 276-byte driver layout as the ack method above; only the sub-type
        ' differs, which marks this as an unsolicited report rather than a reply.
        Try
            Dim msgBody(275) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            bb = ModuleString.ConvertStringToArray(driverName, 16)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(driverid, 20)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(licence, 40)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = ModuleString.ConvertStringToArray(orgName, 200)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_REPORT_DRIVER_INFO, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO")
        End Try
    End Sub

    ''' <summary>
    ''' 批量上报获取车辆应急电子运单ACK
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="ewayBill"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL_ACK(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                       ewayBill As String,
                                                       isWriteLog As Boolean)
        Try
            ' The buffer is four bytes of length plus the converted bytes of ewayBill, so "ABC"
            ' needs 7 bytes. The length field written below is the converted byte count.
            Dim ewaybuff() As Byte = ModuleString.ConvertStringToArray(ewayBill)
            ' A bound of 3 + n allocates n + 4 bytes, room for the length prefix and the converted
            ' text.
            Dim msgBody(3 + ewaybuff.Length) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            bb = ConvertInt32ToArray(ewaybuff.Length)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            ' The string is converted a second time here; the copy fills the bytes from offset 4
            ' onward, right after the length prefix.
            bb = ModuleString.ConvertStringToArray(ewayBill)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_TAKE_EWAYBILL_ACK, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL_ACK")
        End Try
    End Sub

    ''' <summary>
    ''' 批量上报车辆应急电子运单信息
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <param name="itcp"></param>
    ''' <param name="ewayBill"></param>
    ''' <param name="isWriteLog"></param>
    ''' <remarks></remarks>
    Public Sub Batch_Send_UP_EXG_MSG_REPORT_EWAYBILL_INFO(vno As String, carColor As EnumPlateColor, itcp As TITCP,
                                                       ewayBill As String,
                                                       isWriteLog As Boolean)
        ' Same variable-length layout as the waybill ack: a 4-byte byte count, then the converted
        ' text.
        Try
            Dim ewaybuff() As Byte = ModuleString.ConvertStringToArray(ewayBill)
            Dim msgBody(3 + ewaybuff.Length) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            bb = ConvertInt32ToArray(ewaybuff.Length)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length
            ' The bytes copied here are the ones converted above, so the length field and the
            ' content always come from the same conversion.
            Array.Copy(ewaybuff, 0, msgBody, index, ewaybuff.Length)
            index += bb.Length
            Batch_Send_Up_EXG_Msg(vno, carColor, GBUpPlatformSubDataType.UP_EXG_MSG_REPORT_EWAYBILL_INFO, msgBody, itcp, isWriteLog)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL")
        End Try
    End Sub

    ''' <summary>
    ''' 批量接收中心下发的实时车辆定位信息
    ''' </summary>
    ''' <param name="msgData"></param>
    ''' <returns></returns>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_Car_Location(msgData() As Byte) As ClassGBPlatformGNSSData
        ' The record is created before the Try; it is returned only when FromBytes reports success
        ' starting at offset 0.
        Dim data As New ClassGBPlatformGNSSData
        Try

            If data.FromBytes(msgData, 0) Then
                Return data
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_Car_Location")
        End Try
        ' Reached when parsing fails or throws, so Nothing means no usable location in this
        ' message.
        Return Nothing
    End Function

    ''' <summary>
    ''' 批量接收中心下发的历史车辆定位信息
    ''' </summary>
    ''' <param name="msgData"></param>
    ''' <returns></returns>
    Public Function Batch_Slave_Rec_Down_EXG_Msg_History_ArcossArea(msgData() As Byte) As List(Of ClassGBPlatformGNSSData)
        ' Byte 0 is the record count and is skipped. Records are then read as consecutive 36-byte
        ' blocks until the end of the data, so the count itself is never checked.
        Dim list As New List(Of ClassGBPlatformGNSSData)
        Try
            Dim index As Integer = 0
            index += 1
            Do While index < msgData.Length
                Dim data As New ClassGBPlatformGNSSData
                ' A bound of 35 gives a 36-byte block, the same slot size the history sender
                ' allocates per record.
                Dim bb(35) As Byte
                ' If fewer than 36 bytes remain, Array.Copy throws; the Catch logs it and the list
                ' built so far is still returned.
                Array.Copy(msgData, index, bb, 0, bb.Length)

                ' A block that FromBytes rejects is skipped, but index still advances, so the
                ' following records stay aligned.
                If data.FromBytes(bb, 0) Then
                    list.Add(data)
                End If
                index += bb.Length
            Loop
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_EXG_Msg_History_ArcossArea")
        End Try
        ' Returns an empty list when the data holds only the count byte or the first block already
        ' fails.
        Return list
    End Function

#End Region

#Region "批量发送平台间上报消息"

    ''' <summary>
    ''' 批量发送平台间上报消息
    ''' </summary>
    ''' <param name="subDataType"></param>
    ''' <param name="subDataBody"></param>
    ''' <param name="itcp"></param>
    Private Sub Batch_Send_Up_PlatForm_Msg(subDataType As GBUpPlatformSubDataType, subDataBody() As Byte, itcp As TITCP)

        ' Unlike the EXG envelope, there is no plate or colour here: a 2-byte sub-type, a 4-byte
        ' length, then the sub-body. A bound of 5 + n gives n + 6 bytes.
        Try
            Dim msgBody(5 + subDataBody.Length) As Byte
            Dim bufferTemp As Byte()
            Dim index As Integer = 0

            bufferTemp = ModulePacket.ConvertShortToArray(subDataType) '信息子类
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            bufferTemp = ConvertInt32ToArray(subDataBody.Length)
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            bufferTemp = subDataBody
            Array.Copy(bufferTemp, 0, msgBody, index, bufferTemp.Length)
            index += bufferTemp.Length

            ' Sent as UP_PLATFORM_MSG with SendUpSerialNo; no plate or log flag is passed to
            ' BatchSendMsg here.
            BatchSendMsg(GBUpPlatFormDataType.UP_PLATFORM_MSG, msgBody, itcp, SendUpSerialNo)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg")
        End Try

    End Sub

    ''' <summary>
    ''' 批量发送上报平台查岗应答
    ''' </summary>
    ''' <param name="itcp"></param>
    ''' <param name="infoID"></param>
    ''' <param name="infoContent"></param>
    ''' <param name="objectType"></param>
    ''' <param name="objectID"></param>
    Public Sub Batch_Send_Up_PlatForm_Msg_Post_Query_Ack(itcp As TITCP, infoID As UInteger, infoContent As String,
        objectType As EnumGBUpPlatFormMsgPostQueryACKObjectType, objectID As String)
        ' Layout: 1 object-type byte, a 12-byte object ID, a 4-byte info ID, a 4-byte content
        ' length, then the content. A bound of 20 + n gives n + 21 bytes, so a 10-byte reply body
        ' makes 31 bytes.
        Try
            Dim temp() As Byte = ModuleString.ConvertStringToArray(infoContent)
            Dim msgBody(20 + temp.Length) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            ' The object type is written before the ID is adjusted, so the byte always reflects
            ' the caller's value.
            msgBody(index) = objectType
            index += 1

            ' For the single enum member matched here, the caller's objectID is ignored and
            ' replaced by the string "0" before encoding.
            Select Case objectType
                Case EnumGBUpPlatFormMsgPostQueryACKObjectType.下级平台所属所有业户
                    objectID = 0
            End Select
            bb = ModuleString.ConvertStringToArray(objectID, 12)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            ' infoID is passed back unchanged so the superior platform can match this answer to
            ' its query.
            bb = ConvertInt32ToArray(infoID)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            ' The length counts the converted content bytes, which can differ from the string's
            ' character count.
            bb = ConvertInt32ToArray(temp.Length)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            bb = temp
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            Batch_Send_Up_PlatForm_Msg(GBUpPlatformSubDataType.UP_PLATFORM_MSG_POST_QUERY_ACK, msgBody, itcp)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg_Post_Query_Ack")
        End Try
    End Sub

    ''' <summary>
    ''' 批量发送上报下发平台消息的应答
    ''' </summary>
    ''' <param name="itcp"></param>
    ''' <param name="infoID"></param>
    Public Sub Batch_Send_Up_PlatForm_Msg_Info_Ack(itcp As TITCP, infoID As UInteger)
        ' A bound of 3 gives 4 bytes, just the info ID being acknowledged, wrapped by the platform
        ' envelope into 10 bytes in total.
        Try
            Dim msgBody(3) As Byte
            Dim bb() As Byte
            Dim index As Integer = 0

            bb = ConvertInt32ToArray(infoID)
            Array.Copy(bb, 0, msgBody, index, bb.Length)
            index += bb.Length

            Batch_Send_Up_PlatForm_Msg(GBUpPlatformSubDataType.UP_PLATFORM_MSG_INFO_ACK, msgBody, itcp)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Send_Up_PlatForm_Msg_Info_Ack")
        End Try
    End Sub
#End Region

End Class

End Namespace
