' Routes each complete packet from the batch receiver of the superior-platform link by its message
' ID. Depending on the type, it parses the body, sends any acknowledgement the protocol calls for
' and raises a typed event for the application. Link-management messages read and update the
' shared mainLinkTITCP and slaveLinkTITCP fields, and later replies and ACK sends depend on those
' fields. Exchange, platform, warning, control and base messages are parsed in two stages: first
' an outer message from mc, then a body from its SubData. Types not listed go to
' BatchOtherPlatformDataType or to a transit server, and exceptions are logged, not rethrown.
Namespace GBPlatform
Partial Public Class ClassGBUPFLinkManager

    ''' <summary>
    ''' Handles RecEntirePacket. mc holds the decoded header and body, and mc.TITCP is the
    ''' connection the packet arrived on. The whole handler runs inside one Try, so a bad packet is
    ''' logged and the receiver keeps running.
    ''' </summary>
    Private Sub batchRecMsgUpPlatForm_RecEntirePacket(sender As Object, mc As MsgContentPlatform, dataRecSrc As String) Handles batchRecMsgUpPlatForm.RecEntirePacket
        ' Only the DOWN_BASE_MSG branch assigns this. If the vehicle's CarModel matches neither
        ' code list, it keeps the enum's default zero value when passed on.
        Dim _transType As TransType
        Try
            ' Passes sender to BitConverter.ToString, so this logging expects sender to hold the
            ' raw packet bytes.
            If _writeLog Then CommonDll.ClassMyLog.WriteEntry($"recdata {dataRecSrc} msgID:{mc.MsgID},msgName:{System.[Enum].GetName(GetType(GBUpPlatFormDataType), mc.MsgID)},msgbody:{BitConverter.ToString(mc.Msgbody)},entireData:{BitConverter.ToString(sender)}")

            ' Each Case handles one top-level message ID. Cases that call Exit Sub skip the
            ' per-subtype log at the end of the DOWN_EXG_MSG case.
            Select Case mc.MsgID
                Case GBUpPlatFormDataType.DOWN_CONNECT_REQ 'Batch
                    ' Checks the login against _upPlatFormLinkVerifyCode, and any reply goes out
                    ' on the connection the request came in on.
                    Dim status = Batch_Slave_Rec_Down_Connect_Req(mc, _upPlatFormLinkVerifyCode, mc.TITCP)
                    ' The slave link is remembered only when the login check returns 成功. Other
                    ' statuses are still raised to handlers.
                    If status = EnumGBDownPlatformConnectRsp.成功 Then slaveLinkTITCP = mc.TITCP
                    CommonDll.ClassMyLog.WriteEntry("收到上级平台登陆本平台的消息 " & status)
                    RaiseEvent RecDOWN_CONNECT_REQ(sender, mc, status)
                Case GBUpPlatFormDataType.DOWN_DISCONNECT_Req 'Batch
                    If Batch_Slave_Rec_Down_Disconnect_Req(mc, slaveLinkTITCP, _upPlatFormLinkVerifyCode) Then
                        ' Closes the slave socket only when it is a separate object from the main
                        ' link, so the main connection is never closed here. The next line then
                        ' makes the main link the slave link, so later slave-link replies travel
                        ' over the main connection.
                        If slaveLinkTITCP IsNot mainLinkTITCP Then DirectCast(slaveLinkTITCP, System.Net.Sockets.TcpClient).Close()
                        slaveLinkTITCP = mainLinkTITCP

                    End If
                Case GBUpPlatFormDataType.DOWN_LINKTEST_REQ 'batch
                    ' The keep-alive answer is sent on slaveLinkTITCP, which may be the main link
                    ' after a disconnect.
                    Batch_Slave_Rec_Down_LinkTest_Req(mc, slaveLinkTITCP)
                    CommonDll.ClassMyLog.WriteEntry("收到从链路连接保持请求")
                Case GBUpPlatFormDataType.DOWN_TOTAL_RECV_BACK_MSG 'batch
                    Dim strCmd As String = Batch_Slave_Rec_Down_Total_Recv_Back_Msg(mc)
                    CommonDll.ClassMyLog.WriteEntry($"DOWN_TOTAL_RECV_BACK_MSG:上级平台通知收到了：{strCmd}")

                Case GBUpPlatFormDataType.UP_CONNECT_RSP 'batch
                    ' Handles the answer to this platform's own login on the main link. The status
                    ' is always logged, but only the 成功 case raises an event; the resource-busy
                    ' case and all other statuses are log-only.
                    Dim status As EnumGBUpPlatformLinkConnectStatus = Batch_Rec_UP_CONNECT_RSP(mc, _upPlatFormLinkVerifyCode)
                    CommonDll.ClassMyLog.WriteEntry($"连接HN上级平台：{System.[Enum].GetName(GetType(EnumGBUpPlatformLinkConnectStatus), status)}")
                    Select Case status
                        Case EnumGBUpPlatformLinkConnectStatus.成功
                            RaiseEvent RecUP_CONNECT_RSP_OK(sender, mc)

                        Case EnumGBUpPlatformLinkConnectStatus.资源紧张_稍后再连接或已占用

                    End Select


                ' The actual disconnect is left to whoever handles RecUP_DISCONNECT_RSP.
                Case GBUpPlatFormDataType.UP_DISCONNECT_RSP
                    CommonDll.ClassMyLog.WriteEntry("收到上级平台断开确认，开始断开")
                    RaiseEvent RecUP_DISCONNECT_RSP(sender, mc)

                Case GBUpPlatFormDataType.UP_LINKTEST_RSP
                    Batch_Rec_Up_LinkTest_Rsp(mc)
                    CommonDll.ClassMyLog.WriteEntry("收到主链路连接保持应答hn" & Now.ToString)

                Case GBUpPlatFormDataType.DOWN_DISCONNECT_INFORM 'Batch.下级平台通知上级平台即将断开从链路
                    ' All listed statuses fall through to the log call; none of them changes link
                    ' state here.
                    Dim status = Batch_Rec_Down_Disconnect_Inform(mc)
                    Select Case status
                        Case EnumGBDownPlatformDisconnectInform.上级平台客户端与下级平台服务端断开
                        Case EnumGBDownPlatformDisconnectInform.其它原因
                        Case EnumGBDownPlatformDisconnectInform.无法连接下级平台指定的服务IP和端口
                    End Select
                    CommonDll.ClassMyLog.WriteEntry(System.Enum.GetName(GetType(EnumGBDownPlatformDisconnectInform), status))
                Case GBUpPlatFormDataType.DOWN_CLOSELINK_INFORM
                    ' Receives both link references, so the called method can act on either
                    ' connection.
                    Batch_Rec_Down_CloseLink_Inform(mc, mainLinkTITCP, slaveLinkTITCP)


                Case GBUpPlatFormDataType.DOWN_EXG_MSG
                    Dim dat As ClassGBPlatformExgMsg = New ClassGBPlatformExgMsg
                    ' If the outer exchange message fails to parse, the handler returns without
                    ' logging or raising any event.
                    If Not dat.FromBytes(mc) Then
                        Exit Sub
                    End If

                    Dim strShow As System.Text.StringBuilder
                    strShow = New System.Text.StringBuilder

                    Select Case dat.SubDataType
                        ' A location record that fails to parse raises no event; strShow stays
                        ' empty and only the header is logged.
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_CAR_LOCATION
                            Dim msgData = New ClassGBPlatformGNSSData
                            If msgData.FromBytes(dat.SubData, 0) Then

                                RaiseEvent RecDOWN_EXG_MSG_CAR_LOCATION(sender, mc, dat, msgData)
                                strShow.AppendFormat($"交换车辆定位信息{msgData.ToString()}")
                            End If
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_HISTORY_ARCOSSAREA
                            Dim sum As Integer
                            Dim i As Integer = 0

                            ' The first SubData byte is the record count, so at most 255 records
                            ' are read. Records are taken as 36-byte blocks starting after that
                            ' byte, e.g. a count of 2 reads offsets 1 and 37.
                            sum = dat.SubData(i)
                            i = i + 1
                            Dim list = New List(Of ClassGBPlatformGNSSData)
                            For s = 0 To sum - 1
                                Dim msgData = New ClassGBPlatformGNSSData
                                ' A record that fails to parse is skipped. The event still fires
                                ' with the shorter list, while the log below reports the count
                                ' from the header, not list.Count.
                                If msgData.FromBytes(dat.SubData, s * 36 + i) Then
                                    list.Add(msgData)
                                End If
                            Next
                            RaiseEvent RecDOWN_EXG_MSG_HISTORY_ARCOSSAREA(sender, mc, dat, list)
                            strShow.AppendFormat($"车辆定位信息交换补发，共{sum}条")
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_APPLY_HISGNSSDATA_ACK
                            Dim result As EnumGBDownPlatformExgMsgApplyHISGNSSDATAACK
                            ' The first SubData byte is converted straight to the enum value.
                            result = dat.SubData(0)
                            RaiseEvent RecDOWN_EXG_MSG_APPLY_HISGNSSDATA_ACK(sender, mc, dat, result)
                            strShow.AppendFormat($"补发车辆定位信息应答,原因{System.[Enum].GetName(GetType(EnumGBDownPlatformExgMsgApplyHISGNSSDATAACK), result)}")

                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_CAR_INFO   '2.10 下发静态信息
                            Dim info As New ClassGBPlatformTrackVehicleInfo
                            ' Tries the track vehicle layout first. If that parse fails, the body
                            ' is read as a bus vehicle, whose parse result is not checked, and the
                            ' bus event is raised regardless.
                            If info.FromBytes(dat.SubData) Then
                                RaiseEvent RecDOWN_EXG_MSG_CAR_INFOTrack(sender, mc, dat, info)
                                strShow.AppendFormat("交换车辆静态信息track{0}", info.ToString(info))
                            Else
                                Dim info2 As New ClassGBPlatformBusVehicleInfo
                                info2.FromBytes(dat.SubData)
                                RaiseEvent RecDOWN_EXG_MSG_CAR_INFOBus(sender, mc, dat, info2)
                                strShow.AppendFormat("交换车辆静态信息bus{0}", info2.ToString)
                            End If
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_RETURN_STARTUP  '2.11 发起车辆定位信息交换请求
                            Dim reason As EnumGBDownPlatformExgMsgReturnStartUPReason
                            reason = dat.SubData(0)
                            ' The ACK goes back on the arrival connection, and it is sent before
                            ' handlers see the event.
                            Batch_Send_UP_EXG_MSG_RETURN_STARTUP_ACK(dat.VehicleNo, dat.CarColor, mc.TITCP, False)

                            RaiseEvent RecDOWN_EXG_MSG_RETURN_STARTUP(sender, mc, dat, reason)
                            strShow.AppendFormat($"启动车辆定位信息交换请求,原因{System.[Enum].GetName(GetType(EnumGBDownPlatformExgMsgReturnStartUPReason), reason)}")
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_RETURN_END  '2.15	结束车辆定位信息交换通知
                            Dim reason As EnumGBDownPlatformExgMsgReturnEndReason
                            reason = dat.SubData(0)
                            ' Same order as the startup case: ACK on mc.TITCP first, then the
                            ' event.
                            Batch_Send_UP_EXG_MSG_RETURN_End_ACK(dat.VehicleNo, dat.CarColor, mc.TITCP, False)

                            RaiseEvent RecDOWN_EXG_MSG_RETURN_END(sender, mc, dat, reason)
                            strShow.AppendFormat($"结束车辆定位信息交换请求,原因{System.[Enum].GetName(GetType(EnumGBDownPlatformExgMsgReturnEndReason), reason)}")
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACK
                            Dim reason As EnumGBDownPlatformExgMsgApplyForMonitorStartUpACK
                            reason = dat.SubData(0)
                            RaiseEvent RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACK(sender, mc, dat, reason)
                            strShow.AppendFormat($"申请交换指定车辆定位信息应答,原因{System.[Enum].GetName(GetType(EnumGBDownPlatformExgMsgApplyForMonitorStartUpACK), reason)}")

                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACK
                            Dim reason As EnumGBDownPlatformExgMsgApplyForMonitorEndACK
                            reason = dat.SubData(0)
                            RaiseEvent RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACK(sender, mc, dat, reason)
                            strShow.AppendFormat($"取消交换指定车辆定位信息应答,原因{System.[Enum].GetName(GetType(EnumGBDownPlatformExgMsgApplyForMonitorEndACK), reason)}")
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_REPORT_DRIVER_INFO
                            ' Answers only for vehicles found in _vehicleInfoHash. An unknown
                            ' vehicle gets no reply, and this subtype raises no event.
                            Dim v As ClassVehicleInfo = GetVehicleInfoByVno(dat.VehicleNo, _vehicleInfoHash)
                            If v IsNot Nothing Then
                                CommonDll.ClassMyLog.WriteEntry($"收到上报车辆驾驶员身份识别信息请求,extMsg:{dat.ToString()}, v.CarColor:{v.CarColor}, v.Owner:{v.Owner}, v.OwnerId:{v.OwnerId}")
                                ' The two empty strings fill the last two text fields of the
                                ' driver ACK.
                                Batch_Send_UP_EXG_MSG_REPORT_DRIVER_INFO_ACK(dat.VehicleNo, v.CarColor, mc.TITCP, v.Owner, v.OwnerId, "", "", False)
                            End If
                        Case GBUpPlatformSubDataType.DOWN_EXG_MSG_TAKE_EWAYBILL_REQ
                            Dim v As ClassVehicleInfo = GetVehicleInfoByVno(dat.VehicleNo, _vehicleInfoHash)
                            If v IsNot Nothing Then
                                ' Replies with an empty string for the text field, and only for
                                ' vehicles known locally.
                                Batch_Send_UP_EXG_MSG_TAKE_EWAYBILL_ACK(dat.VehicleNo, v.CarColor, mc.TITCP, "", False)
                            End If
                    End Select

                    ' Runs for every DOWN_EXG_MSG subtype that gets here. For subtypes that add
                    ' nothing to strShow, only dat.ToString is written.
                    If _writeLog Then CommonDll.ClassMyLog.WriteEntry(dat.ToString & strShow.ToString)
                Case GBUpPlatFormDataType.DOWN_PLATFORM_MSG
                    Dim dat As ClassGBPlatFormMsg = New ClassGBPlatFormMsg
                    If Not dat.FromBytes(mc) Then
                        Exit Sub
                    End If
                    Select Case dat.SubDataType
                        Case GBUpPlatformSubDataType.DOWN_PLATFORM_MSG_POST_QUERY_REQ
                            ' Logs the raw bytes before the body is parsed, so even requests
                            ' dropped below leave a trace.
                            CommonDll.ClassMyLog.WriteEntry($"收到巡检信息：内容：{System.BitConverter.ToString(dat.SubData)}")
                            Dim bodyObj As New ClassGBPlatFormMsgBody
                            If Not bodyObj.FromBytes(dat.SubData) Then
                                Exit Sub
                            End If
                            ' Without _systemUserinfo the request is dropped after parsing, with
                            ' no event and no reply.
                            If _systemUserinfo Is Nothing Then
                                Exit Sub
                            End If

                            Dim info = bodyObj.Info
                            ' These three replacements remove ASCII commas, semicolons and tildes
                            ' from the text before it is stored in ClassSendMsg.
                            info = info.Replace(",", "，")
                            info = info.Replace(";", "；")
                            info = info.Replace("~", "-")


                            CommonDll.ClassMyLog.WriteEntry($"收到巡检信息：ID:{bodyObj.InfoID}，长度：{bodyObj.InfoLen}，内容：{info}")

                            Dim obj2 As ClassSendMsg = New ClassSendMsg
                            obj2.MyProtocolNo = AckInfo.postquery
                            obj2.MyRecDate = Now
                            ' ClassSendMsg fields are reused here: MyRemoteHostIP carries the text
                            ' and MyRemotePort carries InfoID.
                            obj2.MyRemoteHostIP = info
                            obj2.MyRemotePort = bodyObj.InfoID
                            RaiseEvent RecDOWN_PLATFORM_MSG_POST_QUERY_REQ(sender, mc, obj2, bodyObj)
                        Case GBUpPlatformSubDataType.DOWN_PLATFORM_MSG_INFO_REQ  'Batch.下发平台报文请求
                            CommonDll.ClassMyLog.WriteEntry($"收到报文信息：内容：{System.BitConverter.ToString(dat.SubData)}")
                            Dim bodyObj As New ClassGBPlatFormMsgBody
                            If Not bodyObj.FromBytes(dat.SubData) Then
                                Exit Sub
                            End If

                            If _systemUserinfo Is Nothing Then
                                Exit Sub
                            End If
                            Dim info = bodyObj.Info
                            info = info.Replace(",", "，")
                            info = info.Replace(";", "；")
                            info = info.Replace("~", "-")

                            CommonDll.ClassMyLog.WriteEntry($"收到报文信息：ID:{bodyObj.InfoID}，长度：{bodyObj.InfoLen}，内容：{info}")

                            Dim obj2 As ClassSendMsg = New ClassSendMsg
                            ' Uses the same AckInfo.postquery protocol number as the post-query
                            ' case, so receivers cannot tell the two apart by MyProtocolNo.
                            obj2.MyProtocolNo = AckInfo.postquery
                            obj2.MyRecDate = Now

                            obj2.MyRemoteHostIP = info
                            obj2.MyRemotePort = bodyObj.InfoID
                            RaiseEvent RecDOWN_PLATFORM_MSG_INFO_REQ(sender, mc, obj2, bodyObj)
                            ' The acknowledgement goes out on mainLinkTITCP, not the arrival
                            ' connection, and only after handlers return. It is skipped whenever
                            ' either early Exit Sub above was taken.
                            Batch_Send_Up_PlatForm_Msg_Info_Ack(mainLinkTITCP, bodyObj.InfoID)
                    End Select
                    'Batch.下级平台报警信息
                Case GBUpPlatFormDataType.DOWN_WARN_MSG
                    Dim dat As ClassGBPlatformExgMsg = New ClassGBPlatformExgMsg
                    ' Returns without logging or raising an event if the warning header fails to
                    ' parse.
                    If dat.FromBytes(mc) = False Then Exit Sub
                    Select Case dat.SubDataType
                        'Batch.
                        Case GBUpPlatformSubDataType.Down_WARN_MSG_EXG_INFORM, GBUpPlatformSubDataType.Down_WARN_MSG_INFORM_TIPS
                            ' Both subtypes share one body parser and one text builder. Which
                            ' event fires is decided again from SubDataType below.
                            Dim bodyObj As New ClassGBPlatformAlermMsgBasic
                            ' Exit Select leaves the subtype Select, so a bad body ends handling
                            ' of this packet silently.
                            If bodyObj.FromBytes(dat.SubData) = False Then Exit Select
                            With bodyObj
                                Dim info = $"报警预警信息--车牌号：{dat.VehicleNo}信息来源：{ .WarnSrc}，报警类型：{System.[Enum].GetName(GetType(EnumGBAlarm), .WarnType)}，报警时间：{ .AlertDate}，报警内容：{ .WarnContent}，回复时请以报警开头"
                                If _systemUserinfo IsNot Nothing Then
                                    info = info.Replace(",", "，")
                                    info = info.Replace(";", "；")
                                    info = info.Replace("~", "-")

                                    Dim obj = New ClassSendMsg
                                    obj.MyProtocolNo = AckInfo.postquery
                                    obj.MyRecDate = Now

                                    obj.MyRemoteHostIP = info
                                    ' Exchange and tip warnings carry no ID, so MyRemotePort is
                                    ' set to 0.
                                    obj.MyRemotePort = 0
                                    If dat.SubDataType = GBUpPlatformSubDataType.Down_WARN_MSG_EXG_INFORM Then RaiseEvent RecDown_WARN_MSG_EXG_INFORM(sender, mc, obj)
                                    If dat.SubDataType = GBUpPlatformSubDataType.Down_WARN_MSG_INFORM_TIPS Then RaiseEvent RecDown_WARN_MSG_INFORM_TIPS(sender, mc, obj)
                                End If

                            End With
                        Case GBUpPlatformSubDataType.Down_WARN_MSG_URGE_TODO_REQ
                            Dim bodyObj As New ClassGBPlatformAlermMsgREQ
                            If bodyObj.FromBytes(dat.SubData) = False Then Exit Select
                            With bodyObj
                                ' The text uses the Vno parsed from the body. Vno is overwritten
                                ' with the header's VehicleNo only afterwards, just before the
                                ' event.
                                Dim info = $"报警督办信息--车牌号：{bodyObj.Vno}信息来源：{ .WarnSrc}，报警类型：{System.[Enum].GetName(GetType(EnumGBAlarm), .WarnType)}，报警时间：{ .AlertDate}，督办ID:{ .SupervisionID}，截止时间：{ .SupervisionEndTime}，级别：{System.[Enum].GetName(GetType(EnumGBPlatformSuperVisionLevel), .supervisionLevel)}，督办人：{ .supervisor}，电话：{ .supervisorTel}，电子邮件：{ .supervisorEmail}，回复时请以报警开头"
                                If _systemUserinfo IsNot Nothing Then
                                    info = info.Replace(",", "，")
                                    info = info.Replace(";", "；")
                                    info = info.Replace("~", "-")

                                    Dim obj2 As ClassSendMsg = New ClassSendMsg
                                    obj2.MyProtocolNo = AckInfo.postquery
                                    obj2.MyRecDate = Now
                                    obj2.MyRemoteHostIP = info
                                    ' The supervision ID goes in MyRemotePort, the same slot the
                                    ' platform-message cases use for InfoID.
                                    obj2.MyRemotePort = .SupervisionID
                                    bodyObj.Vno = dat.VehicleNo
                                    RaiseEvent RecDown_WARN_MSG_URGE_TODO_REQ(sender, mc, obj2, bodyObj)
                                End If

                            End With

                    End Select
                Case GBUpPlatFormDataType.DOWN_CTRL_MSG
                    ' This inner Try logs failures under a tag specific to this message type, not
                    ' the outer handler's tag.
                    Try
                        ' Written whether or not _writeLog is set.
                        CommonDll.ClassMyLog.WriteEntry("收到拍照请求--" & BitConverter.ToString(mc.Msgbody))
                        Dim dat As ClassGBPlatformExgMsg = New ClassGBPlatformExgMsg
                        If Not dat.FromBytes(mc) Then
                            Exit Sub
                        End If
                        RaiseEvent RecDOWN_CTRL_MSG(sender, mc, dat)

                    Catch ex As Exception
                        CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DOWN_CTRL_MSG_Slave")
                    End Try
                Case GBUpPlatFormDataType.DOWN_BASE_MSG
                    Try
                        Dim dat As ClassGBPlatformExgMsg = New ClassGBPlatformExgMsg
                        ' No inner Select is open yet, so this Exit Select leaves the message-ID
                        ' Select and ends handling of the packet.
                        If dat.FromBytes(mc) = False Then Exit Select
                        Select Case dat.SubDataType
                            Case GBUpPlatformSubDataType.DOWN_BASE_MSG_VEHICLE_ADDED
                                ' Leading and trailing spaces are trimmed from the plate before
                                ' the lookup against _vehicleInfoHash.
                                Dim vno = Trim(dat.VehicleNo)
                                Dim veh = GetVehicleInfoByVno(vno, _vehicleInfoHash)
                                If veh IsNot Nothing Then
                                    Dim statusInfo As String
                                    ' Maps the listed CarModel codes to passenger or freight
                                    ' transport. Other codes leave _transType unchanged.
                                    Select Case veh.CarModel
                                        Case "11", "15", "10", "13", "12", "16"
                                            _transType = TransType.道路旅客运输
                                        Case "32", "21", "37", "31", "20", "36", "34", "30", "22", "23"
                                            _transType = TransType.道路货物运输
                                    End Select
                                    ' The CType to UInt32 throws if vehiclesn is out of range, and
                                    ' the catch below logs it as a DOWN_BASE_MSG failure.
                                    statusInfo = ConvertVehicleStatusInfoToString(veh.VehicleNO, veh.CarColor, veh.CarModel, _transType, veh.Yzbm, CType(veh.vehiclesn, UInt32), veh.GongSi, veh.OwnerMobileTelephone)
                                    ' The added-vehicle ACK is always sent on mainLinkTITCP.
                                    Batch_Send_Up_Base_Msg_Added_ACK(veh.VehicleNO, veh.CarColor, statusInfo, mainLinkTITCP)
                                Else
                                    ' Logs the plate, colour and lookup-table size so a failed
                                    ' lookup can be traced.
                                    CommonDll.ClassMyLog.WriteEntry("没有找到车辆：" & vno & "--" & dat.CarColor & "count:" & _vehicleInfoHash.Count)
                                End If
                            Case Else

                        End Select
                    Catch ex As Exception
                        CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GBUpPlatFormDataType.DOWN_BASE_MSG-slave")
                    End Try

                ' These IDs are messages sent upward, so receiving one is ignored.
                Case GBUpPlatFormDataType.UP_DISCONNECT_INFOR, GBUpPlatFormDataType.UP_EXG_MSG,
                    GBUpPlatFormDataType.UP_CTRL_MSG
                    Exit Sub
                Case Else
                    ' With transit video off, other types are handled locally; with it on, they
                    ' are only raised for forwarding to the transit server.
                    If Not _isTransitVideoEnabled Then
                        BatchOtherPlatformDataType(sender, mc)
                    Else
                        RaiseEvent RecDown_NeedSendToTransitServer(sender, mc)
                    End If
            End Select
        Catch ex As Exception
            ' Catches anything not handled by the per-case Try blocks, so no exception reaches the
            ' receiver that raised the event.
            CommonDll.ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "BatchRecSlaveMsg_RecEntirePacket")
        End Try
    End Sub

End Class

End Namespace
