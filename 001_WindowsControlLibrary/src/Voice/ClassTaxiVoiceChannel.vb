' Manages one voice channel shared by a set of logged-in terminals. It grants and revokes the
' right to talk, both an ordinary floor and a separate forced-talk floor, relays voice and command
' data to member terminals, and records the current talker's audio. ReqSpeaking or ForceSpeak
' claims a floor, resets the recording and starts a one-second timer. SendVoice then accepts
' packets only from the floor holder, forwards them, appends their payload to speakData and
' refreshes lastSpeakingDateValue. EndSpeaking, EndForceSpeak and the timer's timeout, which fires
' when no packet arrives for over three seconds, raise SpeakOverEvent with the talker, times and
' recorded bytes. The SendVoiceMsg methods wrap payloads in a 126…127 frame and fan them out to
' members from terminalManager, chosen by terminal ID, zone, load state or an excluded socket.
Imports CommonDll
Imports NetLibrary

Namespace Voice
    <Serializable()> Public Class ClassTaxiVoiceChannel


        ''' <summary>
        ''' The channel starts with the requesting terminal as its member and with no floor held.
        ''' speakData is emptied and both timestamps are set to now, but the timer only starts once
        ''' a floor is granted.
        ''' </summary>
        Public Sub New(channelId As Byte, tid As String, itcp As TITCP, isWriteLog As Boolean)
            ' ChannelID is set before AddTerminal because AddTerminal reads it to apply its
            ' channel-9 size cap.
            Me.ChannelID = channelId
            Me.AddTerminal(tid, itcp) ' 插入本次请求的tid
            Me.isSpeakingValue = False
            Me.lastSpeakingDateValue = Now
            Me.speakingTerminalValue = String.Empty
            ' ReDim Preserve to upper bound -1 replaces the one-byte initial array with an empty
            ' one, so recording starts at zero bytes.
            ReDim Preserve Me.speakData(-1)
            Me.SpeakBeginTime = Now
            Me.isWriteLog = isWriteLog
        End Sub

        ''' <summary>
        ''' A repeating one-second check, started by ReqSpeaking and ForceSpeak. No shown code stops
        ''' it, so after a floor is released, later ticks find nothing held and do nothing. Because
        ''' it is NonSerialized, it is not carried through binary serialization.
        ''' </summary>
        <NonSerialized()> Private WithEvents chkIsSpeakingTimer As New Timers.Timer

        ''' <summary>
        ''' Start of the current talk. It is reset whenever a floor is granted and is reported as
        ''' startTime in SpeakOverEvent.
        ''' </summary>
        Private speakBeginTimeValue As Date = Now
        Public Property SpeakBeginTime() As Date
            Get
                Return Me.speakBeginTimeValue
            End Get
            Set(ByVal value As Date)
                Me.speakBeginTimeValue = value
            End Set
        End Property

        ''' <summary>
        ''' Grants the forced-talk floor to forceSpeakTid even while an ordinary talk is running;
        ''' only a second concurrent forced talk is refused. The recording and both timestamps
        ''' restart for the forced talker. No SpeakOverEvent is raised for any ordinary talker who
        ''' is displaced.
        ''' </summary>
        Public Function ForceSpeak(forceSpeakTid As String, emptyData() As Byte,
                                   writeFile As Boolean, targetTerminal As String) As EnumVoiceCmdResult
            Try
                SyncLock Me
                If IsForceSpeak Then
                    Return EnumVoiceCmdResult.失败_当前有人在强插
                End If
                If Me.IsSpeaking Then
                    ' The ordinary floor is cleared inside the match, so it is released only when
                    ' targetTerminal is a current member. If no member matches, the ordinary floor
                    ' stays held alongside the force, and the matched member gets a 强制断开
                    ' acknowledgement.
                    For Each ti As ClassTerminalLoginInfo In Me.terminalManager.GetTerminalList
                        If ti.terminalID = targetTerminal Then
                            SendAckCmd(EnumVoiceCmd.强制断开, EnumVoiceCmdResult.成功, emptyData, ti.ITcp, writeFile, targetTerminal)
                            Me.isSpeakingValue = False
                            Me.speakingTerminalValue = ""
                        End If
                    Next
                End If
                Me.forceManValue = forceSpeakTid
                Me.isForceSpeakValue = True
                ' Restarting speakData and lastSpeakingDateValue gives the forced talker a fresh
                ' recording and a full timeout window. Without the timestamp reset, the timer
                ' could end the force on its first tick if the channel had been quiet.
                ReDim Preserve Me.speakData(-1)
                Me.SpeakBeginTime = Now
                Me.lastSpeakingDateValue = Now
                With Me.chkIsSpeakingTimer
                    .Interval = 1000
                    .Start()
                End With
                Return EnumVoiceCmdResult.成功
                End SyncLock
            Catch ex As Exception
                ' Any exception inside the lock is logged and the call reports 失败. State changed
                ' before the throw is not rolled back.
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ForceSpeak")
            End Try
            Return EnumVoiceCmdResult.失败
        End Function

        ''' <summary>
        ''' Only the current ForceMan can end a forced talk. Anyone else, or a call when no force is
        ''' active, gets 失败_您未在通话无法结束. On success it raises SpeakOverEvent with the recording and
        ''' then RemoveTimeOutForceSpeaker, the same pair the timer raises on timeout, before
        ''' clearing the force state.
        ''' </summary>
        Public Function EndForceSpeak(forceSpeakTid As String) As EnumVoiceCmdResult
            Try
                SyncLock Me
                If Not Me.IsForceSpeak Then
                    Return EnumVoiceCmdResult.失败_您未在通话无法结束
                End If
                If Me.ForceMan <> forceSpeakTid Then
                    Return EnumVoiceCmdResult.失败_您未在通话无法结束
                End If

                If Me.ForceMan = forceSpeakTid Then
                    ' Both events are raised while the channel lock is held and run synchronously
                    ' on this thread, so handlers still see the force set. The speakData array
                    ' handed out is never altered afterwards, because every later resize or reset
                    ' allocates a new array.
                    RaiseEvent SpeakOverEvent(Me, Me.ForceMan, Me.ChannelID, Me.SpeakBeginTime, Now, Me.speakData)
                    RaiseEvent RemoveTimeOutForceSpeaker(Me, forceSpeakTid, Me.ChannelID)
                    Me.isForceSpeakValue = False
                    Me.forceManValue = ""
                    Return EnumVoiceCmdResult.成功
                End If
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "EndForceSpeak")
            End Try
            Return EnumVoiceCmdResult.失败
        End Function

        ''' <summary>
        ''' Terminal ID holding the forced-talk floor. It is Nothing before any force and empty
        ''' after one ends.
        ''' </summary>
        Private forceManValue As String
        Public ReadOnly Property ForceMan() As String
            Get
                Return Me.forceManValue
            End Get
        End Property

        ''' <summary>
        ''' Set by ForceSpeak and cleared by EndForceSpeak or the timer timeout. While it is set,
        ''' ReqSpeaking refuses everyone, and SendVoice and the srcTid-based send methods drop
        ''' traffic from anyone but ForceMan.
        ''' </summary>
        Private isForceSpeakValue As Boolean
        Public ReadOnly Property IsForceSpeak() As Boolean
            Get
                Return Me.isForceSpeakValue
            End Get
        End Property

        ''' <summary>
        ''' Channel 9 gets a membership cap and a take-over rule in AddTerminal and ReqSpeaking.
        ''' Channel 255 is never forwarded by SendVoice or SendVoiceForListen.
        ''' </summary>
        Private channelIDValue As Byte
        Public Property ChannelID() As Byte
            Get
                Return Me.channelIDValue
            End Get
            Set(ByVal value As Byte)
                Me.channelIDValue = value
            End Set
        End Property

        ''' <summary>
        ''' Controls the floor-rejection and grant log lines in SendVoice and ReqSpeaking; the send
        ''' methods take their own writeLog argument for per-packet logging.
        ''' </summary>
        Private isWriteLogValue As Boolean
        Public Property isWriteLog() As Boolean
            Get
                Return Me.isWriteLogValue
            End Get
            Set(ByVal value As Boolean)
                Me.isWriteLogValue = value
            End Set
        End Property

        ''' <summary>
        ''' Frames voiceData and sends it to every connected member except the one whose socket
        ''' handle matches excludeTcp; in single-test mode every connected member receives it. This
        ''' overload applies no forced-talk gate and caches nothing.
        ''' </summary>
        Public Sub SendVoiceMsgToAll(voiceData() As Byte, excludeTcp As TITCP,
                                     isSingleTest As Boolean,
                                writeLog As Boolean,
                                srcData() As Byte,
                                cmd As EnumVoiceCmd,
                                rst As EnumVoiceCmdResult)
            Try
                ' The frame is 6 bytes longer than the payload: start byte 126, cmd, rst, a
                ' two-byte length, the payload, then end byte 127. For a 10-byte voiceData the
                ' array has 16 bytes: index 0 is 126, 1 is cmd, 2 is rst, 3-4 hold the length 10,
                ' 5-14 hold the payload and 15 is 127.
                Dim packetData(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
                Dim ci As Integer = 0
                packetData(ci) = 126
                ci += 1
                packetData(ci) = cmd
                ci += 1
                packetData(ci) = rst
                ci += 1
                ' The length field is a UShort, so a payload above 65535 bytes fails CUShort with
                ' an overflow and lands in the Catch before anything is sent.
                Dim lengthArray() As Byte = NetLibrary.ModulePacket.ConvertShortToArray(CUShort(voiceData.Length))
                Array.Copy(lengthArray, 0, packetData, ci, lengthArray.Length)
                ci += lengthArray.Length

                ' 语音
                Array.Copy(voiceData, 0, packetData, ci, voiceData.Length)
                ci += voiceData.Length

                packetData(ci) = 127

                Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList
                If terminalLoginInfoList IsNot Nothing Then
                    For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                        If isSingleTest Then
                            If ti.ITcp.Connected Then ti.ITcp.Send(packetData)
                        Else
                            ' excludeTcp is matched by socketHandle rather than by reference. A
                            ' Nothing excludeTcp makes this line throw on the first member, so
                            ' outside single-test mode nothing is sent and the error is only
                            ' logged.
                            If ti.ITcp.socketHandle <> excludeTcp.socketHandle Then
                                If ti.ITcp.Connected Then ti.ITcp.Send(packetData)
                            End If
                        End If
                    Next
                End If

                ' The log shows the full frame in hex and is written after all sends.
                If writeLog Then
                    ClassMyLog.WriteEntry("SendVoiceMsgToAllTcp:" & BitConverter.ToString(packetData))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToAllTcp")
            End Try
        End Sub

        ''' <summary>
        ''' Frames voiceData and sends it to members chosen by cmd. 非语音叫车下发 goes only to IDs in
        ''' sendTidList; every other command is routed by the caller's pressed key, the PinChe and
        ''' zone lists, and the company's load-state rule. Each frame actually written in non-test
        ''' mode is also added to sendCache with callindex.
        ''' </summary>
        Public Sub SendVoiceMsgToAll(voiceData() As Byte,
                                     srcTid As String,
                                     isSingleTest As Boolean,
                                     writeLog As Boolean,
                                     srcData() As Byte,
                                     cmd As EnumVoiceCmd,
                                     rst As EnumVoiceCmdResult,
                                     sendCache As ClassTaxiVoiceSendCache, sendTidList As List(Of String), positionHash As Hashtable, companyInfo As ClassTaxiCompanyInfo, cvc As ClassTaxiCallVoiceChannel, zonesTerminalsManager As ClassZonesTerminalsManager, callindex As UShort)
            Try
                ' The gate applies only when ForceMan is non-empty, so a force with an empty
                ' ForceMan lets every source through.
                If Me.IsForceSpeak Then
                    If Me.ForceMan.Length > 0 _
                    And srcTid <> Me.ForceMan Then
                        Return
                    End If
                End If

                ' Same 126, cmd, rst, length, payload, 127 frame as the other overload, e.g. 16
                ' bytes for a 10-byte payload.
                Dim packetData(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
                Dim ci As Integer = 0
                packetData(ci) = 126
                ci += 1
                packetData(ci) = cmd
                ci += 1
                packetData(ci) = rst
                ci += 1
                Dim lenArray() As Byte = NetLibrary.ModulePacket.ConvertShortToArray(CUShort(voiceData.Length))
                Array.Copy(lenArray, 0, packetData, ci, lenArray.Length)
                ci += lenArray.Length

                Array.Copy(voiceData, 0, packetData, ci, voiceData.Length)
                ci += voiceData.Length

                packetData(ci) = 127
                Select Case cmd
                    Case EnumVoiceCmd.非语音叫车下发
                        Dim tidStr As New Text.StringBuilder
                        ' sendTidList must not be Nothing here, or the loop throws into the Catch.
                        ' Its IDs are joined with trailing commas only for the log, e.g. A1 and B2
                        ' give "A1,B2,".
                        For Each tid As String In sendTidList
                            tidStr.Append(tid + ",")
                        Next

                        Dim resultStr As New Text.StringBuilder
                        resultStr.AppendLine($"非语音叫车下发,共{sendTidList.Count}个需要发送，tidStr:{tidStr.ToString()},{NameOf(callindex)}:{callindex}")

                        Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList
                        If terminalLoginInfoList IsNot Nothing Then
                            For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                                If isSingleTest Then
                                    If ti.ITcp.Connected Then ti.ITcp.Send(packetData)
                                Else
                                    ' A member receives the frame only if it is not the source and
                                    ' appears in sendTidList. In single-test mode every connected
                                    ' member, including the source, receives it and nothing is
                                    ' cached.
                                    If ti.terminalID <> srcTid And sendTidList.IndexOf(ti.terminalID) <> -1 Then
                                        If ti.ITcp.Connected Then
                                            ti.ITcp.Send(packetData)
                                            ' Only frames written to a connected socket are
                                            ' cached; offline members are just noted in the log.
                                            sendCache.Add(packetData, cmd, ti.terminalID, ti.ITcp, callindex)
                                            resultStr.AppendLine($"给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)},{NameOf(callindex)}:{callindex}")
                                        Else
                                            resultStr.AppendLine($"终端不在线，给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)},{NameOf(callindex)}:{callindex}")
                                        End If
                                    Else
                                        If ti.terminalID = srcTid Then
                                            resultStr.AppendLine($"源终端与目的终端相同，不发送数据。给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)},{NameOf(callindex)}:{callindex}")
                                        Else
                                            resultStr.AppendLine($"sendTidList不包含{ti.terminalID}，不发送数据。给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)},{NameOf(callindex)}:{callindex}")
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            resultStr.AppendLine($"非语音叫车下发,车辆列表不存在，不发送数据。给{""}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)},{NameOf(callindex)}:{callindex}")
                        End If

                        ' This branch gathers its whole log in resultStr and writes it once, and
                        ' only when writeLog is set.
                        If writeLog Then
                            ClassMyLog.WriteEntry(resultStr.ToString())
                        End If
                    Case Else
                        ' Starts from every member. The key-press and PinChe filters below narrow
                        ' this list before the load-state filter and the source check run.
                        Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList

                        Dim sb As New Text.StringBuilder
                        If cvc.pressKey <> -1 Then
                            '有按键的话就给该拼车区域内的车辆发
                            sb.AppendLine($"判断出了按键,srcTid:{srcTid}, companyID:{companyInfo.companyID}, companyName:{companyInfo.companyName}, cvc.pressKey:{cvc.pressKey}")
                        End If
                        Dim sendedToPinChe As Boolean = False

                        ' Only digit keys select a zone. The character code is turned back into
                        ' its digit, so pressKey 51 ('3') gives zoneindex 3; codes outside 48-57
                        ' skip zone routing entirely.
                        If cvc.pressKey <> -1 And cvc.pressKey >= Asc("0") And cvc.pressKey <= Asc("9") Then
                            Dim zoneindex As Integer = Val(Chr(cvc.pressKey))
                            ' Standby PinChe vehicles in the zone are preferred; if there are
                            ' none, every vehicle in the zone is used. If both lists are empty,
                            ' the member list stays unfiltered and sendedToPinChe stays False, so
                            ' the broadcast falls through to the non-zone path.
                            Dim zonesTids As List(Of String) = zonesTerminalsManager.GetPinCheVehiclesByZoneIndexOnlyStandby(zoneindex)
                            If zonesTids Is Nothing OrElse zonesTids.Count = 0 Then
                                sb.AppendLine($"没有拼车的")
                                zonesTids = zonesTerminalsManager.GetZoneVehiclesByZoneIndex(zoneindex)
                            Else
                                sb.AppendLine($"有拼车的，数量为:{zonesTids.Count}")
                            End If

                            If zonesTids IsNot Nothing AndAlso zonesTids.Count > 0 Then
                                sendedToPinChe = True
                                ' The Select is an identity projection; the Where keeps members
                                ' whose ID is in zonesTids. Zone IDs with no logged-in member are
                                ' therefore simply not reached.
                                terminalLoginInfoList = terminalLoginInfoList.Select(Function(ti) ti).Where(Function(ti) zonesTids.IndexOf(ti.terminalID) <> -1).ToList()
                                Dim tidsStr As String = ""
                                For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                                    tidsStr += "," + ti.terminalID
                                Next
                                sb.AppendLine($"给区域:{zoneindex}内的列表发送：{tidsStr}")
                            Else
                                sb.AppendLine($"区域内终端列表为空:{zoneindex}")
                            End If
                            ' The zone log is written whenever a digit key was pressed, regardless
                            ' of writeLog.
                            ClassMyLog.WriteEntry(sb.ToString())
                        End If

                        If terminalLoginInfoList IsNot Nothing Then

                            ' Without a zone selection, every PinChe vehicle is removed from the
                            ' broadcast. When a zone was selected the list is already restricted,
                            ' so this exclusion is skipped.
                            If Not sendedToPinChe Then
                                Dim pincheList As List(Of String) = zonesTerminalsManager.GetPinCheVehicles()
                                If pincheList IsNot Nothing AndAlso pincheList.Count > 0 Then
                                    terminalLoginInfoList = terminalLoginInfoList.Select(Function(ti) ti).Where(Function(ti) pincheList.IndexOf(ti.terminalID) = -1).ToList()
                                End If
                            End If

                            For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                                If isSingleTest Then
                                    If ti.ITcp.Connected Then ti.ITcp.Send(packetData)
                                Else
                                    '广播
                                    If companyInfo IsNot Nothing AndAlso companyInfo.isEnableLoadOffAccept Then
                                        '是接受空驶还是重载
                                        Dim sendMsg As ClassSendMsg = positionHash(ti.terminalID)
                                        ' The load-state rule applies only outside single-test
                                        ' mode and only when the company enables it. positionHash
                                        ' is keyed by terminal ID and returns Nothing for an
                                        ' unknown key, so members with no recorded position are
                                        ' never filtered out.
                                        If sendMsg IsNot Nothing Then
                                            ' When isLoadOnReverse is True, vehicles whose
                                            ' IsLoadOn is 空车 are skipped and the rest receive the
                                            ' frame. When it is False the reverse holds: a member
                                            ' whose IsLoadOn is anything other than 空车 is skipped,
                                            ' and only 空车 vehicles receive it.
                                            If companyInfo.isLoadOnReverse = True Then
                                                If sendMsg.IsLoadOn = EnumLoadOnState.空车 Then
                                                    Continue For
                                                End If
                                            Else
                                                If sendMsg.IsLoadOn <> EnumLoadOnState.空车 Then
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' The source never receives its own frame. This check comes
                                    ' after the load-state filter, so a source already filtered
                                    ' out there is skipped earlier.
                                    If ti.terminalID <> srcTid Then
                                        If ti.ITcp.Connected Then
                                            ti.ITcp.Send(packetData)
                                            ' As in the other branch, only frames written to a
                                            ' connected socket are cached with callindex.
                                            sendCache.Add(packetData, cmd, ti.terminalID, ti.ITcp, callindex)
                                            If writeLog Then
                                                ClassMyLog.WriteEntry($"给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)}")
                                            End If
                                        Else
                                            If writeLog Then
                                                ClassMyLog.WriteEntry($"终端不在线，给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)}")
                                            End If
                                        End If
                                    Else
                                        If writeLog Then
                                            ClassMyLog.WriteEntry($"源终端与目的终端相同，不发送数据。给{ti.terminalID}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)}")
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            ' Reached when the manager returned Nothing and no zone filter
                            ' replaced it; it logs regardless of writeLog.
                            ClassMyLog.WriteEntry($"语音叫车下发,车辆列表不存在，不发送数据。给{""}发送来自{srcTid}的数据，命令为{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},命令结果为：{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)}，发送数据为：{BitConverter.ToString(packetData)}")
                        End If
                End Select
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToAll")
            End Try
        End Sub

        ''' <summary>
        ''' Frames voiceData like the broadcast methods but writes it straight to dstTcp, without
        ''' checking membership, Connected state or the source; dstTid and callIndex only feed the
        ''' log. The forced-talk gate still drops frames from any source other than a non-empty
        ''' ForceMan. A failing Send is caught and logged, so the caller gets no signal.
        ''' </summary>
        Public Sub SendVoiceMsgToSingle(voiceData() As Byte,
                                     srcTid As String,
                                     isSingleTest As Boolean,
                                     writeLog As Boolean,
                                     srcData() As Byte,
                                     cmd As EnumVoiceCmd,
                                     rst As EnumVoiceCmdResult, dstTcp As TITCP, dstTid As String, callIndex As UShort)
            Try
                If Me.IsForceSpeak Then
                    If Me.ForceMan.Length > 0 _
                    And srcTid <> Me.ForceMan Then
                        Return
                    End If
                End If

                Dim packetData(voiceData.Length + 1 + 1 + 1 + 2 + 1 - 1) As Byte
                Dim ci As Integer = 0
                packetData(ci) = 126
                ci += 1
                packetData(ci) = cmd
                ci += 1
                packetData(ci) = rst
                ci += 1
                Dim lenArray() As Byte = NetLibrary.ModulePacket.ConvertShortToArray(CUShort(voiceData.Length))
                Array.Copy(lenArray, 0, packetData, ci, lenArray.Length)
                ci += lenArray.Length

                Array.Copy(voiceData, 0, packetData, ci, voiceData.Length)
                ci += voiceData.Length

                packetData(ci) = 127

                dstTcp.Send(packetData)
                If writeLog Then
                    ClassMyLog.WriteEntry($"叫车语音下发，当前通道:{Me.ChannelID},强插:{Me.IsForceSpeak},是否在讲话:{Me.IsSpeaking},强插人:{Me.ForceMan},voiceData:{BitConverter.ToString(voiceData)},srcTid:{srcTid},cmd:{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)},result:{System.Enum.GetName(GetType(EnumVoiceCmdResult), rst)},dstTid:{dstTid},{NameOf(callIndex)}:{callIndex}")
                End If

            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_SendVoiceMsgToSingle")
            End Try
        End Sub

        ''' <summary>
        ''' Time of the last accepted voice packet, shared by the ordinary and forced floors. The
        ''' timer ends either floor once this is more than 3 seconds old, and every floor grant
        ''' resets it so a new talker gets a full window.
        ''' </summary>
        Private lastSpeakingDateValue As Date = Nothing

        ''' <summary>
        ''' Relays raw voice packets from the floor holder. While a force is active only ForceMan is
        ''' accepted; otherwise only SpeakingTerminal is, and anyone else is dropped. An accepted
        ''' packet refreshes the timeout, is forwarded unchanged rather than reframed to every other
        ''' connected member, and has its payload appended to speakData for the SpeakOverEvent
        ''' recording.
        ''' </summary>
        Public Sub SendVoice(voiceData() As Byte,
                             srcTid As String,
                             isSingleTest As Boolean,
                             writeLog As Boolean,
                             srcData() As Byte,
                             src As String, srcChannel As Byte, dstChannel As Byte)

            Try
                If Me.IsForceSpeak Then
                    If srcTid <> Me.ForceMan Then
                        If Me.isWriteLog Then
                            ClassMyLog.WriteEntry($"强插讲话人:{srcTid}与当前允许强插讲话终端:{Me.ForceMan}不一致，退出")
                        End If
                        Return
                    End If
                Else
                    ' When no one holds the floor, SpeakingTerminal is Nothing or empty. VB treats
                    ' those as equal, so every non-empty terminal ID fails this check and is
                    ' dropped.
                    If srcTid <> Me.SpeakingTerminal Then
                        If Me.isWriteLog Then
                            ClassMyLog.WriteEntry($"讲话人:{srcTid}与当前允许讲话终端:{Me.SpeakingTerminal}不一致，退出")
                        End If
                        Return
                    End If
                End If
                ' The timestamp is refreshed before the channel-255 exit, so a talker on 255 keeps
                ' its floor alive even though nothing is forwarded or recorded.
                Me.lastSpeakingDateValue = Now
                If Me.ChannelID = 255 Then
                    If Me.isWriteLog Then
                        ClassMyLog.WriteEntry($"语音服务器频道，不需要下发。源终端:{srcTid}，讲话终端:{Me.SpeakingTerminal}")
                    End If
                    Return
                End If
                Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList
                If terminalLoginInfoList IsNot Nothing Then
                    For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                        If isSingleTest Then
                            ' Single-test mode echoes the packet to every connected member, the
                            ' source included.
                            If ti.ITcp.Connected Then ti.ITcp.Send(voiceData)
                        Else
                            If ti.terminalID <> srcTid Then
                                If ti.ITcp.Connected Then
                                    ti.ITcp.Send(voiceData)
                                    If writeLog Then
                                        ClassMyLog.WriteEntry($"SendVoice,srcTid:{srcTid},dstTid:{ti.terminalID},chnanelID:{Me.ChannelID},voiceData:{BitConverter.ToString(voiceData)}")
                                    End If
                                Else
                                    If writeLog Then
                                        ClassMyLog.WriteEntry($"not connect SendVoice,srcTid:{srcTid},dstTid:{ti.terminalID},chnanelID:{Me.ChannelID},voiceData:{BitConverter.ToString(voiceData)}")
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ClassMyLog.WriteEntry($"sendVoice,tiList is nothing")
                End If

                ' srcData's first byte is the length n of a leading field; the code skips 1 + n +
                ' 2 bytes and appends the rest. For example, a 20-byte srcData with srcData(0)=5
                ' skips 8 bytes and grows speakData by 12. Recording runs after forwarding, so a
                ' too-short srcData throws into the Catch only after members have already received
                ' the packet.
                Dim srcDataLength As Byte = srcData(0)
                Dim originalSpeakDataLength As Integer = Me.speakData.Length
                ' ReDim Preserve allocates a new array and copies the old contents, so an array
                ' already handed to a SpeakOverEvent handler is never modified.
                ReDim Preserve Me.speakData(originalSpeakDataLength + srcData.Length - srcDataLength - 1 - 2 - 1)
                Array.Copy(srcData, srcDataLength + 1 + 2, Me.speakData, originalSpeakDataLength, srcData.Length - srcDataLength - 1 - 2)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_sendVoice")
            End Try
        End Sub

        ''' <summary>
        ''' Sends data unframed to the member dstTid and reports the outcome as a message string.
        ''' isBatched is only ever set to True, when dstTid is found, so the caller must initialise
        ''' it. A list that exists but lacks dstTid ends at the final return, with the same 后台服务失败
        ''' text as an exception.
        ''' </summary>
        Public Function SendDataToSingle(voiceData() As Byte,
                             dstTid As String,
                             isSingleTest As Boolean,
                                         writeLog As Boolean, ByRef isBatched As Boolean) As String
            Try
                Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList
                If terminalLoginInfoList IsNot Nothing Then
                    For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                        If isSingleTest Then
                            ' Single-test mode sends to every connected member, never matches a
                            ' target, and so returns the final 后台服务失败 text.
                            If ti.ITcp.Connected Then ti.ITcp.Send(voiceData)
                        Else
                            If ti.terminalID = dstTid Then
                                isBatched = True
                                If ti.ITcp.Connected Then
                                    ti.ITcp.Send(voiceData)
                                    If writeLog Then
                                        ClassMyLog.WriteEntry($"SendDataToSingle,dstTid:{dstTid},Data:{BitConverter.ToString(voiceData)}")
                                    End If
                                    Return "发送成功"
                                Else
                                    Return "发送失败，终端不在线"
                                End If
                            End If
                        End If
                    Next
                Else
                    ClassMyLog.WriteEntry($"sendVoice,tiList is nothing")
                    Return "发送失败，不包含指定设备"
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_SendDataToSingle")
            End Try

            Return "发送失败，后台服务失败"
        End Function

        ''' <summary>
        ''' Forwards raw data only to listenTid, and not at all when listenTid is the source itself.
        ''' In single-test mode every connected member receives it instead. Unlike SendVoice, it has
        ''' no floor check and does not touch the timeout or the recording.
        ''' </summary>
        Public Sub SendVoiceForListen(voiceData() As Byte,
                             listenTid As String,
                             isSingleTest As Boolean,
                             writeLog As Boolean,
                             srcTid As String)
            Try
                ' This exit logs even when writeLog is off.
                If Me.ChannelID = 255 Then
                    ClassMyLog.WriteEntry($"语音服务器:{srcTid}，讲话终端:{Me.SpeakingTerminal}不需要下发")
                    Return
                End If
                Dim terminalLoginInfoList As List(Of ClassTerminalLoginInfo) = Me.terminalManager.GetTerminalList
                If terminalLoginInfoList IsNot Nothing Then
                    For Each ti As ClassTerminalLoginInfo In terminalLoginInfoList
                        If isSingleTest Then
                            If ti.ITcp.Connected Then
                                ti.ITcp.Send(voiceData)
                                If writeLog Then
                                    ClassMyLog.WriteEntry($"SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                                End If
                            Else
                                If writeLog Then
                                    ClassMyLog.WriteEntry($"未连接SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                                End If
                            End If
                        Else
                            ' The Else below is taken by every member other than listenTid as well
                            ' as when listenTid equals srcTid, so its log line appears once per
                            ' non-target member.
                            If ti.terminalID = listenTid And listenTid <> srcTid Then
                                If ti.ITcp.Connected Then
                                    ti.ITcp.Send(voiceData)
                                    If writeLog Then
                                        ClassMyLog.WriteEntry($"SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                                    End If
                                Else
                                    If writeLog Then
                                        ClassMyLog.WriteEntry($"未连接SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                                    End If
                                End If
                            Else
                                If writeLog Then
                                    ClassMyLog.WriteEntry($"srcTid=listenTid,SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                                End If
                            End If
                        End If
                    Next
                Else
                    If writeLog Then
                        ClassMyLog.WriteEntry($"tiList is nothing ,SendVoiceForListen:listenTid:{listenTid}, isSingleTest:{isSingleTest}, srcTid:{srcTid},data:{BitConverter.ToString(voiceData)}")
                    End If
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "ClassVoiceChannel_sendVoice")
            End Try
        End Sub

        ''' <summary>
        ''' Field initializers run before the constructor body, so the manager exists when New calls
        ''' AddTerminal. Every membership change and every send's recipient list goes through this
        ''' one instance.
        ''' </summary>
        Private WithEvents terminalManager As New ClassTerminalLoginInfoManager(10 * 1000, 3)

        ''' <summary>
        ''' Passes straight to the manager; the result is the member's login record for tid, not a
        ''' Boolean.
        ''' </summary>
        Public Function IsContainsTerminal(tid As String) As ClassTerminalLoginInfo
            Return Me.terminalManager.IsContainsTerminal(tid)
        End Function

        ''' <summary>
        ''' Always reports 成功, since the manager's outcome is not inspected. Removing a member does
        ''' not release a floor it holds.
        ''' </summary>
        Public Function RemoveTerminal(tid As String) As EnumVoiceCmdResult
            Me.terminalManager.RemoveTerminal(tid)
            Return EnumVoiceCmdResult.成功
        End Function

        ''' <summary>
        ''' Same as RemoveTerminal but uses the manager's disconnecting removal; it too always
        ''' reports 成功.
        ''' </summary>
        Public Function RemoveAndDisconnectTerminal(tid As String) As EnumVoiceCmdResult
            Me.terminalManager.RemoveAndDisconnectTerminal(tid)
            Return EnumVoiceCmdResult.成功
        End Function

        ''' <summary>
        ''' Channel 9 is capped: a join is refused with -1 once the manager already counts more than
        ''' 5, so with 5 members a sixth still joins and a seventh is refused. Other channels accept
        ''' every join. Each admission goes through UpDateVehicle with fixed values (有效, 联网调试, zeros
        ''' and "0").
        ''' </summary>
        Public Function AddTerminal(tid As String, itcp As TITCP) As Integer
            If Me.ChannelID = 9 And Me.terminalManager.GetTerminalCount > 5 Then
                Return -1
            Else
                Me.terminalManager.UpDateVehicle(tid, itcp, CommonDll.EnumIsValideGps.有效, EnumTerminalLoginMode.联网调试, 0, 0, 0, 0, "0")
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Ordinary floor flag, independent of the forced floor. Both can be set at once when
        ''' ForceSpeak finds no matching targetTerminal.
        ''' </summary>
        Private isSpeakingValue As Boolean
        Public ReadOnly Property IsSpeaking() As Boolean
            Get
                Return Me.isSpeakingValue
            End Get
        End Property

        ''' <summary>
        ''' Grants the ordinary floor under the channel lock. It is refused while a force is active,
        ''' refused with 失败_您已在通话中 if terminal already holds the floor, and refused with 失败_通道被占用 if
        ''' someone else does, except on channel 9. Every grant resets speakData and both timestamps
        ''' and starts the timer.
        ''' </summary>
        Public Function ReqSpeaking(terminal As String) As EnumVoiceCmdResult
            SyncLock Me
            If Me.IsForceSpeak Then
                Return EnumVoiceCmdResult.失败_当前有人在强插
            Else
                If Me.IsSpeaking Then
                    If Me.SpeakingTerminal <> terminal Then '通道已存在，但当前的讲话人不是请求的讲话人
                        ' On channel 9 with at most 5 members, a new requester takes the floor
                        ' from the current talker. The previous talker gets no SpeakOverEvent, and
                        ' its recording is discarded by the reset below. For example, with members
                        ' A and B and A talking, B requests and now holds the floor.
                        If Me.ChannelID = 9 And Me.terminalManager.GetTerminalCount <= 5 Then
                            If Me.isWriteLog Then
                                ClassMyLog.WriteEntry(terminal + " 9频道申请通话，被允许")
                            End If
                            Me.speakingTerminalValue = terminal
                            Me.isSpeakingValue = True
                            ReDim Preserve Me.speakData(-1)
                            Me.SpeakBeginTime = Now
                            Me.lastSpeakingDateValue = Now
                            With Me.chkIsSpeakingTimer
                                .Interval = 1000
                                .Start()
                            End With
                            Return EnumVoiceCmdResult.成功
                        Else
                            Return EnumVoiceCmdResult.失败_通道被占用
                        End If
                    Else
                        Return EnumVoiceCmdResult.失败_您已在通话中
                    End If
                Else
                    Me.speakingTerminalValue = terminal
                    Me.isSpeakingValue = True
                    ReDim Preserve Me.speakData(-1)
                    Me.SpeakBeginTime = Now
                    Me.lastSpeakingDateValue = Now
                    With Me.chkIsSpeakingTimer
                        .Interval = 1000
                        .Start()
                    End With
                    If Me.isWriteLog Then
                        ClassMyLog.WriteEntry(terminal + " 申请通话，被允许")
                    End If
                    Return EnumVoiceCmdResult.成功
                End If
            End If
            End SyncLock
        End Function

        ''' <summary>
        ''' Only the current holder can end the ordinary floor. SpeakOverEvent is raised with the
        ''' recording, inside the lock, before the state is cleared. speakData itself is not cleared
        ''' here; the next grant resets it.
        ''' </summary>
        Public Function EndSpeaking(terminal As String) As EnumVoiceCmdResult
            SyncLock Me
            If Me.IsSpeaking Then
                If Me.SpeakingTerminal = terminal Then
                    RaiseEvent SpeakOverEvent(Me, terminal, Me.ChannelID, Me.SpeakBeginTime, Now, Me.speakData)
                    Me.isSpeakingValue = False
                    Me.speakingTerminalValue = ""
                    Return EnumVoiceCmdResult.成功
                Else
                    Return EnumVoiceCmdResult.失败_别人在占用通道您无法结束
                End If
            Else
                Return EnumVoiceCmdResult.失败_您未在通话无法结束
            End If
            End SyncLock

        End Function

        ''' <summary>
        ''' Raised by EndSpeaking, EndForceSpeak and the timer timeout, but not when ForceSpeak or a
        ''' channel-9 take-over displaces a talker. data is the speakData array at that moment,
        ''' holding the payload bytes SendVoice appended since the floor was granted.
        ''' </summary>
        Public Event SpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte,
                                    ByVal startTime As Date, ByVal endTime As Date, ByVal data() As Byte)

        Public ReadOnly Property LastSpeakingDate() As Date
            Get
                Return Me.lastSpeakingDateValue

            End Get
        End Property

        ''' <summary>
        ''' Holder of the ordinary floor: Nothing before any grant and "" after an end.
        ''' </summary>
        Private speakingTerminalValue As String
        Public ReadOnly Property SpeakingTerminal() As String
            Get
                Return Me.speakingTerminalValue
            End Get
        End Property

        ''' <summary>
        ''' Diagnostic summary. Its terminal list comes from GetTerminalListStr, so a failure there
        ''' just yields an empty list.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim terminals As String = GetTerminalListStr()
            Return $"ChannelID:{ChannelID}, ForceMan:{ForceMan}, IsForceSpeak:{IsForceSpeak}, IsSpeaking:{IsSpeaking}, LastSpeakingDate:{LastSpeakingDate}, SpeakBeginTime:{SpeakBeginTime}, SpeakBeginTime:{SpeakBeginTime}, SpeakingTerminal:{SpeakingTerminal}, terminalManagerCount:{terminalManager.GetTerminalCount()},tidList:{terminals}"
        End Function

        ''' <summary>
        ''' Builds a space-prefixed ID list; for example, members A1 and B2 give " A1 B2". Any
        ''' exception is logged and "" is returned.
        ''' </summary>
        Public Function GetTerminalListStr() As String
            Try
                Dim sb As New Text.StringBuilder
                For Each item As ClassTerminalLoginInfo In terminalManager.GetTerminalList
                    sb.AppendFormat(" {0}", item.terminalID)
                Next
                Return sb.ToString()

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetTerminalListStr")
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Elapsed fires on a thread-pool thread, so this and the floor methods lock the channel;
        ''' the send methods still run alongside it.
        ''' </summary>
        Private Sub chkIsSpeakingTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIsSpeakingTimer.Elapsed
            Try
                SyncLock Me
                If Me.IsSpeaking Then
                    ' Both checks use the same lastSpeakingDateValue, so a quiet channel can end
                    ' an ordinary talk and a forced talk on the same tick. The DateDiff in seconds
                    ' must exceed 3, so with one-second ticks the cut-off comes roughly four to
                    ' five seconds after the last accepted packet.
                    If CInt(DateDiff(DateInterval.Second, Me.lastSpeakingDateValue, Now)) > 3 Then
                        RaiseEvent SpeakOverEvent(Me, Me.SpeakingTerminal, Me.ChannelID, Me.SpeakBeginTime, Now, Me.speakData)
                        Me.isSpeakingValue = False
                        Me.speakingTerminalValue = ""
                    End If
                End If
                If Me.IsForceSpeak Then
                    If CInt(DateDiff(DateInterval.Second, Me.lastSpeakingDateValue, Now)) > 3 Then
                        RaiseEvent SpeakOverEvent(Me, Me.ForceMan, Me.ChannelID, Me.SpeakBeginTime, Now, Me.speakData)
                        ' Same order as EndForceSpeak: SpeakOverEvent first, then
                        ' RemoveTimeOutForceSpeaker, then the force state is cleared.
                        RaiseEvent RemoveTimeOutForceSpeaker(Me, Me.ForceMan, Me.ChannelID)
                        Me.isForceSpeakValue = False
                        Me.forceManValue = ""
                    End If
                End If
                End SyncLock
            Catch ex As Exception
                ClassMyLog.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "chkIsSpeakingTimer_Tick")
            End Try
        End Sub

        ''' <summary>
        ''' Recording of the current talk's payload. It starts as one byte, but the constructor
        ''' empties it before any use.
        ''' </summary>
        Private speakData() As Byte = New Byte(0) {}

        ''' <summary>
        ''' Raised with the forced talker's ID and ChannelID whenever a forced talk ends, whether by
        ''' EndForceSpeak or by timeout.
        ''' </summary>
        Public Event RemoveTimeOutForceSpeaker(ByVal o As Object, ByVal forceMan As String, ByVal reportChanel As Byte)

    End Class
End Namespace
