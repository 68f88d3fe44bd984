' Builds the upward video acknowledgement and resource-list messages as byte arrays and passes
' each one to BatchSendMsg on mainLinkTITCP, with the serial number taken from SendUpSerialNo.
' Every body begins with the same header: the plate number in a 21-byte field, one plate-colour
' byte and a 2-byte sub data type. Most bodies then carry a 4-byte length of the bytes that
' follow. The startup acks copy the shared _videoServerIP and _videoServerPort fields into the
' message. The file also declares delegate types for handlers of received messages; their ByRef
' parameters carry a handler's results back to whoever raised the event.
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleEnum
Imports CommonDll.ModulePublic
Imports GBPlayBackPacketContent
Namespace GBPlatform
    Partial Public Class ClassGBUPFLinkManager

        ''' <summary>
        ''' Play-back startup ack with a fixed 63-byte layout. Plate at 0-20, colour at 21, sub type
        ''' at 22-23, length at 24-27, server IP at 28-59, port at 60-61 and the result byte last at
        ''' 62.
        ''' </summary>
        Public Sub BatchSendUpPlayBackMsgStartupAck(vno As String, vehicleColor As NetLibrary.ModuleEnum.EnumPlateColor, result As EnumGBVideoRealVideoReqResult, subDataType As GBUpPlatformSubDataType)
            Try
                Dim s As Integer
                Dim pack() As Byte
                Dim temp() As Byte

                ' Upper bound 62 gives 63 bytes: 21 + 1 + 2 + 4 + 32 + 2 + 1, so every write below
                ' lands exactly inside the buffer.
                ReDim pack(62)


                s = 0
                temp = NetLibrary.ModuleString.ConvertStringToArray(vno, 21)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                pack(s) = vehicleColor
                s = s + 1

                temp = NetLibrary.ModulePacket.ConvertShortToArray(subDataType)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                ' 35 is the length of what follows: a 32-byte IP, a 2-byte port and a 1-byte
                ' result. It is the same on both branches because the failure branch still writes
                ' padded fields.
                temp = ConvertInt32ToArray(35)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                ' Only a successful result advertises the configured video server, read from the
                ' shared _videoServerIP and _videoServerPort fields.
                If result = EnumGBVideoRealVideoReqResult.状态_成功 Then
                    temp = NetLibrary.ModuleString.ConvertStringToArray(_videoServerIP, 32)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                    temp = NetLibrary.ModulePacket.ConvertShortToArray(_videoServerPort)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length
                Else
                    ' On failure a blank 32-byte IP and port 0 are written, so the message keeps
                    ' its size and the result byte stays at offset 62.
                    temp = NetLibrary.ModuleString.ConvertStringToArray("", 32)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                    temp = NetLibrary.ModulePacket.ConvertShortToArray(0)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                End If

                pack(s) = result
                s = s + 1

                ' The serial number comes from SendUpSerialNo.
                BatchSendMsg(GBUpPlatFormDataType.Up_Playback_Msg_video, pack, mainLinkTITCP, SendUpSerialNo)

            Catch ex As Exception
                ' The exception is logged and not rethrown, so the caller is not told that nothing
                ' was sent.
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpPlayBackMsgStartupAck")
            End Try
        End Sub

        ''' <summary>
        ''' Real-time video startup ack whose size depends on the result. Here the result byte comes
        ''' before the IP and port, unlike the play-back ack above.
        ''' </summary>
        Public Sub BatchSendUpRealvideoMsgStartupAck(vno As String, vehicleColor As NetLibrary.ModuleEnum.EnumPlateColor, result As EnumGBVideoRealVideoReqResult, subDataType As GBUpPlatformSubDataType)
            Try
                Dim s As Integer
                Dim pack() As Byte
                Dim temp() As Byte

                ' 29 bytes: a 24-byte header (21 + 1 + 2), a 4-byte length and a 1-byte result.
                ' That is exactly the failure message.
                ReDim pack(28)
                s = 0

                temp = NetLibrary.ModuleString.ConvertStringToArray(vno, 21)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length
                pack(s) = vehicleColor
                s = s + 1

                temp = NetLibrary.ModulePacket.ConvertShortToArray(subDataType)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                If result = EnumGBVideoRealVideoReqResult.状态_成功 Then

                    ' Grows the buffer by 32 + 2 for the IP and port: 29 + 34 = 63 bytes, and the
                    ' existing header bytes are kept.
                    ReDim Preserve pack(pack.Length + 32 + 2 - 1)

                    ' 35 = 1 result byte + 32 IP bytes + 2 port bytes, which matches the enlarged
                    ' buffer.
                    temp = ConvertInt32ToArray(35)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                    ' On success the result sits at offset 28, the IP at 29-60 and the port at
                    ' 61-62.
                    pack(s) = result
                    s = s + 1

                    temp = NetLibrary.ModuleString.ConvertStringToArray(_videoServerIP, 32)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                    temp = NetLibrary.ModulePacket.ConvertShortToArray(_videoServerPort)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length
                Else
                    ' The failure body is only the result byte, so its length is 1 and the message
                    ' stays at 29 bytes.
                    temp = ConvertInt32ToArray(1)
                    Array.Copy(temp, 0, pack, s, temp.Length)
                    s = s + temp.Length

                    pack(s) = result
                    s = s + 1

                End If
                BatchSendMsg(GBUpPlatFormDataType.应答id_实时音视频请求, pack, mainLinkTITCP, SendUpSerialNo)

            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpRealvideoMsgStartupAck" & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Answers a resource-list request. The body holds the result byte, a 4-byte item count and
        ''' then each item's ToBytesUtc bytes in list order.
        ''' </summary>
        Public Sub BatchSendUpRealvideoFileListReqAck(vno As String, vehicleColor As NetLibrary.ModuleEnum.EnumPlateColor, result As EnumGBVideoRealVideoReqResult, subDataType As GBUpPlatformSubDataType, itemList As List(Of ClassGBVideoResourcesListFormatRet))
            Try
                Dim temp0() As Byte = {}
                Dim s0 As Integer = 0
                Dim temp() As Byte = {}

                ' Concatenates the serialized items, growing temp0 by each item's size. An empty
                ' list leaves temp0 empty. A Nothing list throws in For Each, which the Catch
                ' logs, and nothing is sent.
                For Each item In itemList
                    temp = item.ToBytesUtc()
                    s0 = temp0.Length
                    ReDim Preserve temp0(s0 + temp.Length - 1)
                    Array.Copy(temp, 0, temp0, s0, temp.Length)
                Next

                Dim s As Integer = 0
                temp = {}
                Dim pack() As Byte

                ' 33 fixed bytes: 21 plate + 1 colour + 2 sub type + 4 length + 1 result + 4
                ' count, plus the item bytes.
                ReDim pack(33 + temp0.Length - 1)
                temp = NetLibrary.ModuleString.ConvertStringToArray(vno, 21)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                pack(s) = vehicleColor
                s = s + 1

                temp = NetLibrary.ModulePacket.ConvertShortToArray(subDataType)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                ' Length counts the result byte, the count and the items. For example, items
                ' totalling 100 bytes give 105 here and a 133-byte pack. An empty list gives 5 and
                ' a 33-byte pack.
                temp = ConvertInt32ToArray(5 + temp0.Length)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                pack(s) = result
                s = s + 1

                ' The count is itemList.Count, not a byte size; the receiver has to use it
                ' together with the per-item encoding.
                temp = ConvertInt32ToArray(itemList.Count)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                Array.Copy(temp0, 0, pack, s, temp0.Length)

                BatchSendMsg(GBUpPlatFormDataType.应答id_实时音视频资源列表请求, pack, mainLinkTITCP, SendUpSerialNo)

            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpRealvideoFileListReqAck")
            End Try
        End Sub

        ''' <summary>
        ''' Sends a resource list that is not tied to a request result. It uses the same layout as
        ''' BatchSendUpRealvideoFileListReqAck but without the result byte.
        ''' </summary>
        Public Sub BatchSendUpFileListMsg(vno As String, vehicleColor As EnumPlateColor, itemList As List(Of ClassGBVideoResourcesListFormatRet))
            Try
                Dim temp0() As Byte = {}
                Dim temp() As Byte = {}
                Dim s0 As Integer = 0

                For Each item In itemList
                    temp = item.ToBytesUtc()
                    s0 = temp0.Length
                    ReDim Preserve temp0(s0 + temp.Length - 1)
                    Array.Copy(temp, 0, temp0, s0, temp.Length)
                Next

                Dim s As Integer = 0
                temp = {}
                Dim pack() As Byte
                ' 32 fixed bytes: 21 plate + 1 colour + 2 sub type + 4 length + 4 count, plus the
                ' item bytes.
                ReDim pack(32 + temp0.Length - 1)

                temp = NetLibrary.ModuleString.ConvertStringToArray(vno, 21)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length


                pack(s) = vehicleColor
                s = s + 1

                ' The sub type is fixed to Up_FileList_Msg_video rather than taken from a
                ' parameter.
                temp = NetLibrary.ModulePacket.ConvertShortToArray(GBUpPlatformSubDataType.Up_FileList_Msg_video)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                ' Length counts the 4-byte item count plus the item bytes. For example, 100 item
                ' bytes give 104 here and a 132-byte pack.
                temp = ConvertInt32ToArray(4 + temp0.Length)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                temp = ConvertInt32ToArray(itemList.Count)
                Array.Copy(temp, 0, pack, s, temp.Length)
                s = s + temp.Length

                Array.Copy(temp0, 0, pack, s, temp0.Length)
                s = s + temp0.Length

                ' Uses the same outer data type as the request ack; only the sub type written at
                ' offset 22 tells the two apart.
                BatchSendMsg(GBUpPlatFormDataType.应答id_实时音视频资源列表请求, pack, mainLinkTITCP, SendUpSerialNo)
            Catch ex As Exception
                CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpFileListMsg")
            End Try
        End Sub


        '多媒体

        Public Delegate Sub RecDOWN_CONNECT_REQEventHandler(sender As Object, mc As MsgContentPlatform, result As EnumGBDownPlatformConnectRsp)
        ''' <summary>
        ''' Each handler receives the raw platform message content mc along with the fields already
        ''' parsed from it.
        ''' </summary>
        Public Delegate Sub RecDOWN_CTRL_MSGEventHandler(sender As Object, mc As MsgContentPlatform, exm As ClassGBPlatformExgMsg)
        Public Delegate Sub RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACKEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, r As EnumGBDownPlatformExgMsgApplyForMonitorEndACK)
        Public Delegate Sub RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACKEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, r As EnumGBDownPlatformExgMsgApplyForMonitorStartUpACK)
        Public Delegate Sub RecDOWN_EXG_MSG_APPLY_HISGNSSDATA_ACKEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, r As EnumGBDownPlatformExgMsgApplyHISGNSSDATAACK)
        Public Delegate Sub RecDOWN_EXG_MSG_CAR_INFOBusEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, bufInfo As ClassGBPlatformBusVehicleInfo)
        Public Delegate Sub RecDOWN_EXG_MSG_CAR_INFOTrackEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, trackInfo As ClassGBPlatformTrackVehicleInfo)
        Public Delegate Sub RecDOWN_EXG_MSG_CAR_LOCATIONEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, gnss As ClassGBPlatformGNSSData)
        Public Delegate Sub RecDOWN_EXG_MSG_HISTORY_ARCOSSAREAEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, gnssList As List(Of ClassGBPlatformGNSSData))
        Public Delegate Sub RecDOWN_EXG_MSG_RETURN_ENDEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, r As EnumGBDownPlatformExgMsgReturnEndReason)
        Public Delegate Sub RecDOWN_EXG_MSG_RETURN_STARTUPEventHandler(sender As Object, mc As MsgContentPlatform, extMsg As ClassGBPlatformExgMsg, r As EnumGBDownPlatformExgMsgReturnStartUPReason)
        Public Delegate Sub RecDOWN_PLATFORM_MSG_INFO_REQEventHandler(sender As Object, mc As MsgContentPlatform, sm As ClassSendMsg, pm As ClassGBPlatFormMsgBody)
        Public Delegate Sub RecDOWN_PLATFORM_MSG_POST_QUERY_REQEventHandler(sender As Object, mc As MsgContentPlatform, sm As ClassSendMsg, pm As ClassGBPlatFormMsgBody)
        ''' <summary>
        ''' controlResult is ByRef, so a handler reports its outcome by assigning it and the raiser
        ''' reads it after the call.
        ''' </summary>
        Public Delegate Sub RecDown_Download_Msg_ControlEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, sessionID As UInt16, playMode As EnumGBVideoPlayMode, ByRef controlResult As EnumGBVideoRealVideoReqResult)
        ''' <summary>
        ''' Both sessionId and startUpResult are outputs that a handler fills in.
        ''' </summary>
        Public Delegate Sub RecDown_Download_Msg_StartupEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, req As ClassGBVideoResourcesListFormatReq, ByRef sessionId As UInt16, ByRef startUpResult As EnumGBVideoRealVideoReqResult)
        Public Delegate Sub RecDown_NeedSendToTransitServerEventHandler(sender As Object, mc As MsgContentPlatform)
        Public Delegate Sub RecDown_Playback_Msg_ControlEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, controlType As EnumGBVideoPlayBackControl, playSpeed As EnumGBVideoPlaySpeed, playTime As Date, ByRef controlResult As EnumGBVideoRealVideoReqResult)
        Public Delegate Sub RecDown_Playback_Msg_Startup_videoEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, req As ClassGBVideoResourcesListFormatReq, ByRef reqResult As EnumGBVideoRealVideoReqResult)
        ''' <summary>
        ''' A handler returns the found resources and the search result through ByRef. These have
        ''' the same types that BatchSendUpRealvideoFileListReqAck takes as its list and result
        ''' arguments.
        ''' </summary>
        Public Delegate Sub RecDown_RealVideo_FileList_ReqEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, req As ClassGBVideoResourcesListFormatReq, ByRef resourceList As List(Of ClassGBVideoResourcesListFormatRet), ByRef searchResult As EnumGBVideoRealVideoReqResult)
        Public Delegate Sub RecDown_RealVideo_Msg_EndEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, channelId As EnumGBAVLogicalChannelID, avTiemType As EnumGBVideoResourceType)
        Public Delegate Sub RecDown_RealVideo_Msg_StartUpEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, channelId As EnumGBAVLogicalChannelID, avTiemType As EnumGBVideoResourceType)
        Public Delegate Sub RecDown_WARN_MSG_EXG_INFORMEventHandler(sender As Object, mc As MsgContentPlatform, sm As ClassSendMsg)
        Public Delegate Sub RecDown_WARN_MSG_INFORM_TIPSEventHandler(sender As Object, mc As MsgContentPlatform, sm As ClassSendMsg)
        Public Delegate Sub RecDown_WARN_MSG_URGE_TODO_REQEventHandler(sender As Object, mc As MsgContentPlatform, sm As ClassSendMsg, camsgReq As ClassGBPlatformAlermMsgREQ)
        Public Delegate Sub RecUP_CONNECT_RSP_OKEventHandler(sender As Object, mc As MsgContentPlatform)
        Public Delegate Sub RecUP_DISCONNECT_RSPEventHandler(sender As Object, mc As MsgContentPlatform)
        Public Delegate Sub RecUp_Download_Msg_End_Inform_AckEventHandler(sender As Object, mc As MsgContentPlatform, vno As String, result As EnumGBVideoRealVideoReqResult, sessionID As UInt16)

    End Class
End Namespace
