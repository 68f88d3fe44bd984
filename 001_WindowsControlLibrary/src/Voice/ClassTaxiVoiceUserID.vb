' Keeps the voice state for one UserId of a taxi dispatch server: talk channels keyed by channel
' id, the latest position of each terminal, and the call requests that passengers place by voice
' or from an app. A call is registered with AddCallVoice, its fragments are appended, and
' BatchEndUpLoadVoice puts it in sendQueue. The queue head is broadcast through BatchFirstVoice,
' and delaySendTimer or the ack timer move on to the next head, while BatchSendNextVoice sends
' each later fragment as a terminal confirms the one before. SetCallVoiceAcked collects the
' drivers who answer a call for three seconds, then DoCallDelay picks a winner and
' BatchDoCallDelaySub raises the success and failure events, records the phone in callSuccessHash
' and drops the call from the queue. Entries in the force-speak and listen tables change how
' SendVoice and the broadcast methods route audio between channels, and sendQueueLock guards the
' queue against timer ticks that run on pool threads.
Imports NetLibrary
Imports CommonDll
Namespace Voice
<Serializable()>
Public Class ClassTaxiVoiceUserID
    ''' <summary>
    ''' Zone data for this UserId, loaded by InitZones from dbStr. Every ChannelUpdate that carries
    ''' a position passes the new ClassSendMsg to BatchZoneJudge, and the pin-che methods below only
    ''' forward to this manager.
    ''' </summary>
    Private zonesTerminalsManager As New ClassZonesTerminalsManager
    ''' <summary>
    ''' Maps tid to the latest ClassSendMsg for that terminal. The position overload of
    ''' ChannelUpdate replaces the whole entry on each report. Code that enumerates it either copies
    ''' it first (Clone, Cast/ToList) or uses the synchronized wrapper's single-call members.
    ''' </summary>
    Private positionHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Maps a caller's phone number to the plate number (Key) and the time (Value) of the call's
    ''' successful answer. BatchEndUpLoadVoice refuses a new upload from the same phone within 120
    ''' seconds of that time, and SetCallSuccessHash can swap in a table shared from elsewhere.
    ''' </summary>
    Private callSuccessHash As New ClassHashtableHelper(Of KeyValuePair(Of String, DateTime))

    ''' <summary>
    ''' Forwards the count tc and the position to the zones manager; only these values reach
    ''' BatchPinCheCount.
    ''' </summary>
    Public Sub BatchPinCheUpdate(tid As String, tc As Integer, nc As Integer, lng As Decimal, lat As Decimal)
        zonesTerminalsManager.BatchPinCheCount(tid, tc, lng, lat)
    End Sub
    ''' <summary>
    ''' The ack result comes entirely from the zones manager, and sb gathers whatever log text it
    ''' appends.
    ''' </summary>
    Public Function BatchPinCheRequest(tid As String, lng As Decimal, lat As Decimal, pinCheCmd As EnumTaxiPinCheRequestCmd, sb As Text.StringBuilder) As EnumTaxiCallAckResult
        Return zonesTerminalsManager.BatchPinCheRequest(tid, pinCheCmd, lng, lat, sb)
    End Function
    Public Function GetPinCheCount() As Integer
        Return zonesTerminalsManager.GetPinCheCount
    End Function
    ''' <summary>
    ''' Reloads the zones from the database string. The constructor without position arguments does
    ''' not load zones, so an instance built that way relies on this call before zone judging has
    ''' data.
    ''' </summary>
    Public Sub ReinitZonesTerminals(dbStr As String)
        zonesTerminalsManager.InitZones(dbStr, UserId)
    End Sub
    ''' <summary>
    ''' Returns a new list built from the current values, so later position updates do not change
    ''' the list the caller holds.
    ''' </summary>
    Public Function GetPositionList() As List(Of ClassSendMsg)
        Return positionHash.Values.Cast(Of ClassSendMsg)().ToList()
    End Function
    ''' <summary>
    ''' Short strings are joined with no separator, in the hashtable's enumeration order, which is
    ''' neither insertion order nor sorted by tid.
    ''' </summary>
    Public Function GetPositionListStr() As String
        Dim sb As New Text.StringBuilder
        For Each sm As ClassSendMsg In positionHash.Values
            sb.Append(sm.ToShortStr)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' A tid with no stored position gives Nothing, because the Hashtable indexer returns Nothing
    ''' for a missing key.
    ''' </summary>
    Public Function GetPosition(tid As String) As ClassSendMsg
        Return positionHash(tid)
    End Function
    ''' <summary>
    ''' Runs when terminal tid confirms fragment voiceMsgIndex of call callIndex. It replies to that
    ''' one terminal with fragment voiceMsgIndex + 1, or with the end command once the last fragment
    ''' has been confirmed. A missing call, a missing fragment list or an empty fragment list each
    ''' get a failure ack carrying emptyData.
    ''' </summary>
    Public Sub BatchSendNextVoice(writeFile As Boolean, callIndex As UInt16, tid As String, channelID As Byte, data() As Byte, isSingleTest As Boolean, emptyData() As Byte, itcp As TITCP, voiceMsgIndex As UInt16, callSrc As Byte)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(callIndex)
            If cvc IsNot Nothing Then
                Dim index As Integer = 0
                If cvc.CallVoiceData IsNot Nothing Then
                    If cvc.CallVoiceData.Count > 0 Then
                        ' For a call with 3 fragments (0, 1, 2), a confirmation of 0 sends
                        ' fragment 1, a confirmation of 1 sends fragment 2, and a confirmation of
                        ' 2 gives 3 < 3 = False, so the end command goes out instead.
                        If voiceMsgIndex + 1 < cvc.CallVoiceData.Count Then
                            Dim vData() As Byte = cvc.CallVoiceData(voiceMsgIndex + 1)
                            ' Packet layout: byte 0 is callSrc, bytes 1 and 2 are the call index,
                            ' byte 3 is the fragment number, and the voice follows. A 100-byte
                            ' fragment makes a 104-byte packet. The 4-byte header is sized on the
                            ' assumption that ConvertShortToArray returns two bytes.
                            Dim sData(4 + vData.Length - 1) As Byte
                            sData(index) = callSrc
                            index += 1
                            Dim aryCallIndex() As Byte = ModulePacket.ConvertShortToArray(cvc.CallIndex)
                            Array.Copy(aryCallIndex, 0, sData, index, aryCallIndex.Length)
                            index += aryCallIndex.Length
                            ' The fragment number is carried in a single byte of the packet.
                            sData(index) = voiceMsgIndex + 1
                            index += 1
                            Array.Copy(vData, 0, sData, index, vData.Length)
                            ' The reply goes through the channel channelID with tid as both source
                            ' and destination, so only the confirming terminal receives the next
                            ' fragment.
                            SendVoiceMsgToSingle(tid, channelID, sData, isSingleTest, writeFile, data, EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.成功, itcp, tid, callIndex)
                            If writeFile Then
                                ClassMyLog.WriteEntry($"叫车语音下发,tid:{tid}, channelID:{channelID}, voiceMsgIndex:{voiceMsgIndex + 1},收到确认:{voiceMsgIndex},callIndex:{callIndex}")
                            End If
                        Else
                            ' The end packet is only three bytes: callSrc followed by the call
                            ' index, taken from the callIndex parameter rather than from cvc.
                            Dim sData(2) As Byte
                            sData(index) = callSrc
                            index += 1

                            Dim aryCallIndex() As Byte = ModulePacket.ConvertShortToArray(callIndex)
                            Array.Copy(aryCallIndex, 0, sData, index, aryCallIndex.Length)

                            SendAckCmd(EnumVoiceCmd.叫车语音下发结束, EnumVoiceCmdResult.成功, sData, itcp, writeFile, tid)
                            ' IsSendOver records that the whole voice has reached a terminal; the
                            ' app branch of delaySendTimer_Elapsed reads this flag.
                            If cvc.IsSendOver = False Then cvc.IsSendOver = True
                            If writeFile Then
                                ClassMyLog.WriteEntry($"叫车语音下发结束,tid:{tid}, channelID:{channelID},收到确认:{voiceMsgIndex},callIndex:{callIndex}")
                            End If
                        End If
                    Else
                        ' A missing fragment list, an empty list and a missing call all give the
                        ' same failure ack with the 叫车语音下发 command and emptyData.
                        SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                    End If
                Else
                    SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                End If
            Else
                SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
            End If
        Catch ex As Exception
            ' An exception is only logged, so in that case the terminal gets no reply to its
            ' confirmation.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendNextVoice1")
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the table reference itself, so the instance from then on shares the entries of
    ''' whatever table the caller passes.
    ''' </summary>
    Public Sub SetCallSuccessHash(callHash As ClassHashtableHelper(Of KeyValuePair(Of String, Date)))
        callSuccessHash = callHash
    End Sub
    Public Function GetCallSuccessHash() As ClassHashtableHelper(Of KeyValuePair(Of String, Date))
        Return callSuccessHash
    End Function
    ''' <summary>
    ''' Returns False and leaves kv unchanged when the phone has no entry, so callers should pass in
    ''' a default pair.
    ''' </summary>
    Public Function GetCallSuccess(phone As String, ByRef kv As KeyValuePair(Of String, Date)) As Boolean
        Dim result As Boolean = callSuccessHash.isContainsKey(phone)
        If result Then
            kv = callSuccessHash.GetValue(phone)
        End If
        Return result
    End Function
    ''' <summary>
    ''' The stored time is Now, which is the start of the 120-second window checked in
    ''' BatchEndUpLoadVoice. Failures from the helper's Add are logged and swallowed so the ack flow
    ''' that calls this carries on.
    ''' </summary>
    Public Sub SetCallSuccess(phone As String, ackVno As String)
        Try
            callSuccessHash.Add(phone, New KeyValuePair(Of String, DateTime)(ackVno, Now), 0)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetCallSuccess")
        End Try
    End Sub
    ''' <summary>
    ''' Raised by BatchFirstVoice once per broadcast attempt, with the outcome and either the
    ''' complete voice from GetVoiceEntireData or emptyData on failure.
    ''' </summary>
    Public Event TaxiCallVoiceRcvEnd(ByVal o As Object, ByVal phoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal callChannel As Byte, ByVal result As EnumVoiceCmdResult, callId As UInt16, companyID As String, callData() As Byte, dbSn As Integer)
    ''' <summary>
    ''' Ticks every 3 seconds while started; Timers.Timer repeats by default, and this timer keeps
    ''' ticking until a tick finds sendQueue empty and stops it.
    ''' </summary>
    Private WithEvents delaySendTimer As New Timers.Timer(3000)
    ''' <summary>
    ''' Calls waiting to be broadcast, in broadcast order. The head is the call being broadcast or
    ''' the next one due. BatchDoCallDelaySub replaces the whole queue, and every access in this
    ''' class goes through sendQueueLock.
    ''' </summary>
    Private sendQueue As New Queue(Of ClassDelaySendPara)
    ''' <summary>
    ''' A separate lock object is needed because sendQueue is reassigned; locking the queue itself
    ''' would lock a stale instance after BatchDoCallDelaySub replaces it.
    ''' </summary>
    Private ReadOnly sendQueueLock As New Object
    ''' <summary>
    ''' Returns True only when the queue was empty and this call became its head. It returns False
    ''' for a phone that succeeded less than 120 seconds ago, for a phone already in the queue, for
    ''' a call queued behind others, and after an exception.
    ''' </summary>
    Public Function BatchEndUpLoadVoice(writeFile As Boolean, srcIndex As UInt16, tid As String, channelID As Byte, voiceData() As Byte, isSingleTest As Boolean, emptyData() As Byte, itcp As TITCP, gbSendCache As ClassTaxiVoiceSendCache, phoneNum As String, callSrc As EnumAccessDeviceType, callChannel As Byte, dbSn As Integer, depLng As Double, depLat As Double, companyInfoManager As ClassTaxiCompanyInfoManager) As Boolean
        Try
            ' Captures every argument, so a later tick can replay the exact BatchFirstVoice call
            ' for this request.
            Dim cdsp As New ClassDelaySendPara
            cdsp.callChannel = callChannel
            cdsp.callSrc = callSrc
            cdsp.channelID = channelID
            cdsp.data = voiceData
            cdsp.emptyData = emptyData
            cdsp.gbSendCache = gbSendCache
            cdsp.isSingleTest = isSingleTest
            cdsp.itcp = itcp
            cdsp.phoneNum = phoneNum
            cdsp.srcIndex = srcIndex
            cdsp.tid = tid
            cdsp.writeFile = writeFile
            cdsp.dbsn = dbSn
            cdsp.depLat = depLat
            cdsp.depLng = depLng
            cdsp.companyInfoManager = companyInfoManager
            If writeFile Then
                ClassMyLog.WriteEntry($"处理结束上传叫车语音:tid:{tid},channelID:{channelID},voiceData:{BitConverter.ToString(voiceData)}")
            End If
            Dim kv As New KeyValuePair(Of String, Date)
            ' For example, if a phone's call was answered at 10:00:00, an upload at 10:01:30 gives
            ' 90 < 120 and is refused, while one at 10:02:05 gives 125 and goes on to the queue.
            If GetCallSuccess(phoneNum, kv) = True AndAlso DateDiff(Microsoft.VisualBasic.DateInterval.Second, kv.Value, Now) < 120 Then
                ClassMyLog.WriteEntry($"电话{phoneNum}于{kv.Value}已成功叫车，车牌号{kv.Key}成功应答，不再发送,当前时间:{Now}")
                Return False
            End If
            SyncLock sendQueueLock
            ' On an empty queue the call becomes the head and no timer is started here; the
            ' caller's True result marks this case.
            If sendQueue.Count = 0 Then
                sendQueue.Enqueue(cdsp)
                If writeFile Then
                    ClassMyLog.WriteEntry($"缓存，处理结束上传叫车语音:tid:{tid},channelID:{channelID},voiceData:{BitConverter.ToString(voiceData)}")
                End If
                Return True
            Else
                ' A request from a phone that is already queued is not enqueued again. Only the
                ' timer is started, so the existing entry keeps moving.
                Dim tmp = IsContainsPhoneNum(phoneNum)
                If tmp Is Nothing = False Then
                    If writeFile Then
                        ClassMyLog.WriteEntry($"收到同号冲突叫车，不处理,callChannel:{callChannel}, callSrc:{callSrc}, channelID:{channelID}, phoneNum:{phoneNum}, srcIndex:{srcIndex}, tid:{tid},发送时间:{tmp.sendDate},sendQueue Count:{sendQueue.Count}")
                    End If
                    delaySendTimer.Start()
                Else
                    If writeFile Then
                        ClassMyLog.WriteEntry($"收到冲突叫车，缓存中,callChannel:{callChannel}, callSrc:{callSrc}, channelID:{channelID}, phoneNum:{phoneNum}, srcIndex:{srcIndex}, tid:{tid},发送时间:{0},sendQueue Count:{sendQueue.Count}")
                    End If
                    ' The new request's sendDate is estimated as the last queued request's
                    ' sendDate plus that request's playing time, so requests do not overlap on the
                    ' air.
                    Dim tmpArr() As ClassDelaySendPara = sendQueue.ToArray()
                    If tmpArr.Length > 0 Then
                        Dim lastTmp As ClassDelaySendPara = tmpArr(tmpArr.Length - 1)
                        Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(lastTmp.srcIndex)
                        Select Case lastTmp.callSrc
                            Case EnumAccessDeviceType.微信, EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓, EnumAccessDeviceType.网页
                                If cvc IsNot Nothing Then
                                    ' For app sources the spacing is fragment count \ 8 + 5
                                    ' seconds; with 16 entries that is 16 \ 8 + 5 = 7 seconds
                                    ' after the last request's sendDate.
                                    cdsp.sendDate = DateAdd(DateInterval.Second, cvc.CallVoiceData.Count \ 8 + 5, lastTmp.sendDate)
                                Else
                                    ClassMyLog.WriteEntry($"文本叫车cvc is nothing ")
                                End If
                            Case Else
                                If cvc IsNot Nothing Then
                                    If cvc.CallVoiceData IsNot Nothing Then
                                        ' For voice sources the spacing is count * 3 + 5 seconds,
                                        ' the same window delaySendTimer_Elapsed waits for; 4
                                        ' fragments give 17 seconds.
                                        cdsp.sendDate = DateAdd(DateInterval.Second, cvc.CallVoiceData.Count * 3 + 5, lastTmp.sendDate)
                                    Else
                                        ClassMyLog.WriteEntry($"cvc.CallVoiceData is nothing")
                                    End If
                                Else
                                    ClassMyLog.WriteEntry($"cvc is nothing ")
                                End If
                        End Select
                    Else
                        ' When the last request's call voice or fragments cannot be found,
                        ' sendDate keeps its default, the creation time of cdsp.
                        ClassMyLog.WriteEntry($"tmpArr.len=0 ")
                    End If
                    sendQueue.Enqueue(cdsp)
                    delaySendTimer.Start()
                End If
                Return False
            End If
            End SyncLock
        Catch ex As Exception
            ' The voice bytes and call details are logged with the stack trace; the method then
            ' falls through to return False.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"BatchEndUpLoadVoice,srcIndex:{srcIndex}, tid:{tid}, channelID:{channelID}, voiceData:{BitConverter.ToString(voiceData)}, phoneNum:{phoneNum}, callSrc:{callSrc}, callChannel:{callChannel},stackTrace:{ex.StackTrace}")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Finds the first queued request for the phone by scanning an array copy of the queue; its
    ''' callers already hold sendQueueLock.
    ''' </summary>
    Private Function IsContainsPhoneNum(callPhone As String) As ClassDelaySendPara
        Dim tmpArr() As ClassDelaySendPara = sendQueue.ToArray()
        For Each sdp As ClassDelaySendPara In tmpArr
            If sdp.phoneNum = callPhone Then
                Return sdp
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' A broadcast head stays in the queue until its play window has passed since its sendDate; a
    ''' voice head without its call voice leaves at once, and an unsent app head is broadcast. The window
    ''' is fragment count * 3 + 5 seconds for the voice sources and 60 seconds for the app sources.
    ''' The head is then removed, and the next request is broadcast through BatchFirstVoice. The
    ''' timer stops on the first tick that finds the queue empty.
    ''' </summary>
    Private Sub delaySendTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles delaySendTimer.Elapsed
        Try
            SyncLock sendQueueLock
            If sendQueue.Count > 0 Then
                ' The head stays in the queue until one of the branches below decides that its
                ' window is over.
                Dim sdp As ClassDelaySendPara = sendQueue.Peek
                Select Case sdp.callSrc
                    Case EnumAccessDeviceType.人工发送_语音, EnumAccessDeviceType.转接器自动发送_语音, EnumAccessDeviceType.电话拼车
                        Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(sdp.srcIndex)
                            ' For example, a head with 4 fragments leaves the queue once more than
                            ' 17 seconds have passed since its sendDate. A head whose call voice
                            ' no longer exists leaves at once.
                            If cvc Is Nothing OrElse DateDiff(Microsoft.VisualBasic.DateInterval.Second, sdp.sendDate, Now) > cvc.CallVoiceData.Count * 3 + 5 Then
                                sendQueue.Dequeue()
                                If sendQueue.Count > 0 Then
                                    sdp = sendQueue.Peek
                                    If sdp IsNot Nothing Then
                                        With sdp
                                            ' BatchFirstVoice runs while this tick still holds
                                            ' sendQueueLock. SyncLock is re-entrant on the same
                                            ' thread, so the lock that BatchFirstVoice takes in
                                            ' its app branch does not block here.
                                            BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                                        End With
                                    Else
                                        ' A Nothing head is removed so that it cannot stall the
                                        ' queue; the next tick looks at the entry after it.
                                        sendQueue.Dequeue()
                                    End If
                                End If
                            End If
                    Case EnumAccessDeviceType.微信, EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓, EnumAccessDeviceType.网页
                        Dim acvc As ClassTaxiCallVoiceChannel = GetCallVoice(sdp.srcIndex)
                        If acvc IsNot Nothing AndAlso acvc.IsSendOver = False Then
                            ' An app request that reaches the head unsent is broadcast now, and
                            ' BatchFirstVoice removes it from the queue.
                            With sdp
                                BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                            End With
                        ElseIf DateDiff(Microsoft.VisualBasic.DateInterval.Second, sdp.sendDate, Now) > 60 Then
                            ' An app head that has already been sent, or whose call voice is gone,
                            ' leaves once more than 60 seconds have passed since its sendDate, and
                            ' the new head is then broadcast.
                            sendQueue.Dequeue()
                            If sendQueue.Count > 0 Then
                                sdp = sendQueue.Peek
                                If sdp IsNot Nothing Then
                                    With sdp
                                        BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                                    End With
                                Else
                                    sendQueue.Dequeue()
                                End If
                            End If
                        End If

                End Select
            Else
                ' Stopping only on an empty queue keeps the 3-second ticks going for as long as
                ' any request is waiting.
                delaySendTimer.Stop()
            End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "delaySendTimer_Elapsed " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Fires once, 5 seconds after BatchSendQueueOnAck, because the handler stops the timer before
    ''' doing its work.
    ''' </summary>
    Private WithEvents ackQueueTimer As New Timers.Timer(5000)
    Public Sub BatchSendQueueOnAck()
        ackQueueTimer.Start()
    End Sub
    Private Sub ackQueueTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles ackQueueTimer.Elapsed
        BatchSendQueueOnAckTimer()
    End Sub
    ''' <summary>
    ''' Moves the queue along early. If the head's call voice still exists, the head is removed and
    ''' the new head is broadcast. A head whose call voice is gone is left for
    ''' delaySendTimer_Elapsed, which removes such heads.
    ''' </summary>
    Public Sub BatchSendQueueOnAckTimer()
        Try
            ackQueueTimer.Stop()
            SyncLock sendQueueLock
            If sendQueue.Count > 0 Then
                Dim sdp As ClassDelaySendPara = sendQueue.Peek
                Dim cvc = GetCallVoice(sdp.srcIndex)
                If cvc IsNot Nothing Then
                    sendQueue.Dequeue()
                    If sendQueue.Count > 0 Then
                        sdp = sendQueue.Peek
                        If sdp IsNot Nothing Then
                            With sdp
                                BatchFirstVoice(.writeFile, .srcIndex, .tid, .channelID, .data, .isSingleTest, .emptyData, .itcp, .gbSendCache, .phoneNum, .callSrc, .callChannel, .dbsn, .depLng, .depLat, .companyInfoManager)
                            End With
                        Else
                            ' A Nothing head is removed for the same reason as in
                            ' delaySendTimer_Elapsed.
                            sendQueue.Dequeue()
                        End If
                    Else
                        ClassMyLog.WriteEntry("sendQueue 为空：")
                    End If
                End If
            Else
                ' With an empty queue this stops delaySendTimer, the broadcast timer, and not the
                ' ack timer, which was already stopped above.
                delaySendTimer.Stop()
            End If
            End SyncLock
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchSendQueueOnAck " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Asks each channel in turn; the first channel that sets b handles the send, and its text is
    ''' returned. isBatched is only ever set to True here, so the caller's value is left unchanged
    ''' when no channel handles the data.
    ''' </summary>
    Public Function SendDataToSingle(vData() As Byte, dstTid As String, isSingleTest As Boolean, isWriteLog As Boolean, ByRef isBatched As Boolean) As String
        Try
            For Each vc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                Dim b As Boolean = False
                Dim result As String = vc.SendDataToSingle(vData, dstTid, isSingleTest, isWriteLog, b)
                If b = True Then
                    isBatched = True
                    Return result
                Else
                    If isWriteLog Then
                        ClassMyLog.WriteEntry($"给终端{dstTid}发送数据:{BitConverter.ToString(vData)}")
                    End If
                End If
            Next
            ' Reached when the loop finishes because no channel handled the data, including the
            ' case of no channels at all.
            Return "发送失败，未处理，未配置终端？"
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDataToSingle")
        End Try
        Return "发送失败，系统服务失败"
    End Function
    ''' <summary>
    ''' Returns the login info from the first channel that holds tid, or Nothing when none does or
    ''' when an exception is logged.
    ''' </summary>
    Public Function IsContainsTerminal(tid As String) As ClassTerminalLoginInfo
        Try
            For Each vc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                Dim tmp = vc.IsContainsTerminal(tid)
                If tmp IsNot Nothing Then
                    Return tmp
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Starts the broadcast of call srcIndex. Voice sources send fragment 0 to every channel except
    ''' channelID, and later fragments follow through BatchSendNextVoice. App sources send the text
    ''' in srcData to nearby vehicles in one step. Each outcome raises TaxiCallVoiceRcvEnd.
    ''' </summary>
    Public Sub BatchFirstVoice(writeFile As Boolean, srcIndex As UInt16, tid As String, channelID As Byte, srcData() As Byte, isSingleTest As Boolean, emptyData() As Byte, itcp As TITCP, gbSendCache As ClassTaxiVoiceSendCache, phoneNum As String, callSrc As EnumAccessDeviceType, callChannel As Byte, dbSn As Integer, depLng As Double, depLat As Double, companyInfoManager As ClassTaxiCompanyInfoManager)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(srcIndex)
            If cvc IsNot Nothing Then
                Dim index As Integer = 0
                Select Case callSrc
                    Case EnumAccessDeviceType.人工发送_语音, EnumAccessDeviceType.转接器自动发送_语音, EnumAccessDeviceType.电话拼车
                        If cvc.CallVoiceData IsNot Nothing Then
                            If cvc.CallVoiceData.Count > 0 Then
                                ' Fragment 0 is sent first, and isBeginSend marks that the
                                ' broadcast of this call has started.
                                Dim vData() As Byte = cvc.CallVoiceData(0)
                                cvc.isBeginSend = True
                                Dim sData(4 + vData.Length - 1) As Byte
                                ' The header uses the CallSrc stored when the call was registered,
                                ' not the callSrc parameter; the rest of the layout matches
                                ' BatchSendNextVoice, with fragment number 0.
                                sData(index) = cvc.CallSrc
                                index += 1
                                Dim aryCallIndex() As Byte = ModulePacket.ConvertShortToArray(cvc.CallIndex)
                                Array.Copy(aryCallIndex, 0, sData, index, aryCallIndex.Length)
                                index += aryCallIndex.Length
                                sData(index) = 0
                                index += 1
                                Array.Copy(vData, 0, sData, index, vData.Length)
                                ' The broadcast goes to every channel except channelID and passes
                                ' an empty tid list, while the app branch below passes a list of
                                ' nearby vehicles.
                                SendVoiceMsgToAll(tid, channelID, sData, isSingleTest, writeFile, srcData, EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.成功, gbSendCache, New List(Of String), companyInfoManager, cvc)
                                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.成功, srcIndex, UserId, cvc.GetVoiceEntireData, dbSn)
                                If writeFile Then
                                    ClassMyLog.WriteEntry("叫车语音下发,成功:0")
                                End If
                            Else
                                ' An empty fragment list answers with the 叫车语音下发 command, while a
                                ' Nothing list below answers with 结束上传叫车语音确认; both carry the same
                                ' failure result and emptyData.
                                SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, UserId, emptyData, dbSn)
                                If writeFile Then
                                    ClassMyLog.WriteEntry("结束上传接车语音确认,失败_叫车语音不存在3")
                                End If
                            End If
                        Else
                            SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                            RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, UserId, emptyData, dbSn)
                            If writeFile Then
                                ClassMyLog.WriteEntry("结束上传接车语音确认,失败_叫车语音不存在2")
                            End If
                        End If
                    Case EnumAccessDeviceType.微信, EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓, EnumAccessDeviceType.网页
                        Dim sb As New Text.StringBuilder
                        sb.AppendLine($"叫车下发开始，phoneNum:{phoneNum}, callSrc:{callSrc}, callChannel:{callChannel}, srcIndex:{srcIndex}, UserId:{UserId}")
                        ' Looks for at least 10 vehicles by widening the search ring around the
                        ' departure point; sb collects the search log, written as one entry.
                        Dim vehicleList As List(Of String) = GetVehicleListNearby(depLng, depLat, True, sb, 10)
                        ClassMyLog.WriteEntry(sb.ToString)
                        ' For text calls srcData is both the payload and the source data, and the
                        ' message goes only to the vehicles found above.
                        SendVoiceMsgToAll(tid, channelID, srcData, isSingleTest, writeFile, srcData, EnumVoiceCmd.文本叫车下发, EnumVoiceCmdResult.成功, gbSendCache, vehicleList, companyInfoManager, cvc)
                        ' A text call is delivered in one step, so it is marked sent at once; the
                        ' timer's app branch then only waits out its 60 seconds.
                        If cvc.IsSendOver = False Then cvc.IsSendOver = True
                        RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.成功, srcIndex, UserId, cvc.GetVoiceEntireData, dbSn)
                        ' Dequeues the head only when it is this call, so a call broadcast while
                        ' another request is at the head leaves that head in place.
                        SyncLock sendQueueLock
                        Dim tmp = sendQueue.Peek
                        If tmp IsNot Nothing AndAlso tmp.srcIndex = srcIndex Then
                            sendQueue.Dequeue()
                        End If
                        End SyncLock
                    Case Else
                        ' Any other source type is only logged; no ack is sent and no event is
                        ' raised.
                        ClassMyLog.WriteEntry($"收到未解析数据:{BitConverter.ToString(srcData)}")
                End Select
            Else
                ' An unknown srcIndex answers the terminal with a failure and still raises the
                ' event, so listeners learn the outcome.
                SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                RaiseEvent TaxiCallVoiceRcvEnd(srcData, phoneNum, callSrc, callChannel, EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, UserId, emptyData, dbSn)
                If writeFile Then
                    ClassMyLog.WriteEntry($"BatchFirstVoice，语音列表中不存在这个终端号, tid:{tid}, srcIndex:{srcIndex},UserId:{UserId} ,dbSn:{dbSn} ")
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchFirstVoice")
        End Try
    End Sub

    ''' <summary>
    ''' Tries rings of 1, 2, 3 and 6 distance units in turn and returns the first list with at least
    ''' maxCount vehicles. The 6-unit list is returned whatever its size. With maxCount 10, 4
    ''' vehicles within 1 and 12 within 2, the 12 are returned; the list is not cut to maxCount.
    ''' </summary>
    Public Function GetVehicleListNearby(depLng As Double, depLat As Double, writeLog As Boolean, sb As Text.StringBuilder, maxCount As Integer) As List(Of String)
        Try
            Dim vehicleList As New List(Of String)
            ' Each ring is counted again from scratch, so a wider ring's list includes the
            ' vehicles of the narrower ones.
            vehicleList = GetVehicleListInDistance(depLng, depLat, 1.0, writeLog, sb)

            If vehicleList.Count >= maxCount Then Return vehicleList
            vehicleList = GetVehicleListInDistance(depLng, depLat, 2.0, writeLog, sb)
            If vehicleList.Count >= maxCount Then Return vehicleList

            vehicleList = GetVehicleListInDistance(depLng, depLat, 3.0, writeLog, sb)
            If vehicleList.Count >= maxCount Then Return vehicleList

            vehicleList = GetVehicleListInDistance(depLng, depLat, 6.0, writeLog, sb)
            Return vehicleList
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListNearby")
        End Try
        Return New List(Of String)
    End Function
    ''' <summary>
    ''' Returns the terminal ids with a valid position within distance of the departure point, using
    ''' the units of ModuleMapx.GetDistance. An exception returns whatever was collected before it.
    ''' </summary>
    Public Function GetVehicleListInDistance(depLng As Double, depLat As Double, distance As Double, writeLog As Boolean, sb As Text.StringBuilder) As List(Of String)
        Dim vehicleList As New List(Of String)
        Try
            Dim tmpHash As Hashtable
            ' Enumerating a clone keeps the loop stable while ChannelUpdate adds or replaces
            ' positions on other threads.
            tmpHash = positionHash.Clone
            sb.AppendLine($"处理距离，定位缓存数量：{positionHash.Count},起点经：{depLng.ToString("f6")},起点纬:{depLat.ToString("f6")}，计算距离:{distance}")
            For Each sm As ClassSendMsg In tmpHash.Values
                ' Positions marked invalid are only logged and never counted, whatever their
                ' coordinates.
                If sm.IsValideGpsInfo = EnumIsValideGps.有效 Then
                    Dim dis As Double = NetLibrary.Mapx.ModuleMapx.GetDistance(depLng, depLat, sm.MyRecLongtitude, sm.MyRecLatitude)
                    ' The boundary is inclusive, so a vehicle exactly at the distance is taken.
                    If dis <= distance Then
                        vehicleList.Add(sm.MyTerminalID)
                    End If
                Else
                    sb.AppendLine($"处理距离，定位无效，起经:{depLng.ToString("f6")},起纬:{depLat.ToString("f6")},sm.lng:{sm.MyRecLongtitude.ToString("f6")},sm.lat:{sm.MyRecLatitude.ToString("f6")},dis:{0},tid:{sm.MyTerminalID}")
                End If
            Next
            If writeLog Then
                sb.AppendLine($"处理距离，定位缓存数量：{tmpHash.Count},起点经：{depLng.ToString("f6")},起点纬:{depLat.ToString("f6")}，计算距离:{distance}，结果数量：{vehicleList.Count}，终端号：{String.Join(",", vehicleList.ToArray)}")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetVehicleListInDistance")
        End Try
        Return vehicleList
    End Function
    ''' <summary>
    ''' The counter is also read by SendVoiceMsgToAll and by the single-target send, which pass its
    ''' current value on.
    ''' </summary>
    Public Function GetCallIndex() As UInt16
        Return callIndex
    End Function

    Public Sub SetCallIndex(ci As UInt16)
        callIndex = ci
    End Sub
    ''' <summary>
    ''' Does the same as SetCallIndex: it sets the counter to the value given.
    ''' </summary>
    Public Sub init(cIndex As UInt16)
        callIndex = cIndex
    End Sub
    ''' <summary>
    ''' Last call index handed out. GetNextCallIndex moves it forward, and SetCallIndex or init can
    ''' set it directly.
    ''' </summary>
    Private callIndex As UInt16 = 0
    ''' <summary>
    ''' Hands out indexes from 1 to 65531. From 65530 the next index is 65531; from 65531 the
    ''' counter first resets to 0 and then hands out 1, so the UInt16 never overflows.
    ''' </summary>
    Private Function GetNextCallIndex() As UInt16
        If callIndex > 65530 Then
            callIndex = 0
        End If
        callIndex += 1
        Return callIndex
    End Function
    ''' <summary>
    ''' Maps call index to ClassTaxiCallVoiceChannel. Keys are boxed UInt16 values, and a boxed
    ''' Integer with the same number is not an equal key, so every lookup has to pass a UInt16.
    ''' </summary>
    Private callVoiceHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Public Function GetCallVoiceHashCount() As Integer
        Return callVoiceHash.Count
    End Function
    Public Function GetCallVoice(callIndex As UInt16) As ClassTaxiCallVoiceChannel
        Return callVoiceHash(callIndex)
    End Function
    ''' <summary>
    ''' Registers a new call under the next index and returns that index. Fragments are added later
    ''' through the other AddCallVoice overload, and the entry stays until RemoveCallVoice.
    ''' </summary>
    Public Function AddCallVoice(phoneNum As String, callSrc As EnumAccessDeviceType, srcChannel As Byte, userID As String, pressKey As Integer) As UInt16
        Dim callIndex As UInt16 = GetNextCallIndex()
        Dim tmpCvc As New ClassTaxiCallVoiceChannel(userID)
        ' Removing before adding leaves exactly one subscription, so each userCallAckEvent of the
        ' call is relayed once.
        RemoveHandler tmpCvc.userCallAckEvent, AddressOf userCallAck
        AddHandler tmpCvc.userCallAckEvent, AddressOf userCallAck
        tmpCvc.CallIndex = callIndex
        tmpCvc.callPhoneNum = phoneNum
        tmpCvc.CallSrc = callSrc
        tmpCvc.Channel = srcChannel
        tmpCvc.pressKey = pressKey
        ' Hashtable.Add throws on a key that is already present, so an old call has to be removed
        ' before the counter wraps back to its index.
        callVoiceHash.Add(callIndex, tmpCvc)
        Return callIndex
    End Function
    ''' <summary>
    ''' Unhooks the relay before removing the call, so a removed call no longer raises
    ''' userCallAckEvent through this class. An unknown id gives Nothing, and removing a missing key
    ''' does not throw.
    ''' </summary>
    Public Sub RemoveCallVoice(callID As UInt16)
        Try
            Dim tmpCvc As ClassTaxiCallVoiceChannel = callVoiceHash(callID)
            If tmpCvc IsNot Nothing Then
                RemoveHandler tmpCvc.userCallAckEvent, AddressOf userCallAck
            End If
            callVoiceHash.Remove(callID)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveCallVoice")
        End Try
    End Sub
    ''' <summary>
    ''' Relays a call's answer event with the same arguments, so subscribers only need to listen to
    ''' this class and not to each call.
    ''' </summary>
    Public Sub userCallAck(ByVal o As Object, ByVal callDate As DateTime, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult, callData() As Byte)
        RaiseEvent userCallAckEvent(o, callDate, callIndex, callPhoneNum, callSrc, userID, acked, callData)
    End Sub
    Public Event userCallAckEvent(ByVal o As Object, ByVal callDate As DateTime, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType, ByVal userID As String, ByVal acked As EnumTaxiCallAckResult, callData() As Byte)

    ''' <summary>
    ''' Appends one fragment to a registered call. It returns False when the call is unknown or
    ''' callData is Nothing; `And` evaluates both tests, which here are plain null checks.
    ''' </summary>
    Public Function AddCallVoice(callIndex As UInt16, callData() As Byte) As Boolean
        Dim cvc As ClassTaxiCallVoiceChannel = GetCallVoice(callIndex)
        If cvc IsNot Nothing And callData IsNot Nothing Then
            cvc.CallVoiceData.Add(callData)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' driverAckRecordHash can be read out and replaced, for example to keep drivers' win times
    ''' across instances.
    ''' </summary>
    Public Function GetdriverAckRecordHash() As SortedDictionary(Of String, DateTime)
        Return driverAckRecordHash
    End Function
    Public Sub SetdriverAckRecordHash(dah As SortedDictionary(Of String, DateTime))
        ' Passing Nothing gives an empty table, so DoCallDelay always has a table to look drivers
        ' up in.
        If dah IsNot Nothing Then
            driverAckRecordHash = dah
        Else
            driverAckRecordHash = New SortedDictionary(Of String, DateTime)
        End If
    End Sub
    ''' <summary>
    ''' Maps tid to the time that driver last won a call; BatchDoCallDelaySub updates it after each
    ''' choice.
    ''' </summary>
    Private driverAckRecordHash As New SortedDictionary(Of String, DateTime)

    ''' <summary>
    ''' Maps a call index (UInt16) to a SortedList of tid and ClassCallAckVehicle for each driver
    ''' who answered. The entry is created by the first answer and removed by BatchDoCallDelaySub
    ''' once a winner is chosen.
    ''' </summary>
    Private callAckVehicleTmpHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Writes each driver as tid--time with no separator between entries.
    ''' </summary>
    Public Function GetDriverAckList() As String
        Dim sb As New Text.StringBuilder
        For Each kv In driverAckRecordHash
            sb.AppendFormat("{0}--{1}", kv.Key, kv.Value)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Runs when the 3-second collection window of a call ends. It picks one answering driver and
    ''' hands the choice to BatchDoCallDelaySub. Drivers with no earlier win are preferred;
    ''' otherwise the driver with the oldest last win is chosen.
    ''' </summary>
    Public Sub DoCallDelay(sender As Object, e As Timers.ElapsedEventArgs)
        Try
            ' SetCallVoiceAcked stores the call index in name, the sending object in tag and the
            ' broadcast type in flag.
            Dim sender1 As ClassMyTimer = DirectCast(sender, ClassMyTimer)
            Dim callIndex As UInt16 = sender1.name
            Dim flag As Integer = sender1.flag
            Dim tag As Object = sender1.tag
            Try
                ' The timer is stopped and disposed at once, so each call's window ends exactly
                ' once.
                sender1.Stop()
                sender1.Dispose()
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "DoCallDelay_timer" & ex.StackTrace)
            End Try
            ClassMyLog.WriteEntry($"定时到，判断{callIndex},flag:{flag}")
            Dim tmpVehicleList As SortedList(Of String, ClassCallAckVehicle) = callAckVehicleTmpHash(callIndex)

            If tmpVehicleList IsNot Nothing Then
                SyncLock tmpVehicleList
                    ' A copy is taken under the list's lock, because SetCallVoiceAcked may still
                    ' be adding late answers to the original.
                    tmpVehicleList = New SortedList(Of String, ClassCallAckVehicle)(tmpVehicleList)
                End SyncLock
                ClassMyLog.WriteEntry($"存在这个单{callIndex},抢单车辆数量:{tmpVehicleList.Count}")
                Dim needAckList As New List(Of ClassCallAckVehicle)
                For Each tid As String In tmpVehicleList.Keys
                    If driverAckRecordHash.ContainsKey(tid) = False Then
                        '该司机未应答过叫车
                        needAckList.Add(tmpVehicleList(tid))
                    End If
                Next
                If needAckList.Count > 0 Then
                    ' Sorting by b against a puts the latest ackDate first: with A at 10:00:01 and
                    ' B at 10:00:02, neither having won before, B is chosen.
                    needAckList.Sort(Function(a, b) b.ackDate.CompareTo(a.ackDate))
                    Dim tid As String = needAckList(0).tid
                    BatchDoCallDelaySub(tid, tmpVehicleList, tag, flag, needAckList(0).vno, "DoCallDelay444444")
                Else
                    ClassMyLog.WriteEntry($"司机都已抢过单")
                    Dim tmpHashDate As New List(Of KeyValuePair(Of String, DateTime))
                    For Each tid As String In tmpVehicleList.Keys
                        If driverAckRecordHash.ContainsKey(tid) Then
                            Dim dt As Date = driverAckRecordHash(tid)
                            Dim kv1 As New KeyValuePair(Of String, DateTime)(tid, dt)
                            tmpHashDate.Add(kv1)
                        End If
                    Next
                    If tmpHashDate.Count > 0 Then
                        ' Ascending order puts the oldest last win first: with A last winning at
                        ' 09:00 and B at 09:30, A is chosen.
                        tmpHashDate.Sort(Function(a, b) a.Value.CompareTo(b.Value))
                        Dim tid As String = tmpHashDate(0).Key
                        ClassMyLog.WriteEntry($"单号{callIndex}找到司机的应答记录,给{tid}发")
                        BatchDoCallDelaySub(tid, tmpVehicleList, tag, flag, tmpVehicleList(tid).vno, "DoCallDelay22222")
                    Else
                        ' In this branch the first key of the SortedList is used, which is the
                        ' smallest tid in sort order.
                        Dim tid As String = tmpVehicleList.Keys(0)
                        ClassMyLog.WriteEntry($"单号{callIndex}没有找到司机的应答记录,给{tid}发")
                        BatchDoCallDelaySub(tid, tmpVehicleList, tag, flag, tmpVehicleList(tid).vno, "DoCallDelay11111")
                    End If
                End If
            Else
                ClassMyLog.WriteEntry($"没有找到单号:{callIndex}")
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "DoCallDelay" & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Makes tid the winner of cav's call at once, without waiting for the window. It sets the
    ''' answer fields, clears the fragments so nothing more is sent, records the phone's success and
    ''' raises only the success event. The collection timer still fires later, and
    ''' BatchDoCallDelaySub then finds IsAcked set and sends failure notices to the others.
    ''' </summary>
    Public Sub BatchDoCallDelaySubForceAck(tid As String, tag As Object, flag As Integer, ackVno As String, subFunction As String, cav As ClassCallAckVehicle)
        Try
            If ackVno.Length = 0 Then
                ClassMyLog.WriteEntry($"车牌号长度为0，1111，tid:{tid}, flag:{flag}, ackVno:{ackVno}, subFunction:{subFunction}")
            End If
            Dim tmpCallVoice As ClassTaxiCallVoiceChannel = GetCallVoice(cav.callIndex)
            If tmpCallVoice IsNot Nothing Then
                tmpCallVoice.IsAcked = True
                tmpCallVoice.AckTid = tid
                tmpCallVoice.AckDate = Now
                tmpCallVoice.AckVno = ackVno
                tmpCallVoice.CallVoiceData.Clear()
                ' CUShort makes the key a UInt16, which matches how AddCallVoice stored the call.
                callVoiceHash(CUShort(cav.callIndex)) = tmpCallVoice
                SetCallSuccess(cav.callPhoneNum, ackVno)
                ' flag selects between the voice and non-voice variants of the event; any other
                ' value raises nothing.
                Select Case flag
                    Case 1
                        RaiseEvent SendQiangDanSuccessAckToDriverVoice(tag, cav)
                    Case 2
                        RaiseEvent SendQiangDanSuccessAckToDriverNoneVoice(tag, cav)
                End Select
            Else
                ClassMyLog.WriteEntry($"单号{cav.callIndex}的叫车语音不存在")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchDoCallDelaySubForceAck" & subFunction & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Settles a call for winner tid among the drivers in tidList. If the call is not yet answered,
    ''' it is marked, its fragments are cleared, every other driver gets a failure event and tid
    ''' gets the success event. If it was already answered, only failure events go out, naming the
    ''' earlier winner. In both cases the answer list is dropped, the call leaves the queue and
    ''' tid's win time is recorded.
    ''' </summary>
    Public Sub BatchDoCallDelaySub(tid As String, tidList As SortedList(Of String, ClassCallAckVehicle), tag As Object, flag As Integer, ackVno As String, subFunction As String)
        Try
            If ackVno.Length = 0 Then
                ClassMyLog.WriteEntry($"车牌号长度为0，2222,tid:{tid}, ackVno:{ackVno}, subFunction:{subFunction}")
            End If
            ' The call index is taken from the winner's entry, and CUShort keeps the key type that
            ' callVoiceHash and callAckVehicleTmpHash use.
            Dim callIndex As UInt16 = CUShort(tidList(tid).callIndex)
            Dim tmpCallVoice As ClassTaxiCallVoiceChannel = GetCallVoice(callIndex)
            If tmpCallVoice IsNot Nothing Then
                ' Only the first winner of a call sets the answer fields; later runs leave AckVno
                ' and AckTid unchanged.
                If tmpCallVoice.IsAcked = False Then
                    tmpCallVoice.IsAcked = True
                    tmpCallVoice.AckTid = tid
                    tmpCallVoice.AckDate = Now
                    tmpCallVoice.AckVno = ackVno
                    tmpCallVoice.CallVoiceData.Clear()
                    '应该清空语音内容，防止发送
                    callVoiceHash(callIndex) = tmpCallVoice
                    For Each tmp As String In tidList.Keys
                        If tmp <> tid Then
                            Dim cav As ClassCallAckVehicle = tidList(tmp)
                            Select Case flag
                                Case 1
                                    RaiseEvent SendQiangDanFailAckToDriverVoice(tag, cav, tmpCallVoice.AckVno, tmpCallVoice.AckTid)
                                Case 2
                                    RaiseEvent SendQiangDanFailAckToDriverNoneVoice(tag, cav, tmpCallVoice.AckVno, tmpCallVoice.AckTid)
                            End Select

                        End If
                    Next
                    Dim cav1 As ClassCallAckVehicle = tidList(tid)
                    ' Recording the success makes BatchEndUpLoadVoice refuse this phone for the
                    ' next 120 seconds.
                    SetCallSuccess(cav1.callPhoneNum, ackVno)

                    Select Case flag
                        Case 1
                            RaiseEvent SendQiangDanSuccessAckToDriverVoice(tag, tidList(tid))
                        Case 2
                            RaiseEvent SendQiangDanSuccessAckToDriverNoneVoice(tag, tidList(tid))
                    End Select
                Else
                    ' Here the call was answered earlier, for example by a forced answer, so tid
                    ' receives nothing and the others are told the existing AckVno and AckTid.
                    For Each tmp As String In tidList.Keys
                        If tmp <> tid Then
                            Dim cav As ClassCallAckVehicle = tidList(tmp)
                            Select Case flag
                                Case 1
                                    RaiseEvent SendQiangDanFailAckToDriverVoice(tag, cav, tmpCallVoice.AckVno, tmpCallVoice.AckTid)
                                Case 2
                                    RaiseEvent SendQiangDanFailAckToDriverNoneVoice(tag, cav, tmpCallVoice.AckVno, tmpCallVoice.AckTid)
                            End Select

                        End If
                    Next
                End If


                ' A later answer for the same index starts a fresh list and timer in
                ' SetCallVoiceAcked; that run finds IsAcked set and takes the failure-only branch.
                callAckVehicleTmpHash.Remove(callIndex)

                ' Queued broadcasts for this call are dropped, and the rest keep their order. The
                ' lock is the shared queue lock, so the replacement does not race other queue
                ' users.
                SyncLock sendQueueLock
                    If GetSendQueueByCallIndex(callIndex) IsNot Nothing Then
                        Dim tmpQueue As New Queue(Of ClassDelaySendPara)
                        Dim sdpArr As ClassDelaySendPara() = sendQueue.ToArray
                        For Each sdp In sdpArr
                            If sdp.srcIndex <> callIndex Then
                                tmpQueue.Enqueue(sdp)
                            End If
                        Next
                        sendQueue = tmpQueue
                    End If

                End SyncLock


                ' The win time is updated in both branches, including when the call had already
                ' been answered, which moves tid back in the order DoCallDelay uses.
                If driverAckRecordHash.ContainsKey(tid) = True Then
                    driverAckRecordHash(tid) = Now
                Else
                    driverAckRecordHash.Add(tid, Now)
                End If
            Else
                ClassMyLog.WriteEntry($"单号{callIndex}的叫车语音不存在")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchDoCallDelaySub" & subFunction & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Success events go to the winning driver; flag 1 raises the voice variant and flag 2 the
    ''' non-voice one.
    ''' </summary>
    Public Event SendQiangDanSuccessAckToDriverVoice(ByVal o As Object, cav As ClassCallAckVehicle)
    Public Event SendQiangDanSuccessAckToDriverNoneVoice(ByVal o As Object, cav As ClassCallAckVehicle)

    ''' <summary>
    ''' Failure events go to each losing driver, together with the winner's plate and tid.
    ''' </summary>
    Public Event SendQiangDanFailAckToDriverVoice(ByVal o As Object, cav As ClassCallAckVehicle, ackVno As String, ackTid As String)
    Public Event SendQiangDanFailAckToDriverNoneVoice(ByVal o As Object, cav As ClassCallAckVehicle, ackVno As String, ackTid As String)
    ''' <summary>
    ''' 设置送抢答单的数据
    ''' </summary>
    ''' <param name="callIndex"></param>
    ''' <param name="tid"></param>
    ''' <param name="ackVno"></param>
    ''' <param name="sendObj"></param>
    ''' <param name="flag">广播类型</param>
    Public Function SetCallVoiceAcked(callIndex As UInt16, tid As String, ackVno As String, sendObj As Object, flag As Integer, lng As Decimal, lat As Decimal, itcp As TITCP, oriData As Byte(), callPhoneNum As String, driverPhone As String, userId As String, isForceAck As Boolean, driverName As String) As Boolean
        Try
            ClassMyLog.WriteEntry($"收到叫车语音抢答，callIndex:{callIndex}, tid:{tid}, ackVno:{ackVno}, flag:{flag},userId:{userId}")
            If ackVno.Length = 0 Then
                ClassMyLog.WriteEntry($"收到叫车语音抢答，车牌号长度为0，callIndex:{callIndex}, tid:{tid}, ackVno:{ackVno}, flag:{flag},userId:{userId},isForceAck:{isForceAck}")
            End If


            ' The first answer for a call creates its driver list and starts the 3-second window
            ' that ends in DoCallDelay.
            If callAckVehicleTmpHash(callIndex) Is Nothing Then '不存在这个单
                Dim ackVehicleSubTmpHash As New SortedList(Of String, ClassCallAckVehicle)
                Dim cav As New ClassCallAckVehicle
                cav.vno = ackVno
                cav.ackDate = Now
                cav.tid = tid
                cav.lng = lng
                cav.lat = lat
                cav.itcp = itcp
                cav.oriData = oriData
                cav.callIndex = callIndex
                cav.driverPhoneNum = driverPhone
                cav.callPhoneNum = callPhoneNum
                cav.driverName = driverName
                ackVehicleSubTmpHash.Add(tid, cav)
                callAckVehicleTmpHash.Add(callIndex, ackVehicleSubTmpHash)
                ' The timer carries what DoCallDelay needs: the call index in name, the sending
                ' object in tag and the broadcast type in flag.
                Dim sender As New ClassMyTimer(3000)
                sender.name = callIndex
                sender.tag = sendObj
                sender.flag = flag
                sender.transObj = {userId}
                sender.Start()
                RemoveHandler sender.Elapsed, AddressOf DoCallDelay
                AddHandler sender.Elapsed, AddressOf DoCallDelay
                ' A forced answer wins at once, while the timer still runs, so that later answers
                ' get failure notices.
                If isForceAck = True Then
                    BatchDoCallDelaySubForceAck(tid, sendObj, flag, ackVno, "SetCallVoiceAcked121", cav)
                End If

            Else
                Dim ackVehicleSubTmpHash As SortedList(Of String, ClassCallAckVehicle) = callAckVehicleTmpHash(callIndex)
                If ackVehicleSubTmpHash IsNot Nothing Then
                    ' A second answer from the same tid within the window is only logged; the
                    ' first answer's time and position stay.
                    If ackVehicleSubTmpHash.ContainsKey(tid) = False Then
                        Dim cav As New ClassCallAckVehicle
                        cav.vno = ackVno
                        cav.ackDate = Now
                        cav.tid = tid
                        cav.lng = lng
                        cav.lat = lat
                        cav.itcp = itcp
                        cav.oriData = oriData
                        cav.callIndex = callIndex
                        cav.driverPhoneNum = driverPhone
                        cav.callPhoneNum = callPhoneNum
                        cav.driverName = driverName
                        ' Adds under the list's lock, the same lock DoCallDelay takes while
                        ' copying the list.
                        SyncLock ackVehicleSubTmpHash
                            ackVehicleSubTmpHash.Add(tid, cav)
                        End SyncLock
                        If isForceAck = True Then
                            BatchDoCallDelaySubForceAck(tid, sendObj, flag, ackVno, "SetCallVoiceAcked123", cav)
                        End If
                    Else
                        ClassMyLog.WriteEntry($"{callIndex}存在，目前数量:{ackVehicleSubTmpHash.Count},tid已存在:{tid}")
                    End If
                Else
                    ' The entry was found a moment ago but is now Nothing, so the answer is
                    ' dropped rather than a new window being started.
                    ClassMyLog.WriteEntry($"{callIndex}不存在，不创建")
                End If
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetCallVoiceAcked" & ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Returns the first queued request for the call, or Nothing. The Integer parameter is compared
    ''' by value with the UInt16 srcIndex, and callers hold sendQueueLock.
    ''' </summary>
    Private Function GetSendQueueByCallIndex(callIndex As Integer) As ClassDelaySendPara
        Dim tmpArr() As ClassDelaySendPara = sendQueue.ToArray()
        For Each sdp As ClassDelaySendPara In tmpArr
            If sdp.srcIndex = callIndex Then
                Return sdp
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps every argument of a delayed BatchFirstVoice call, so the timer can replay it once the
    ''' request reaches the head.
    ''' </summary>
    Private Class ClassDelaySendPara
        Public Property depLat As Double
        Public Property depLng As Double
        Public Property companyInfoManager As New ClassTaxiCompanyInfoManager
        Public Property dbsn As Integer
        ''' <summary>
        ''' sendDate starts as the creation time; BatchEndUpLoadVoice moves it later when the
        ''' request queues behind others, and the timers measure windows from it.
        ''' </summary>
        Public Property sendDate As Date = Now
        Public Property writeFile As Boolean
        Public Property srcIndex As UInt16
        Public Property tid As String
        Public Property channelID As Byte
        Public Property data As Byte()
        Public Property isSingleTest As Boolean
        Public Property emptyData As Byte()
        Public Property itcp As TITCP
        Public Property gbSendCache As ClassTaxiVoiceSendCache
        Public Property phoneNum As String
        Public Property callSrc As EnumAccessDeviceType
        Public Property callChannel As Byte

        ''' <summary>
        ''' Used only for logging; it leaves out the voice bytes and the connection.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"callChannel:{callChannel}, callSrc:{callSrc},channelID:{channelID}, phoneNum:{phoneNum}, srcIndex:{srcIndex}, tid:{tid}"
        End Function
    End Class
    ''' <summary>
    ''' Builds the instance from a terminal's first report. ChannelUpdate stores the position and
    ''' judges zones before InitZones loads the zones for this UserId.
    ''' </summary>
    Public Sub New(userId As String, tid As String, channelId As Byte, itcp As TITCP, isWriteLog As Boolean, lng As Double, lat As Double, isValide As EnumIsValideGps, accState As EnumIsPowerOn, loadOnState As EnumLoadOnState, dbStr As String)
        Me.UserId = userId
        ChannelUpdate(tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState)
        Me.zonesTerminalsManager.InitZones(dbStr, UserId)
    End Sub
    ''' <summary>
    ''' Builds the instance without a position and without loading zones; ReinitZonesTerminals can
    ''' load them later.
    ''' </summary>
    Public Sub New(userId As String, tid As String, channelId As Byte, itcp As TITCP, isWriteLog As Boolean)
        Me.UserId = userId
        ChannelUpdate(tid, channelId, itcp, isWriteLog)
    End Sub

    Public Property UserId() As String
        Get
            Return userIDValue
        End Get
        Set(Value As String)
            userIDValue = Value
        End Set
    End Property
    Private userIDValue As String
    ''' <summary>
    ''' Maps channel id to ClassTaxiVoiceChannel; it is created with the instance, and channels are
    ''' added by ChannelUpdate when first seen.
    ''' </summary>
    Private channelHashValue As New ClassHashtableHelper(Of ClassTaxiVoiceChannel)
    Public ReadOnly Property ChannelHash As ClassHashtableHelper(Of ClassTaxiVoiceChannel)
        Get
            Return channelHashValue
        End Get
    End Property
    Public Function GetChannelHashCount() As Integer
        Return ChannelHash.GetCount
    End Function
    Public Function GetChannelHashDetails() As String
        Try
            Dim sb As New Text.StringBuilder
            For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                sb.AppendLine(tc.ToString)
            Next
            Return sb.ToString
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetChannelHashDetails")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Removes tid from its channel and returns the channel's own result; an unknown channel id
    ''' gives 失败_通道不存在.
    ''' </summary>
    Public Function ChannelDelete(tid As String, channelId As Byte) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                If ChannelHash.isContainsKey(channelId) Then
                    Return ChannelHash.GetValue(channelId).RemoveTerminal(tid)
                Else
                    Return EnumVoiceCmdResult.失败_通道不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelDelete")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Adds tid to channel channelId and creates the channel when it is not there yet. An
    ''' AddTerminal result of -1 means the channel is full.
    ''' </summary>
    Public Function ChannelUpdate(tid As String, channelId As Byte, itcp As TITCP, isWriteLog As Boolean) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                If ChannelHash.isContainsKey(channelId) Then
                    If ChannelHash.GetValue(channelId).AddTerminal(tid, itcp) = -1 Then
                        Return EnumVoiceCmdResult.失败_频道内通话数量已满
                    Else
                        Return EnumVoiceCmdResult.成功
                    End If
                Else
                    ' A new channel is created with this terminal already in it and is subscribed
                    ' to the force-speaker timeout and speak-over events before it is stored.
                    Dim ntc As New ClassTaxiVoiceChannel(channelId, tid, itcp, isWriteLog)
                    RemoveHandler ntc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    RemoveHandler ntc.SpeakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler ntc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    AddHandler ntc.SpeakOverEvent, AddressOf SubSpeakOverEvent
                    ChannelHash.Add(channelId, ntc)
                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    Public Function GetPositionHashCount() As Integer
        Return positionHash.Count
    End Function
    ''' <summary>
    ''' Stores the terminal's new position, runs the zone judgement on it, then joins or creates the
    ''' channel exactly like the overload without a position.
    ''' </summary>
    Public Function ChannelUpdate(tid As String, channelId As Byte, itcp As TITCP, isWriteLog As Boolean, lng As Double, lat As Double, isValide As EnumIsValideGps, accState As EnumIsPowerOn, loadOnState As EnumLoadOnState) As EnumVoiceCmdResult
        Try
            Dim tmpSm As New ClassSendMsg
            tmpSm.MyTerminalID = tid
            tmpSm.MyRecLongtitude = lng
            tmpSm.MyRecLatitude = lat
            tmpSm.IsValideGpsInfo = isValide
            tmpSm.IsLoadOn = loadOnState
            tmpSm.IsPowerOn = accState
            ' Replaces or adds the whole position entry; a report with invalid GPS is still stored
            ' and is later skipped by the distance search.
            If positionHash(tid) IsNot Nothing Then
                positionHash(tid) = tmpSm
            Else
                positionHash.Add(tid, tmpSm)
            End If
            ' The zone judgement runs before any channel work, so it still happens when joining
            ' the channel fails.
            zonesTerminalsManager.BatchZoneJudge(tmpSm)
            If ChannelHash IsNot Nothing Then
                If ChannelHash.isContainsKey(channelId) Then
                    If ChannelHash.GetValue(channelId).AddTerminal(tid, itcp) = -1 Then
                        Return EnumVoiceCmdResult.失败_频道内通话数量已满
                    Else
                        Return EnumVoiceCmdResult.成功
                    End If
                Else
                    Dim ntc As New ClassTaxiVoiceChannel(channelId, tid, itcp, isWriteLog)
                    RemoveHandler ntc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    RemoveHandler ntc.SpeakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler ntc.RemoveTimeOutForceSpeaker, AddressOf RemoveForceSpeakMan
                    AddHandler ntc.SpeakOverEvent, AddressOf SubSpeakOverEvent
                    ChannelHash.Add(channelId, ntc)
                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Passes the channel's speak-over event on with this instance's UserId added.
    ''' </summary>
    Public Sub SubSpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal data() As Byte)
        RaiseEvent speakOverEvent(o, tid, channelId, startTime, endTime, data, UserId)
    End Sub
    Public Event speakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal data() As Byte, ByVal userID As String)

    ''' <summary>
    ''' Maps a force-speaking tid to a ClassTaxiChairman with its TargetChannel, where 0 stands for
    ''' all channels. While a tid has an entry, its broadcasts and single sends are refused and its
    ''' voice is routed by the target instead of its own channel.
    ''' </summary>
    Private chairManSpeakHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Maps a listening tid to the channel it follows, where 0 means all traffic. Entries decide
    ''' which voice is copied to channel 0 for listeners.
    ''' </summary>
    Private chairManListenHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Handles a channel's force-speaker timeout as well as direct calls from ReqForceSpeak;
    ''' channelID is not used to pick the entry.
    ''' </summary>
    Public Sub RemoveForceSpeakMan(ByVal o As Object, ByVal forceMan As String, ByVal channelID As Byte)
        Try
            If chairManSpeakHash.ContainsKey(forceMan) Then
                chairManSpeakHash.Remove(forceMan)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "RemoveForceSpeakMan")
        End Try
    End Sub

    ''' <summary>
    ''' The channel decides whether tid may speak; the lookup only maps a missing channel or table
    ''' to an error result.
    ''' </summary>
    Public Function ReqSpeak(tid As String, channelId As Byte, itcp As TITCP) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                If ChannelHash.isContainsKey(channelId) Then
                    Return ChannelHash.GetValue(channelId).ReqSpeaking(tid)
                Else
                    Return EnumVoiceCmdResult.失败_通道不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_ReqSpeak")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Returns 成功 even when the channel is unknown, since ending a call that does not exist needs
    ''' no action.
    ''' </summary>
    Public Function EndSpeak(tid As String, channelId As Byte, itcp As TITCP, writeFile As Boolean) As EnumVoiceCmdResult
        Try
            If writeFile Then
                ClassMyLog.WriteEntry($"收到结束通话,tid:{tid},channelID:{channelId}")
            End If

            If ChannelHash IsNot Nothing AndAlso ChannelHash.isContainsKey(channelId) Then
                Dim ntc As ClassTaxiVoiceChannel = ChannelHash.GetValue(channelId)
                If writeFile Then
                    ClassMyLog.WriteEntry($"收到结束通话存在于一般通话表,tid:{tid},channelID:{channelId}")
                End If
                ntc.EndSpeaking(tid)
            End If

            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_EndSpeak")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Removes the listen entry; a tid that was not listening still gets 成功.
    ''' </summary>
    Public Function ReqEndListen(tid As String, writeFile As Boolean, channelID As Byte) As EnumVoiceCmdResult
        Try
            If chairManListenHash IsNot Nothing AndAlso chairManListenHash.Contains(tid) Then
                If writeFile Then
                    ClassMyLog.WriteEntry($"收到结束监听存在于监听表,tid:{tid},channelID:{channelID}")
                End If
                chairManListenHash.Remove(tid)
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReqEndListen")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Ends tid's force speak on its target channel, or on every channel when the target is 0. The
    ''' entry in chairManSpeakHash is not removed here; ReqForceSpeak removes it through
    ''' RemoveForceSpeakMan afterwards.
    ''' </summary>
    Public Function ReqEndForceSpeak(tid As String, writeFile As Boolean, channelID As Byte) As EnumVoiceCmdResult
        Try
            If chairManSpeakHash IsNot Nothing AndAlso chairManSpeakHash.Contains(tid) Then
                If writeFile Then
                    ClassMyLog.WriteEntry($"收到结束通话存在于强插表,tid:{tid},channelID:{channelID}")
                End If
                Dim cm As ClassTaxiChairman = chairManSpeakHash(tid)
                If cm.TargetChannel <> 0 Then
                    ChannelHash.GetValue(cm.TargetChannel).EndForceSpeak(cm.tid)
                Else
                    For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                        If tc IsNot Nothing Then
                            tc.EndForceSpeak(cm.tid)
                        End If
                    Next
                End If
            End If
            Return EnumVoiceCmdResult.成功
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReqEndListen")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Starts a force speak by forceTerminalID on targetChannel, or on every channel except 0 when
    ''' targetChannel is 0. An earlier force speak on a different target is ended and its entry
    ''' removed first.
    ''' </summary>
    Public Function ReqForceSpeak(targetChannel As Byte, forceTerminalID As String, itcp As TITCP, writeFile As Boolean, emptyData() As Byte) As EnumVoiceCmdResult
        Try
            If ChannelHash Is Nothing Then Return EnumVoiceCmdResult.失败_内存表未初始化
            Dim chm As ClassTaxiChairman = chairManSpeakHash(forceTerminalID)
            If chm IsNot Nothing Then
                ' Asking again for the same target is refused as already in a call.
                If chm.TargetChannel = targetChannel Then
                    Return EnumVoiceCmdResult.失败_您已在通话中
                Else
                    ' An earlier all-channels force speak is ended on every channel before the
                    ' entry is removed.
                    If chm.TargetChannel = 0 Then
                        ReqEndForceSpeak(forceTerminalID, False, chm.TargetChannel)
                        RemoveForceSpeakMan(Me, forceTerminalID, chm.TargetChannel)
                    Else
                    Dim vc As ClassTaxiVoiceChannel = ChannelHash.GetValue(chm.TargetChannel)
                    If vc IsNot Nothing Then
                        vc.EndForceSpeak(forceTerminalID)
                        RemoveForceSpeakMan(vc, forceTerminalID, chm.TargetChannel)
                    End If
                    End If
                End If
            End If
            ' For target 0 the result of each channel is not checked, and the method returns 成功
            ' after trying all channels except 0.
            If targetChannel = 0 Then
                For Each vc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                    If vc.ChannelID <> 0 Then
                        BatchForceSpeak(forceTerminalID, targetChannel, emptyData, writeFile, vc)
                    End If
                Next
                Return EnumVoiceCmdResult.成功
            Else
                Dim vc As ClassTaxiVoiceChannel = ChannelHash.GetValue(targetChannel)
                If vc Is Nothing Then
                    Return EnumVoiceCmdResult.失败_通道不存在
                Else
                    Return BatchForceSpeak(forceTerminalID, targetChannel, emptyData, writeFile, vc)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReqForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function

    ''' <summary>
    ''' Records or retargets the listen entry first, then reports success only when the listener is
    ''' logged in on channel 0. The entry is kept even when the result is a failure.
    ''' </summary>
    Public Function ReqListen(targetChannel As Byte, forceTerminalID As String, itcp As TITCP, writeFile As Boolean, emptyData() As Byte) As EnumVoiceCmdResult
        Try
            If chairManListenHash Is Nothing Then
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
            Dim chm As ClassTaxiChairman = chairManListenHash(forceTerminalID)
            If chm IsNot Nothing Then
                If chm.TargetChannel = targetChannel Then
                    Return EnumVoiceCmdResult.失败_您已在监听中
                Else
                    ' An existing listener is moved to the new target rather than getting a second
                    ' entry.
                    chm.TargetChannel = targetChannel
                    chairManListenHash(forceTerminalID) = chm
                End If
            Else
                chm = New ClassTaxiChairman(forceTerminalID, targetChannel)
                chairManListenHash.Add(forceTerminalID, chm)

            End If
            If ChannelHash Is Nothing Then Return EnumVoiceCmdResult.失败_内存表未初始化
            ' Channel 0 carries the copies for listeners, so the listener must be logged in there.
            Dim vc0 As ClassTaxiVoiceChannel = ChannelHash.GetValue(0)
            If vc0 Is Nothing Then
                Return EnumVoiceCmdResult.失败_通道不存在
            Else
                If vc0.IsContainsTerminal(forceTerminalID) Is Nothing Then
                    Return EnumVoiceCmdResult.失败_终端不存在
                Else
                    Return EnumVoiceCmdResult.成功
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReqListen")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function
    ''' <summary>
    ''' Asks the channel to let forceTerminalID take over from its current speaker. On success the
    ''' force-speak entry is stored, with the first success keeping its target.
    ''' </summary>
    Private Function BatchForceSpeak(forceTerminalID As String, targetChannel As Byte, emptyData() As Byte, writeFile As Boolean, tc As ClassTaxiVoiceChannel) As EnumVoiceCmdResult
        Try
            Dim tmp As EnumVoiceCmdResult = tc.ForceSpeak(forceTerminalID, emptyData, writeFile, tc.SpeakingTerminal)
            If tmp = EnumVoiceCmdResult.成功 Then
                Dim cm As New ClassTaxiChairman(forceTerminalID, targetChannel)
                ' With target 0 this runs once per channel, and only the first success adds the
                ' entry, so the stored target stays 0.
                If chairManSpeakHash.Contains(forceTerminalID) = False Then
                    chairManSpeakHash.Add(forceTerminalID, cm)
                End If
                Return EnumVoiceCmdResult.成功
            Else
                Return tmp
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchForceSpeak")
        End Try
        Return EnumVoiceCmdResult.失败
    End Function
    ''' <summary>
    ''' Routes a voice packet from srcTid. A force speaker's voice goes to its target, or to every
    ''' channel except 0. Other voice follows its source channel: channel 0 is forwarded to channel
    ''' 9, channel 9 is dropped while another terminal holds it, and any other channel speaks within
    ''' itself. Listeners then receive copies through channel 0.
    ''' </summary>
    Public Function SendVoice(srcTid As String, srcChannelID As Byte, voiceData() As Byte, isSingleTest As Boolean, writeFile As Boolean, srcData() As Byte) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                Dim cm As ClassTaxiChairman = chairManSpeakHash(srcTid)
                If cm IsNot Nothing Then
                    ' Target 0 sends to every channel except 0, and each channel receives its own
                    ' ChannelID as the target.
                    If cm.TargetChannel = 0 Then
                        For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                            If tc.ChannelID <> 0 Then
                                tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "对所有的讲话", srcChannelID, tc.ChannelID)
                            End If
                        Next
                    Else
                        Dim tc As ClassTaxiVoiceChannel = ChannelHash.GetValue(cm.TargetChannel)
                        If tc IsNot Nothing Then
                            tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "对单个频道讲话", srcChannelID, tc.ChannelID)
                        End If
                    End If
                Else
                    If ChannelHash.isContainsKey(srcChannelID) Then
                        Dim tc As ClassTaxiVoiceChannel = ChannelHash.GetValue(srcChannelID)
                        Select Case srcChannelID
                            ' Voice from channel 0 is forwarded to channel 9 and the method
                            ' returns at once, so listeners get no copy of it.
                            Case 0
                                If writeFile Then
                                    ClassMyLog.WriteEntry($"来自0频道的数据:{srcTid}，需要给第九频道转发")
                                End If
                                Dim c1 As Byte = 9
                                Dim tc9 As ClassTaxiVoiceChannel = ChannelHash.GetValue(c1)
                                If tc9 IsNot Nothing Then
                                    tc9.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "给九频道转发", srcChannelID, tc9.ChannelID)
                                    If writeFile Then
                                        ClassMyLog.WriteEntry($"来自0频道的数据:{srcTid}，给第九频道转发")
                                    End If
                                End If
                                Return EnumVoiceCmdResult.成功
                            ' On channel 9 the voice is not passed to tc.SendVoice here. With
                            ' another terminal speaking it returns early; otherwise only the
                            ' listener copies below are made.
                            Case 9
                                Dim c1 As Byte = 9
                                Dim tc9 As ClassTaxiVoiceChannel = ChannelHash.GetValue(c1)
                                If tc9 IsNot Nothing AndAlso (tc9.IsSpeaking = True And srcTid <> tc9.SpeakingTerminal And tc9.SpeakingTerminal.Length > 0) Then
                                    Return EnumVoiceCmdResult.成功
                                End If
                            Case Else
                                tc.SendVoice(voiceData, srcTid, isSingleTest, writeFile, srcData, "其它", srcChannelID, tc.ChannelID)
                        End Select
                    Else
                        ClassMyLog.WriteEntry($"{srcChannelID}通道不存在")
                    End If
                End If
                If chairManListenHash IsNot Nothing Then
                    ' Enumerating a clone keeps the loop stable if ReqListen or ReqEndListen
                    ' change the table meanwhile.
                    For Each kv In DirectCast(chairManListenHash.Clone(), Hashtable)
                        If kv IsNot Nothing Then
                            Dim de As DictionaryEntry = kv
                            Dim tc As ClassTaxiChairman = de.Value
                            If writeFile Then
                                ClassMyLog.WriteEntry($"有{chairManListenHash.Count}个，{tc.tid}想监听{tc.TargetChannel}频道:")
                            End If

                            Dim tmpC As Byte = 0
                            ' A listener with target 0 receives every voice that reaches this
                            ' point, through channel 0.
                            If tc.TargetChannel = 0 Then
                                Dim c As ClassTaxiVoiceChannel = ChannelHash.GetValue(tmpC)
                                If c IsNot Nothing Then
                                    c.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                    If writeFile Then
                                        ClassMyLog.WriteEntry($"给监听人发送数据:{c.ToString}")
                                    End If
                                Else
                                    If writeFile Then
                                        ClassMyLog.WriteEntry("监听，通道0不存在")
                                    End If
                                End If
                            Else
                                ' A listener with a set target receives only voice whose source
                                ' channel matches that target.
                                If srcChannelID = tc.TargetChannel Then
                                    Dim c As ClassTaxiVoiceChannel = ChannelHash.GetValue(tmpC)
                                    If c IsNot Nothing Then
                                        c.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                        If writeFile Then
                                            ClassMyLog.WriteEntry($"给监听人：{c.ForceMan}发送数据")
                                        End If
                                    Else
                                        If writeFile Then
                                            ClassMyLog.WriteEntry("监听1，通道0不存在")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next

                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoice")
        End Try

        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Broadcasts a command to every channel except the source channel, passing positions, this
    ''' UserId's cached company info, the call and the zones so each channel can pick its
    ''' recipients. It is refused while srcTid is force speaking, and listeners then receive copies
    ''' through channel 0.
    ''' </summary>
    Public Function SendVoiceMsgToAll(srcTid As String, srcChannelID As Byte, voiceData() As Byte, isSingleTest As Boolean, writeFile As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, cmdResult As EnumVoiceCmdResult, sendCache As ClassTaxiVoiceSendCache, sendTidList As List(Of String), companyInfoManager As ClassTaxiCompanyInfoManager, cvc As ClassTaxiCallVoiceChannel) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                Dim cm As ClassTaxiChairman = chairManSpeakHash(srcTid)

                If cm IsNot Nothing Then
                    If writeFile Then
                        ClassMyLog.WriteEntry(String.Format("{0}的广播失败_当前有人在强插,srcTid:{1}, srcChannelID:{2}", System.Enum.GetName(GetType(EnumVoiceCmd), cmd), srcTid, srcChannelID))
                    End If
                    Return EnumVoiceCmdResult.失败_当前有人在强插
                Else
                    If writeFile Then
                        ClassMyLog.WriteEntry(String.Format("开始发送命令{0}的广播,来自Tid:{1}, srcChannelID:{2}", System.Enum.GetName(GetType(EnumVoiceCmd), cmd), srcTid, srcChannelID))
                    End If
                    For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                        If tc.ChannelID <> srcChannelID Then
                            ' callIndex here is the class field, the last index handed out or set,
                            ' and not necessarily the index of cvc.
                            tc.SendVoiceMsgToAll(voiceData, srcTid, isSingleTest, writeFile, srcData, cmd, cmdResult, sendCache, sendTidList, positionHash, companyInfoManager.GetCompanyInfoByCompanyIDOnlyCache(UserId), cvc, zonesTerminalsManager, callIndex)
                            If writeFile Then
                                ClassMyLog.WriteEntry($"给通道{tc.ChannelID}群发来自通道{srcChannelID}TID为{srcTid}的命令：{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}")
                            End If
                        Else
                            If writeFile Then
                                ClassMyLog.WriteEntry($"源与目的通道相同,不给通道{tc.ChannelID}发送来自通道{srcChannelID}TID为{srcTid}的命令：{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}")
                            End If
                        End If
                    Next
                    If writeFile Then
                        ClassMyLog.WriteEntry($"发送命令{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}的广播结束,发送来自通道{srcChannelID}TID为{srcTid}")
                    End If
                End If
                If chairManListenHash IsNot Nothing Then
                    ' The listen table is enumerated directly here, unlike SendVoice, which works
                    ' on a clone.
                    For Each kv In chairManListenHash
                        If kv IsNot Nothing Then
                            Dim de As DictionaryEntry = kv
                            Dim tc As ClassTaxiChairman = de.Value
                            If writeFile Then
                                ClassMyLog.WriteEntry($"共有{chairManListenHash.Count}个主控，{tc.tid}想监听{tc.TargetChannel}频道:")
                                ClassMyLog.WriteEntry($"给监听人,发送数据,通道0不存在1, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid}")
                            End If
                            Dim tmpC As Byte = 0
                            If tc.TargetChannel = 0 Then
                                Dim c As ClassTaxiVoiceChannel = ChannelHash.GetValue(tmpC)
                                If c IsNot Nothing Then
                                    c.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                    If writeFile Then
                                        ClassMyLog.WriteEntry($"给监听人,发送数据1, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid},vcn:{c.ToString}")
                                    End If
                                Else
                                    If writeFile Then
                                        ClassMyLog.WriteEntry($"给监听人,发送数据,通道0不存在1, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid},vcn:{c?.ToString}")
                                    End If
                                End If
                            Else
                                If srcChannelID = tc.TargetChannel Then
                                    Dim c As ClassTaxiVoiceChannel = ChannelHash.GetValue(tmpC)
                                    If c IsNot Nothing Then
                                        c.SendVoiceForListen(voiceData, tc.tid, isSingleTest, writeFile, srcTid)
                                        If writeFile Then
                                            ClassMyLog.WriteEntry($"给监听人,发送数据, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid},vcn:{c.ToString}")
                                        End If
                                    Else
                                        If writeFile Then
                                            ClassMyLog.WriteEntry($"通道0不存在,给监听人,发送数据, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid}")
                                        End If
                                    End If
                                Else
                                    If writeFile Then
                                        ClassMyLog.WriteEntry($"给监听人,发送数据, srcChannelID:{srcChannelID} = tc.TargetChannel:{tc.TargetChannel},srcTid:{srcTid}")
                                    End If

                                End If
                            End If
                        End If
                    Next

                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll1" & ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' True when at least one listener follows targetChannel; for 0 that means a listener of all
    ''' traffic.
    ''' </summary>
    Public Function IsTargetChannelIsListended(targetChannel As Byte, writeFile As Boolean) As Boolean
        Try
            If chairManListenHash IsNot Nothing Then
                For Each kv In chairManListenHash
                    If kv IsNot Nothing Then
                        Dim de As DictionaryEntry = kv
                        Dim tc As ClassTaxiChairman = de.Value
                        Dim c As Byte = targetChannel
                        If tc.TargetChannel = c Then
                            Return True
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsTargetChannelIsListended")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Sends the command only to the channel equal to srcChannel, skipping excludeTcp. Channel 0
    ''' also receives it when a listener follows channel 0. With srcChannel 3 and one such listener,
    ''' channels 3 and 0 both get the command.
    ''' </summary>
    Public Function SendVoiceMsgToAll(srcTid As String, excludeTcp As TITCP, isSingleTest As Boolean, writeFile As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, cmdResult As EnumVoiceCmdResult, srcChannel As Byte) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                    If tc.ChannelID = srcChannel Then
                        tc.SendVoiceMsgToAll(srcData, excludeTcp, isSingleTest, writeFile, srcData, cmd, cmdResult)
                        If writeFile Then
                            ClassMyLog.WriteEntry($"给通道{tc.ChannelID}，发送来自通道{0}TID为{srcTid}的命令：{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}")
                        End If
                    End If
                Next
                Dim c As Byte = 0
                If IsTargetChannelIsListended(c, writeFile) Then
                    Dim tc As ClassTaxiVoiceChannel = ChannelHash.GetValue(c)
                    If tc IsNot Nothing Then
                        tc.SendVoiceMsgToAll(srcData, excludeTcp, isSingleTest, writeFile, srcData, cmd, cmdResult)
                    End If

                End If
                If writeFile Then
                    ClassMyLog.WriteEntry($"发送命令{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}的广播结束")
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll" & ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Sends the command to every channel, each skipping excludeTcp, with no check for force
    ''' speakers or listeners.
    ''' </summary>
    Public Function SendVoiceMsgToAll(srcTid As String, excludeTcp As TITCP, isSingleTest As Boolean, writeFile As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, cmdResult As EnumVoiceCmdResult) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                    tc.SendVoiceMsgToAll(srcData, excludeTcp, isSingleTest, writeFile, srcData, cmd, cmdResult)
                    If writeFile Then
                        ClassMyLog.WriteEntry($"给通道{tc.ChannelID}，发送来自通道{0}TID为{srcTid}的命令：{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}")
                    End If
                Next
                If writeFile Then
                    ClassMyLog.WriteEntry($"发送命令{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}的广播结束")
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToAll" & ex.StackTrace)
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Sends to one terminal through the source channel and is refused while srcTid is force
    ''' speaking. An unknown source channel still returns 成功 without sending.
    ''' </summary>
    Public Function SendVoiceMsgToSingle(srcTid As String, srcChannelID As Byte, voiceData() As Byte, isSingleTest As Boolean, writeFile As Boolean, srcData() As Byte, cmd As EnumVoiceCmd, cmdResult As EnumVoiceCmdResult, dstTcp As TITCP, dstTid As String, callIndex As UInt16) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then
                Dim cm As ClassTaxiChairman = chairManSpeakHash(srcTid)
                If cm IsNot Nothing Then
                    Return EnumVoiceCmdResult.失败_当前有人在强插
                Else
                    If ChannelHash.isContainsKey(srcChannelID) Then
                        Dim tc As ClassTaxiVoiceChannel = ChannelHash.GetValue(srcChannelID)
                        tc.SendVoiceMsgToSingle(voiceData, srcTid, isSingleTest, writeFile, srcData, cmd, cmdResult, dstTcp, dstTid, callIndex)
                    End If
                End If
            Else
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToSingle")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
    ''' <summary>
    ''' Finds the first channel where dstTid is logged in and sends through that login's connection.
    ''' The class field callIndex goes with the message, and sb gathers the log.
    ''' </summary>
    Public Function SendVoiceMsgToSingle(dstTid As String, voiceData() As Byte, isSingleTest As Boolean, writeFile As Boolean, cmd As EnumVoiceCmd, cmdResult As EnumVoiceCmdResult, sb As Text.StringBuilder) As EnumVoiceCmdResult
        Try
            If ChannelHash IsNot Nothing Then

                sb.AppendFormat("开始发送,dstTid:{0},voiceData:{1},callIndex:{2}", dstTid, BitConverter.ToString(voiceData), callIndex)
                For Each tc As ClassTaxiVoiceChannel In ChannelHash.GetList()
                    Dim li As ClassTerminalLoginInfo = tc.IsContainsTerminal(dstTid)
                    If li IsNot Nothing Then
                        sb.AppendFormat("开始发送，找到li,ChannelID:{0},callIndex:{1}", tc.ChannelID, callIndex)
                        tc.SendVoiceMsgToSingle(voiceData, dstTid, isSingleTest, writeFile, voiceData, cmd, cmdResult, li.ITcp, dstTid, callIndex)
                        Return EnumVoiceCmdResult.成功
                    End If
                Next
            Else
                sb.AppendFormat("ChannelHash is nothing,callIndex:{0}", callIndex)
                Return EnumVoiceCmdResult.失败_子内存表未初始化

            End If
            ' Also reached when no channel holds dstTid, so 成功 does not prove that anything was
            ' sent.
            Return EnumVoiceCmdResult.成功

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceUserID_SendVoiceMsgToSingle")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function
End Class
End Namespace
