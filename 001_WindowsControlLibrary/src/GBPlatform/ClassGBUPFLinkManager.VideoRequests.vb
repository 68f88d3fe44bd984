Imports NetLibrary
Imports NetLibrary.ModuleEnum
Imports CommonDll
Imports NetLibrary.ModuleString
Imports NetLibrary.ModuleByteArray
Imports NetLibrary.ModuleDate
Imports NetLibrary.ModuleNum
Imports NetLibrary.ModulePacket
Imports NetLibrary.CEncoding


Namespace GBPlatform
    Partial Public Class ClassGBUPFLinkManager

        ''' <summary>
        ''' Dispatches on MsgID and then on the 2-byte sub-type. Each request branch parses the body
        ''' field by field, checks the authorize code where the request carries one, raises the
        ''' matching event and then sends the reply. Handlers run before the reply is built, so a
        ''' reply can carry values the handlers set through ByRef. The authorize code is checked
        ''' only for the startup, resource-list, playback-startup and download-startup requests; the
        ''' end and control requests skip the check.
        ''' </summary>
        Private Sub BatchOtherPlatformDataType(ByVal sender As Object, mc As MsgContentPlatform)
            Try
                ' Every branch reads the same 24-byte header: 21-byte plate, 1-byte color and
                ' 2-byte sub-type. This is the same header the reply builders write.
                Select Case mc.MsgID
                    Case GBUpPlatFormDataType.Down_RealVideo_Msg_video
                        Dim start As Integer
                        ' start is still 0, so the plate comes from the first 21 bytes. After each
                        ' read, start is advanced by hand by that field's fixed width, and every
                        ' later offset depends on those widths.
                        Dim vno As String = GetStringFromByteArray(mc.Msgbody, 21, start)

                        start = start + 21
                        Dim vehicleColor As EnumPlateColor = mc.Msgbody(start)
                        start = start + 1
                        Dim subDataType As GBUpPlatformSubDataType = GetShortFromByteArray(mc.Msgbody, start)
                        start = start + 2
                        ' This inner Select has no Case Else. An unknown sub-type is dropped
                        ' without a log entry and without a reply.
                        Select Case subDataType
                            Case GBUpPlatformSubDataType.Down_RealVideo_Msg_StartUp_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim logical_channel_ID As EnumGBAVLogicalChannelID = mc.Msgbody(start)
                                start = start + 1
                                Dim videoResourceType As EnumGBVideoResourceType = mc.Msgbody(start)
                                start = start + 1
                                ' At this point start is 24 + 4 + 1 + 1 = 30, so the 64-byte
                                ' authorize code takes bytes 30 to 93.
                                Dim reqauthorizeCode As String = GetStringFromByteArray(mc.Msgbody, 64, start)

                                ' A request passes if its code equals either the current-area code
                                ' or the cross-area code, both set by SendPwdToUpPlatform. On a
                                ' mismatch only the rejection reply is sent and no event is
                                ' raised.
                                If reqauthorizeCode <> currentAreaAuthorizeCode And reqauthorizeCode <> crossAreaAuthorizeCode Then
                                    ClassMyLog.WriteEntry($"口令错误，消息:{System.Enum.GetName(GetType(GBUpPlatFormDataType), mc.MsgID)},子消息:{System.Enum.GetName(GetType(GBUpPlatformSubDataType), subDataType)},reqauthorizeCode:{reqauthorizeCode},currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")

                                    BatchSendUpRealvideoMsgStartupAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.时效口令错误, GBUpPlatformSubDataType.Up_RealVideo_Msg_Startup_Ack_video)

                                    Exit Sub
                                End If

                                ' RaiseEvent runs the handlers synchronously, so they finish
                                ' before the reply below is built. If a handler throws, the outer
                                ' Catch logs the exception and no reply goes out.
                                RaiseEvent RecDown_RealVideo_Msg_StartUp(sender, mc, vno, logical_channel_ID, videoResourceType)

                                ' This delegate has no ByRef result, so handlers cannot change the
                                ' outcome: the reply always carries 成功.
                                BatchSendUpRealvideoMsgStartupAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.成功, GBUpPlatformSubDataType.Up_RealVideo_Msg_Startup_Ack_video)

                            Case GBUpPlatformSubDataType.Down_RealVideo_Msg_End_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim logical_channel_ID As EnumGBAVLogicalChannelID = mc.Msgbody(start)
                                start = start + 1
                                Dim videoResourceType As EnumGBVideoResourceType = mc.Msgbody(start)
                                start = start + 1

                                RaiseEvent RecDown_RealVideo_Msg_End(sender, mc, vno, logical_channel_ID, videoResourceType)

                                ' The end request is answered through the startup-reply builder.
                                ' Only the sub-type passed in differs from the startup reply.
                                BatchSendUpRealvideoMsgStartupAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.成功, GBUpPlatformSubDataType.Up_RealVideo_Msg_End_Ack_video)

                        End Select
                    Case GBUpPlatFormDataType.Down_Search_Msg_video
                        Dim start As Integer
                        Dim vno As String = GetStringFromByteArray(mc.Msgbody, 21, start)

                        start = start + 21
                        Dim vehicleColor As EnumPlateColor = mc.Msgbody(start)
                        start = start + 1
                        Dim subDataType As GBUpPlatformSubDataType = GetShortFromByteArray(mc.Msgbody, start)
                        start = start + 2
                        ' For the Down_Search_Msg_video type, the header is parsed the same way as
                        ' in the branch above.
                        Select Case subDataType
                            Case GBUpPlatformSubDataType.Down_FileList_Msg_Ack_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim result As EnumGBVideoRealVideoReqResult = mc.Msgbody(start)
                                start = start + 1
                                ' The item count is read as a single byte, and this
                                ' acknowledgement is only logged. No event is raised and nothing
                                ' is sent back.
                                Dim itemNum As Byte = mc.Msgbody(start)
                                ClassMyLog.WriteEntry($"主动上传音视频资源目录应答,vno:{vno}, vehicleColor:{vehicleColor}, result:{System.Enum.GetName(GetType(EnumGBVideoRealVideoReqResult), result)}, itemNum:{itemNum}")

                            Case GBUpPlatformSubDataType.Down_RealVideo_FileList_Req_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim resourcelistformatreq = New ClassGBVideoResourcesListFormatReq
                                With resourcelistformatreq
                                    ' If the request fields cannot be parsed, the method returns
                                    ' at once: there is no reply and no event.
                                    If .FromBytesUtc(mc.Msgbody, start) = False Then
                                        Exit Sub
                                    End If
                                End With
                                ' A fixed 28 bytes is skipped for the request fields, so the
                                ' authorize code starts at 24 + 4 + 28 = 56. The encoding read by
                                ' FromBytesUtc must stay 28 bytes long, or the code is taken from
                                ' the wrong offset.
                                start = start + 28
                                Dim reqauthorizeCode As String = GetStringFromByteArray(mc.Msgbody, 64, start)

                                ' The empty Then branch lets a matching request continue. Only the
                                ' Else branch rejects, and it replies with an empty list, which
                                ' gives a 33-byte reply with count 0.
                                If reqauthorizeCode = currentAreaAuthorizeCode Or reqauthorizeCode = crossAreaAuthorizeCode Then
                                Else
                                    ClassMyLog.WriteEntry($"口令错误，消息:{System.Enum.GetName(GetType(GBUpPlatFormDataType), mc.MsgID)},子消息:{System.Enum.GetName(GetType(GBUpPlatformSubDataType), subDataType)},reqauthorizeCode:{reqauthorizeCode},currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")
                                    BatchSendUpRealvideoFileListReqAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.时效口令错误, GBUpPlatformSubDataType.Up_RealVideo_FileList_Req_Ack_video, New List(Of ClassGBVideoResourcesListFormatRet))
                                    Exit Sub
                                End If


                                ' The list and the result are seeded before the event. If no
                                ' handler is attached, the reply is 成功 with zero items.
                                Dim realFilelist As New List(Of ClassGBVideoResourcesListFormatRet)
                                Dim result As EnumGBVideoRealVideoReqResult = EnumGBVideoRealVideoReqResult.成功
                                ' realFilelist and result are passed ByRef. A handler can fill the
                                ' list, replace it or change the result, and the reply below uses
                                ' whatever they hold afterwards.
                                RaiseEvent RecDown_RealVideo_FileList_Req(sender, mc, vno, resourcelistformatreq, realFilelist, result)

                                ' The item count and the body length in the reply are both taken
                                ' from the list as it is after the handlers have run.
                                BatchSendUpRealvideoFileListReqAck(vno, vehicleColor, result, GBUpPlatformSubDataType.Up_RealVideo_FileList_Req_Ack_video, realFilelist)

                        End Select

                    Case GBUpPlatFormDataType.Down_Playback_Msg_video
                        Dim start As Integer
                        Dim vno As String = GetStringFromByteArray(mc.Msgbody, 21, start)

                        start = start + 21
                        Dim vehicleColor As EnumPlateColor = mc.Msgbody(start)
                        start = start + 1
                        Dim subDataType As GBUpPlatformSubDataType = GetShortFromByteArray(mc.Msgbody, start)
                        start = start + 2
                        Select Case subDataType
                            Case GBUpPlatformSubDataType.Down_Playback_Msg_Startup_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim resourcelistformat = New ClassGBVideoResourcesListFormatReq
                                With resourcelistformat
                                    ' The playback request fields are parsed with
                                    ' FromBytesPlayBack, not with FromBytesUtc. A parse failure
                                    ' returns silently, as in the list branch.
                                    If .FromBytesPlayBack(mc.Msgbody, start) = False Then
                                        Exit Sub
                                    End If
                                End With
                                ' The playback request fields take a fixed 20 bytes, so here the
                                ' authorize code starts at 28 + 20 = 48.
                                start = start + 20
                                Dim reqauthorizeCode As String = GetStringFromByteArray(mc.Msgbody, 64, start)

                                If reqauthorizeCode = currentAreaAuthorizeCode Or reqauthorizeCode = crossAreaAuthorizeCode Then
                                Else
                                    ClassMyLog.WriteEntry($"口令错误，消息:{System.Enum.GetName(GetType(GBUpPlatFormDataType), mc.MsgID)},子消息:{System.Enum.GetName(GetType(GBUpPlatformSubDataType), subDataType)},reqauthorizeCode:{reqauthorizeCode},currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")
                                    BatchSendUpPlayBackMsgStartupAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.时效口令错误, GBUpPlatformSubDataType.Up_Playback_Msg_Startup_Ack_video)
                                    Exit Sub
                                End If

                                ' The result starts as 成功 and handlers may overwrite it through
                                ' ByRef. The reply goes out with the final value.
                                Dim result As EnumGBVideoRealVideoReqResult = EnumGBVideoRealVideoReqResult.成功
                                RaiseEvent RecDown_Playback_Msg_Startup_video(sender, mc, vno, resourcelistformat, result)

                                ' The startup reply always carries the video server IP and port
                                ' slots. When the result is not a success, the builder fills those
                                ' slots with an empty string and zero.
                                BatchSendUpPlayBackMsgStartupAck(vno, vehicleColor, result, GBUpPlatformSubDataType.Up_Playback_Msg_Startup_Ack_video)

                            Case GBUpPlatformSubDataType.Down_Playback_Msg_Control_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim playbackcontrol As EnumGBVideoPlayBackControl = mc.Msgbody(start)
                                start = start + 1
                                Dim playspeed As EnumGBVideoPlaySpeed = mc.Msgbody(start)
                                start = start + 1
                                ' The time is read only for a 拖动回放 control. For any other control,
                                ' handlers receive the current local time and no time bytes are
                                ' read.
                                Dim dragPlayTime As Date = Now
                                If playbackcontrol = EnumGBVideoPlayBackControl.拖动回放 Then
                                    dragPlayTime = GetDateFromUtc(mc.Msgbody, start)
                                    ' The UTC time read from the body is shifted by the local
                                    ' zone's base offset. For example, with a +08:00 zone, 02:00
                                    ' UTC becomes 10:00.
                                    dragPlayTime = dragPlayTime.Add(TimeZoneInfo.Local.BaseUtcOffset)
                                End If
                                Dim result As EnumGBVideoRealVideoReqResult = EnumGBVideoRealVideoReqResult.成功
                                RaiseEvent RecDown_Playback_Msg_Control(sender, mc, vno, playbackcontrol, playspeed, dragPlayTime, result)
                                ' The control reply has a fixed 29 bytes: the 28-byte header and
                                ' the result, with a body length of 1.
                                BatchSendUpPlayBackControlAck(vno, vehicleColor, result, GBUpPlatformSubDataType.Up_Playback_Msg_Control_Ack_video)

                        End Select
                    Case GBUpPlatFormDataType.Down_Download_Msg_video
                        Dim start As Integer
                        Dim vno As String = GetStringFromByteArray(mc.Msgbody, 21, start)

                        start = start + 21
                        Dim vehicleColor As EnumPlateColor = mc.Msgbody(start)
                        start = start + 1
                        Dim subDataType As GBUpPlatformSubDataType = GetShortFromByteArray(mc.Msgbody, start)
                        start = start + 2
                        Select Case subDataType

                            Case GBUpPlatformSubDataType.Down_Download_Msg_StartUp_video

                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim filelist = New ClassGBVideoResourcesListFormatRet
                                With filelist
                                    ' Here the request fields parse into a resource item, not a
                                    ' request object, and a failure returns without a reply.
                                    If .FromBytesUtc(mc.Msgbody, start) = False Then
                                        Exit Sub
                                    End If
                                End With
                                ' The resource item takes a fixed 32 bytes, so the authorize code
                                ' starts at 28 + 32 = 60.
                                start = start + 32
                                Dim reqauthorizeCode As String = GetStringFromByteArray(mc.Msgbody, 64, start)

                                If reqauthorizeCode = currentAreaAuthorizeCode Or reqauthorizeCode = crossAreaAuthorizeCode Then
                                Else
                                    ClassMyLog.WriteEntry($"口令错误，消息:{System.Enum.GetName(GetType(GBUpPlatFormDataType), mc.MsgID)},子消息:{System.Enum.GetName(GetType(GBUpPlatformSubDataType), subDataType)},reqauthorizeCode:{reqauthorizeCode},currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")
                                    ' A rejected download start is answered with session ID 0.
                                    BatchSendUpDownLoadMsgStartupAck(vno, vehicleColor, EnumGBVideoRealVideoReqResult.时效口令错误, GBUpPlatformSubDataType.Up_Download_Msg_Startup_Ack_video, 0)
                                    Exit Sub
                                End If

                                ' Handlers assign session_ID and result through ByRef. With no
                                ' handler attached, the reply carries session 0 and 成功.
                                Dim session_ID As UInt16 = 0
                                Dim result As EnumGBVideoRealVideoReqResult = EnumGBVideoRealVideoReqResult.成功
                                ' If several handlers are attached, the session ID sent back is
                                ' the one from the last handler that assigned it.
                                RaiseEvent RecDown_Download_Msg_Startup(sender, mc, vno, filelist, session_ID, result)

                                BatchSendUpDownLoadMsgStartupAck(vno, vehicleColor, result, GBUpPlatformSubDataType.Up_Download_Msg_Startup_Ack_video, session_ID)

                            Case GBUpPlatformSubDataType.Down_Download_Msg_Control_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim session_ID = GetShortFromByteArray(mc.Msgbody, start)
                                start = start + 2
                                ' The play mode is the last field read. The session ID goes to the
                                ' handlers but is not echoed in the reply built below.
                                Dim playMode As EnumGBVideoPlayMode = mc.Msgbody(start)
                                Dim result As EnumGBVideoRealVideoReqResult = EnumGBVideoRealVideoReqResult.成功
                                RaiseEvent RecDown_Download_Msg_Control(sender, mc, vno, session_ID, playMode, result)

                                ' This reply has the same 29-byte layout as the playback control
                                ' reply but uses the download message type.
                                BatchSendUpDownloadMsgControlAck(vno, vehicleColor, result, GBUpPlatformSubDataType.Up_Download_Msg_Control_Ack_video)

                            ' This sub-type arrives under the download message type. It only
                            ' raises RecUp_Download_Msg_End_Inform_Ack with the result and session
                            ' ID, and nothing is sent back.
                            Case GBUpPlatformSubDataType.Up_Download_Msg_End_Inform_Ack_video
                                Dim upSeqNum = GetInt32FromByteArray(mc.Msgbody, start)
                                start = start + 4
                                Dim result As EnumGBVideoRealVideoReqResult = mc.Msgbody(start)
                                start = start + 1
                                Dim session_ID As UInt16 = GetShortFromByteArray(mc.Msgbody, start)
                                RaiseEvent RecUp_Download_Msg_End_Inform_Ack(sender, mc, vno, result, session_ID)

                        End Select

                    ' These six message types are matched and dropped silently, which keeps them
                    ' out of the Case Else log.
                    Case GBUpPlatFormDataType.Up_Authorize_Msg_video
                    Case GBUpPlatFormDataType.Up_RealVideo_Msg_video
                    Case GBUpPlatFormDataType.Up_Search_Msg_video
                    Case GBUpPlatFormDataType.Up_Playback_Msg_video
                    Case GBUpPlatFormDataType.Up_Download_Msg_video
                    Case GBUpPlatFormDataType.Down_Authorize_Msg_video
                    ' Enum.GetName returns Nothing for a value that has no name, so an undefined
                    ' MsgID is logged as the prefix alone.
                    Case Else
                        ClassMyLog.WriteEntry("收到未解析：" & System.Enum.GetName(GetType(GBUpPlatFormDataType), mc.MsgID))
                End Select
            Catch ex As Exception
                ' A body too short for the offsets read above throws an index error. The error is
                ' caught here, and that request gets no reply.
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchOtherPlatformDataType")
            End Try
        End Sub
        ''' <summary>
        ''' The bad packet is logged as hex pairs joined by dashes; for example, bytes &amp;H01 and
        ''' &amp;HAB give "01-AB".
        ''' </summary>
        Private Sub batchRecMsgUpPlatForm_RecErrorPacket(sender As Object, recBytes() As Byte) Handles batchRecMsgUpPlatForm.RecErrorPacket
            ClassMyLog.WriteEntry($"rec error packet:{BitConverter.ToString(recBytes)}")
        End Sub
        ''' <summary>
        ''' Each timer tick generates new codes and reports them to the upper platform.
        ''' </summary>
        Private Sub generatePwdTimer_TimeArrial(o As Object, tag As Object) Handles generatePwdTimer.TimeArrial
            SendPwdToUpPlatform()
        End Sub
        '1.2.	上报本地域密码(GBT28181_VIDEO_MSG_G_1PWD_REQ)
        Public Sub SendPwdToUpPlatform()
            Try
                ' Both codes are replaced before the message is built. The report therefore
                ' carries exactly the pair that incoming requests are checked against, and from
                ' this point any request that still holds the previous codes gets the 时效口令错误
                ' reply.
                currentAreaAuthorizeCode = NewAuthorizeCode("evdaniaLocal")
                crossAreaAuthorizeCode = NewAuthorizeCode("evdaniaCross")

                ' The message is 141 bytes: a 2-byte sub-type, 11 bytes of platform id and two
                ' 64-byte codes. Unlike the replies, it has no plate, color or length header.
                Dim msg(2 + 11 + 64 + 64 - 1) As Byte
                Dim start As Integer
                Dim buffer() As Byte = ConvertShortToArray(GBUpPlatformSubDataType.Up_Authorize_Msg_Startup_video)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' The platform id is copied at its own encoded length, with no fixed width. A
                ' shorter id moves both codes forward and leaves zero bytes at the end. A longer
                ' one makes the last copy run past the array, so the exception is logged and
                ' nothing is sent.
                buffer = ConvertStringToArray(_videoPlatformId)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' A code is compared as a whole string when a request comes in, so the 64-byte
                ' field must hold the entire code.
                buffer = ConvertStringToArray(currentAreaAuthorizeCode, 64)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(crossAreaAuthorizeCode, 64)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' The message goes out on the main link with the next serial number from
                ' SendUpSerialNo, like every reply in this class.
                BatchSendMsg(GBUpPlatFormDataType.Up_Authorize_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
                ClassMyLog.WriteEntry($"密码上报:currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "generatePwdTimer_TimeArrial")
            End Try
        End Sub
        ''' <summary>
        ''' Builds an authorize code from the given prefix and 16 bytes from the cryptographic
        ''' random generator, so consecutive calls give different codes.
        ''' </summary>
        Private Shared Function NewAuthorizeCode(ByVal prefix As String) As String
            Dim randomBytes(15) As Byte
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                rng.GetBytes(randomBytes)
            End Using
            ' BitConverter.ToString gives uppercase pairs with dashes, for example "0A-FF", and
            ' removing the dashes leaves "0AFF". Sixteen bytes therefore give 32 hex characters
            ' after the prefix.
            Return prefix & BitConverter.ToString(randomBytes).Replace("-", "")
        End Function
        ''' <summary>
        ''' Uses the same 141-byte layout and message type as SendPwdToUpPlatform but a different
        ''' sub-type. It sends the codes already held and does not generate new ones, so the codes
        ''' that incoming requests are checked against stay the same.
        ''' </summary>
        Public Sub SendReqToUpPlatform()
            Try
                Dim msg(2 + 11 + 64 + 64 - 1) As Byte
                Dim start As Integer
                Dim buffer() As Byte = New Byte() {}
                ' Only this sub-type tells this message apart from the one SendPwdToUpPlatform
                ' sends.
                buffer = ConvertShortToArray(GBUpPlatformSubDataType.Up_Authorize_Msg_Startup_Req_video)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(_videoPlatformId)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(currentAreaAuthorizeCode, 64)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(crossAreaAuthorizeCode, 64)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                BatchSendMsg(GBUpPlatFormDataType.Up_Authorize_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
                ClassMyLog.WriteEntry($"密码上报:currentAreaAuthorizeCode:{currentAreaAuthorizeCode},crossAreaAuthorizeCode:{crossAreaAuthorizeCode}")
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "generatePwdTimer_TimeArrial")
            End Try
        End Sub
        '7.2.6	下载控制应答消息
        Public Sub BatchSendUpDownloadMsgControlAck(ByVal vno As String,
                                       ByVal vehicleColor As EnumPlateColor, ByVal result As EnumGBVideoRealVideoReqResult, ByVal subDataType As GBUpPlatformSubDataType)
            Try
                ' The message is 29 bytes: the 28-byte header (21 plate, 1 color, 2 sub-type, 4
                ' length) and then the result byte.
                Dim msg(21 + 1 + 2 + 4 + 1 - 1) As Byte
                Dim start As Integer
                Dim buffer As Byte() = ConvertStringToArray(vno, 21)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length
                msg(start) = vehicleColor
                start = start + 1

                buffer = ConvertShortToArray(subDataType)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' The body length counts only the result byte that follows.
                buffer = ConvertInt32ToArray(1)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                msg(start) = result
                start = start + 1

                BatchSendMsg(GBUpPlatFormDataType.Up_Download_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpDownloadMsgControlAck")
            End Try
        End Sub
        '7.1.3.6	回放控制应答消息
        Public Sub BatchSendUpPlayBackControlAck(ByVal vno As String,
            ByVal vehicleColor As EnumPlateColor, ByVal result As EnumGBVideoRealVideoReqResult, ByVal subDataType As GBUpPlatformSubDataType)
            Try
                ' The layout is the same as in BatchSendUpDownloadMsgControlAck, including the
                ' body length of 1. Only the message type passed to BatchSendMsg differs.
                Dim msg(21 + 1 + 2 + 4 + 1 - 1) As Byte
                Dim start As Integer
                Dim buffer As Byte() = ConvertStringToArray(vno, 21)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length
                msg(start) = vehicleColor
                start = start + 1

                buffer = ConvertShortToArray(subDataType)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertInt32ToArray(1)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                msg(start) = result
                start = start + 1

                BatchSendMsg(GBUpPlatFormDataType.Up_Playback_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpPlayBackControlAck")
            End Try
        End Sub

        '7.2.5	下载结束通知消息()
        Public Sub BatchSendUpDownLoadMsgEndInform(ByVal vno As String,
                                       ByVal vehicleColor As EnumPlateColor, ByVal result As EnumGBVideoRealVideoReqResult,
                                                   ByVal session_ID As UInt16, ByVal ftpServerIp As String, ByVal ftpServerPort As Int32, ByVal userName As String, ByVal pwd As String, ByVal filePath As String)
            Try
                ' The message is 336 bytes: the 28-byte header and a 308-byte body.
                Dim msg(21 + 1 + 2 + 4 + 308 - 1) As Byte
                Dim start As Integer
                Dim buffer As Byte() = ConvertStringToArray(vno, 21)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length
                msg(start) = vehicleColor
                start = start + 1

                buffer = ConvertShortToArray(GBUpPlatformSubDataType.Up_Download_Msg_End_Inform_video)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' The body is 1 result + 2 session + 32 IP + 2 port + 49 user + 22 password + 200
                ' path = 308. Any change to a field width must be made here, in the array size and
                ' in the matching ConvertStringToArray width.
                buffer = ConvertInt32ToArray(1 + 2 + 32 + 2 + 49 + 22 + 200)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                msg(start) = result
                start = start + 1

                buffer = ConvertShortToArray(session_ID)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' Each string is written at a fixed width, so start advances by exactly the sum
                ' above and the last copy ends on the final byte.
                buffer = ConvertStringToArray(ftpServerIp, 32)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertShortToArray(ftpServerPort)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(userName, 49)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(pwd, 22)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                buffer = ConvertStringToArray(filePath, 200)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length
                BatchSendMsg(GBUpPlatFormDataType.Up_Download_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpDownLoadMsgEndInform")
            End Try
        End Sub
        '7.2.2	下载启动应答()
        Public Sub BatchSendUpDownLoadMsgStartupAck(ByVal vno As String, ByVal vehicleColor As EnumPlateColor, ByVal result As EnumGBVideoRealVideoReqResult,
                                                   ByVal subDataType As GBUpPlatformSubDataType, session_ID As UInt16)
            Try
                ' The message is 31 bytes: the 28-byte header, the result byte and a 2-byte
                ' session ID.
                Dim msg(21 + 1 + 2 + 4 + 1 + 2 - 1) As Byte
                Dim start As Integer
                Dim buffer As Byte() = ConvertStringToArray(vno, 21)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length
                msg(start) = vehicleColor
                start = start + 1

                buffer = ConvertShortToArray(subDataType)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                ' The body length is 3: one result byte and the 2-byte session ID, which the
                ' caller passes as 0 on rejection.
                buffer = ConvertInt32ToArray(1 + 2)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                msg(start) = result
                start = start + 1

                buffer = ConvertShortToArray(session_ID)
                Array.Copy(buffer, 0, msg, start, buffer.Length)
                start = start + buffer.Length

                BatchSendMsg(GBUpPlatFormDataType.Up_Download_Msg_video, msg, mainLinkTITCP, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendUpDownLoadMsgStartupAck")
            End Try
        End Sub

    End Class

End Namespace
