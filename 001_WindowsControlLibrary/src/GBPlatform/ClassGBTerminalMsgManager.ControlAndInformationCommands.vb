' Builds downlink command bodies for GB terminals and sends them, and turns uplink batch position
' bodies into events. The usual path serializes a body and skips the send when serialization
' returns Nothing. Otherwise it passes the body to BatchSendMsg with a message ID and an
' acknowledgement flag; two overloads use ClassTerminalManager.SendMsgToTerminal with a CRC list
' instead. Each question download is added to questionDownloadList when it is sent, so
' CmdGetQuestionAnswer can later match an uplink answer by serial number and answer ID and remove
' it. Voice packets wait per terminal in voiceAdvMsgHash and voiceAdvMsgHashTTS, and each
' acknowledgement removes the acked packet and sends the next.
Imports CommonDll
Imports NetLibrary
Imports ClassLibraryGB
Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager

	''' <summary>
	''' Body length picks the parser: exactly 28 bytes is read as a basic position record, and any
	''' other length as an extended record whose parser also gets the raw frame, source command and
	''' original data. An event is raised only when FromBytes returns True, so a failed parse raises
	''' nothing and logs nothing.
	''' </summary>
	Public Sub BatchPosition(body As Byte(), mc As ClassGBMsgContent, crcList As ClassCrcSendByte, isNeedAck As EnumGBIsNeedAck, recBytes() As Byte, isBatchUpload As Boolean, srcCmd As EnumGBMsgDefine, oriData As Byte(), is24bitLoadOn As Boolean)
		Try
			If body.Length = 28 Then
				Dim d As New ClassGBBasicPositionInfo
				If d.FromBytes(body, mc.SimCard, is24bitLoadOn, _gbProtocolType) Then
					RaiseEvent recTerminalBasicPositionInfo(recBytes, d, mc, isNeedAck, isBatchUpload, body, oriData)
				End If

			Else
				Dim d0 As New ClassGBExtPositionInfo
				If d0.FromBytes(body, mc.SimCard, recBytes, srcCmd, oriData, is24bitLoadOn, _gbProtocolType) Then
					RaiseEvent recTerminalExtPositionInfo(recBytes, d0, mc, isNeedAck, isBatchUpload, body)
				End If
			End If

		Catch ex As Exception
			' The hex dump of oriData is added to the log entry so the frame that failed can be
			' traced.
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPosition" & BitConverter.ToString(oriData))
		End Try
	End Sub
	Public Sub TerminalRegisterACK(mc As ClassGBMsgContent, track As ClassGBTerminalRegisterAck)
		Try
			' ToBytes is called once for the check and again for the send, so the bytes sent are
			' the second result; the register reply is flagged 不用确认.
			If track.ToBytes IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.终端注册应答, track.ToBytes, mc, EnumGBIsNeedAck.不用确认)
			Else
				ClassMyLog.WriteEntry("ClassGBTerminalRegisterAck 信息解析失败")
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "TerminalRegisterACK")
		End Try
	End Sub

	Public Sub CmdDataDownLoadTransMit(simcard As String, itcp As TITCP, type As EnumGBDataTransType, body As Byte(), udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' tobyte(body.Length) sets the upper bound to body.Length, which gives one byte more
			' than body. The transfer type goes at index 0 and body follows, so a 3-byte body
			' gives 4 bytes: type, b0, b1, b2.
			Dim tobyte(body.Length) As Byte
			Dim t As Integer = 0
			tobyte(t) = type
			t += 1
			Array.Copy(body, 0, tobyte, t, body.Length)
			BatchSendMsg(EnumGBMsgDefine.数据转传_应答, simcard, tobyte, itcp, EnumGBIsNeedAck.不用确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdDataDownLoadTransMit")
		End Try
	End Sub


	Public Sub CmdTerminalUnreg(simCard As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' Dim b(0) followed by ReDim Preserve b(-1) leaves a zero-length array, so the message
			' carries an empty body but still asks for acknowledgement.
			Dim b(0) As Byte
			ReDim Preserve b(-1)
			BatchSendMsg(EnumGBMsgDefine.终端注销, simCard, b, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalUnreg")
		End Try
	End Sub

	Public Sub CmdQueryPosition(simCard As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim byteTosend(0) As Byte
			' Same trick as above: the body is empty and acknowledgement is required.
			ReDim Preserve byteTosend(-1)
			BatchSendMsg(EnumGBMsgDefine.查岗, simCard, byteTosend, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdQueryPosition")

		End Try
	End Sub

	Public Sub CmdPositionTrack(tid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, interval As Integer, continueTime As Integer)
		Try
			' The body is 6 bytes: bytes 0-1 hold the 2-byte conversion of interval and bytes 2-5
			' the 4-byte conversion of continueTime, in whatever byte order the two helpers
			' produce. The pre-sized temp arrays are replaced by the helper results, and the
			' copies assume those results are at least 2 and 4 bytes long.
			Dim trackBody(5) As Byte
			Dim intervalTemp(1) As Byte
			intervalTemp = ModulePacket.ConvertShortToArray(interval)
			Dim contTemp(3) As Byte
			contTemp = CommonDll.ModulePublic.ConvertInt32ToArray(continueTime)

			Array.Copy(intervalTemp, 0, trackBody, 0, 2)
			Array.Copy(contTemp, 0, trackBody, 2, 4)

			BatchSendMsg(EnumGBMsgDefine.位置跟踪, tid, trackBody, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdPositionTrack")
		End Try
	End Sub

	Public Sub CmdTerminalControlReset(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		' Reset and restore-defaults share CmdTerminalControlNormal and differ only in the control
		' command; both are sent without acknowledgement.
		CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.终端复位, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
	End Sub

	Public Sub CmdTerminalControlRestoreDefault(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		CmdTerminalControlNormal(terminalID, EnumGBTerminalControlCmd.终端恢复出厂设置, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)
	End Sub

	Private Sub CmdTerminalControlNormal(terminalID As String, cmd As EnumGBTerminalControlCmd, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, isNeedAck As EnumGBIsNeedAck)
		Try
			' The body comes from CmdNormal(cmd); the log tag reads CmdTerminalReset for every
			' command that passes through here.
			BatchSendMsg(EnumGBMsgDefine.终端控制, terminalID, CmdNormal(cmd), itcp, isNeedAck, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalReset")
		End Try
	End Sub

	Public Sub CmdTerminalControlUpgrade(serverIp As String, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, Optional tcpPort As UInt16 = 0, Optional udpPort As UInt16 = 0, Optional time As UInt16 = 3600, Optional ftpUsername As String = Nothing, Optional ftpPass As String = Nothing, Optional hdVer As String = Nothing, Optional firmVer As String = Nothing)
		Try
			' The byte-building overload gets Nothing as its fourth argument. When it returns
			' Nothing, the method exits without sending or logging. time defaults to 3600 and both
			' ports to 0 when the caller leaves them out.
			Dim b As Byte() = CmdTerminalControlUpgrade(serverIp, tcpPort, udpPort, Nothing, hdVer, firmVer, time, ftpUsername, ftpPass)
			If b Is Nothing Then Exit Sub
			BatchSendMsg(EnumGBMsgDefine.终端控制, terminalID, b, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlUpgrade")

		End Try
	End Sub

	Public Sub CmdTerminalControl(controlTypeId As EnumVehicleControlTypeId, controlType As EnumMsgOprMode, terminalID As String, itcp As NetLibrary.TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' tobeSend starts as a zero-length array, and only the door control type grows it to
			' the three bytes 0, 1, controlType. Any other controlTypeId is therefore sent with an
			' empty body.
			Dim tobeSend(-1) As Byte
			Select Case controlTypeId
				Case EnumVehicleControlTypeId.车门
					ReDim Preserve tobeSend(2)
					tobeSend(0) = 0
					tobeSend(1) = 1
					tobeSend(2) = controlType
			End Select
			BatchSendMsg(EnumGBMsgDefine.车辆控制, terminalID, tobeSend, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControl")

		End Try
	End Sub

	Public Sub CmdTerminalControl(cutStatus As ClassGBVehicleControlFlag.车门控制, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' The door status is packed through ClassGBVehicleControl into a single control byte,
			' which is the whole body.
			Dim controlTemp As New ClassGBVehicleControl
			controlTemp.ControlFlag.Door = cutStatus
			Dim b(0) As Byte
			b(0) = controlTemp.ToByte

			BatchSendMsg(EnumGBMsgDefine.车辆控制, terminalID, b, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControl")
		End Try
	End Sub

	Public Sub CmdTerminalControl(cutStatus As EnumGBTerminalControlCmd, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' Sends any terminal control command without acknowledgement, the same path that reset
			' and restore-defaults take.
			CmdTerminalControlNormal(terminalID, cutStatus, itcp, udpServer, ip, port, EnumGBIsNeedAck.不用确认)

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControl")
		End Try
	End Sub

	Public Sub CmdInformationService(cis As ClassGBInformationService, terminalid As String, ITCP As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' The three information methods share one pattern: serialize, and send with
			' acknowledgement only when serialization yields bytes; otherwise nothing happens.
			Dim b As Byte() = cis.ToBytes
			If b IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.信息服务, terminalid, b, ITCP, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
			End If
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdInformationService")

		End Try
	End Sub

	Public Sub CmdInformationDB(dd As ClassGBInformationDB, terminalid As String, itcp As NetLibrary.TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim dbt As Byte() = dd.ToBytes
			If dbt IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.信息分类点播_点播_取消, terminalid, dbt, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
			End If

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdInformationDB")

		End Try
	End Sub

	Public Sub CmdInformationDDMenuSet(iDDMS As ClassGBInfomationDDSet, terminalid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim ddmst As Byte() = iDDMS.ToBytes

			If ddmst IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.信息点播菜单设置, terminalid, ddmst, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
			End If

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdInformationDDMenuSet")

		End Try
	End Sub

	''' <summary>
	''' Reads bytes 0-1 as the serial number of the answered question download and byte 2 as the
	''' answer ID. On a match the answer is removed from that download's list, so a repeat of the
	''' same answer no longer matches it; with no match Nothing is returned. The method falls
	''' through to return qa only after an exception, for example from a body shorter than 3 bytes,
	''' and qa then holds whatever AnswerID was read.
	''' </summary>
	Public Function CmdGetQuestionAnswer(body As Byte()) As ClassGBQuestionAnswer
		Dim qa As New ClassGBQuestionAnswer
		Try
			Dim i As Integer = 0

			Dim sn As UInt32 = ModulePacket.GetWordFromByte(body, i)
			i += 2
			qa.AnswerID = body(i)
			Dim index As Integer = 0
			' index receives the matching download's position in questionDownloadList, so the
			' removal below targets that same entry.
			Dim q As ClassGBQuestionAnswer = GetQuestionAnswerInQDL(sn, qa.AnswerID, index)
			If q IsNot Nothing Then
				questionDownloadList(index).QuestionAnswerList.Remove(q)
			End If

			Return q

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetQuestionAnswer")
		End Try
		Return qa
	End Function

	''' <summary>
	''' Scans in list order and returns the answer from the first download whose SerialNoForAck
	''' equals serialNo and whose IsContainsAnswerId gives a non-negative position. index is set
	''' only on a match and is left unchanged otherwise.
	''' </summary>
	Private Function GetQuestionAnswerInQDL(serialNo As UInt16, answerID As Byte, ByRef index As Integer) As ClassGBQuestionAnswer
		Try
			Dim i As Integer = 0
			For Each qd As ClassGBQuestionDownload In questionDownloadList
				If qd.SerialNoForAck = serialNo Then
					Dim x As Integer = qd.IsContainsAnswerId(answerID)
					If x >= 0 Then
						index = i
						Return qd.QuestionAnswerList(x)
					End If
				End If
				' The manual counter tracks the For Each position, so index matches the list slot
				' of qd.
				i += 1
			Next
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetQuestionAnswerInQDL")

		End Try
		Return Nothing
	End Function

	Public Sub CmdQuestionAnswer(qd As ClassGBQuestionDownload, serialNo As UInt16, terminalid As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			' Builds a three-byte body: the 2-byte serial conversion in bytes 0-1 and, in byte 2,
			' the AnswerID of the first entry in qd's answer list. An empty answer list throws and
			' is only logged, so nothing is sent.
			Dim byteTosend(2) As Byte
			Array.Copy(ModulePacket.ConvertShortToArray(serialNo), 0, byteTosend, 0, 2)
			byteTosend(2) = qd.QuestionAnswerList(0).AnswerID
			BatchSendMsg(EnumGBMsgDefine.提问应答, terminalid, byteTosend, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdQuestionAnswer")
		End Try
	End Sub

	Public Sub CmdQuestionDownload(qd As ClassGBQuestionDownload, terminalid As String, itcp As NetLibrary.TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim qdt As Byte() = qd.ToBytes
			If qdt IsNot Nothing Then
				' The download is recorded before sending so that CmdGetQuestionAnswer can match
				' uplink answers against it. It is added only when ToBytes produced a body, and
				' this class removes single answers from it but never the download itself.
				questionDownloadList.Add(qd)
				BatchSendMsg(EnumGBMsgDefine.提问下发, terminalid, qdt, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
			End If

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdQuestionDownload")
		End Try
	End Sub

	Public Sub CmdEventBatchEvent(ces As ClassGBEventSet, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim b As Byte() = ces.Tobytes
			If b IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.事件设置, terminalID, b, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
			End If

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdEventBatchEvent1")

		End Try
	End Sub

	''' <summary>
	''' Same body as the other overload, but delivered through
	''' ClassTerminalManager.SendMsgToTerminal with the CRC list instead of BatchSendMsg.
	''' </summary>
	Public Sub CmdEventBatchEvent(crcList As ClassCrcSendByte, ces As ClassGBEventSet, terminalID As String, tm As ClassTerminalManager)
		Try
			Dim tobesend As Byte() = ces.Tobytes
			If tobesend IsNot Nothing Then
				tm.SendMsgToTerminal(EnumGBMsgDefine.事件设置, terminalID, tobesend, crcList)
			End If

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdEventBatchEvent")

		End Try
	End Sub

	Public Sub CmdEventDeleteAllEvent(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
		Try
			Dim eda(0) As Byte
			' A single byte with the delete-all set type is the whole body; no event entries
			' follow it.
			eda(0) = EnumGBEventSetType.删除终端所有现有事件
			BatchSendMsg(EnumGBMsgDefine.事件设置, terminalID, eda, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdEventDeleteAllEvent")

		End Try
	End Sub

	Public Sub CmdEventDeleteAllEvent(terminalID As String, tm As ClassTerminalManager, crcList As ClassCrcSendByte)
		Try
			Dim eda(0) As Byte
			eda(0) = EnumGBEventSetType.删除终端所有现有事件
			' Same one-byte body, sent through the terminal manager with the CRC list.
			tm.SendMsgToTerminal(EnumGBMsgDefine.事件设置, terminalID, eda, crcList)

		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdEventDeleteAllEvent")

		End Try
	End Sub

	''' <summary>
	''' isNeedAck defaults to requiring acknowledgement; callers can pass 不用确认 to send without it.
	''' </summary>
	Public Sub CmdSendTextMsgToTerminal(txtMsg As ClassGBTextMsg, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, Optional isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.需要确认)
		Try
			Dim tobesend As Byte() = txtMsg.ToBytes
			If tobesend IsNot Nothing Then
				BatchSendMsg(EnumGBMsgDefine.文本信息下发, terminalID, tobesend, itcp, isNeedAck, udpServer, ip, port)
			End If


		Catch ex As Exception
			ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendMsgToTerminal")

		End Try
	End Sub


	''' <summary>
	''' Returns the first stored pair whose key equals tid, so a terminal's packets come out in
	''' collection order. When none matches, it returns a pair whose value is Nothing, which callers
	''' test. A stored pair with a Nothing value looks the same as no pair.
	''' </summary>
	Private Function GetKVFromHashTTS(tid As String) As KeyValuePair(Of String, Byte())
		For Each kv In voiceAdvMsgHashTTS

			If kv.Key = tid Then
				Return kv
			End If
		Next

		Return New KeyValuePair(Of String, Byte())(tid, Nothing)
	End Function

	''' <summary>
	''' The head pair for a terminal is the packet awaiting acknowledgement, and ackIndex appears
	''' only in log text. A successful ack removes that head and sends the next pair for the same
	''' terminal, returning silently if either lookup finds nothing. Failures and message errors are
	''' only logged, with 0 in place of packet data, and nothing is resent. An empty collection is
	''' logged as fully sent whatever the result.
	''' </summary>
	Public Sub CmdSendAdvMsgToTerminalTTS(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, ackIndex As Byte, result As EnumACKResult)
		If voiceAdvMsgHashTTS.Count > 0 Then
			Select Case result
				Case EnumACKResult.成功_确认
					Dim kvTts As KeyValuePair(Of String, Byte())
					kvTts = GetKVFromHashTTS(terminalID)
					If kvTts.Value Is Nothing Then Exit Sub
					' Removing the found pair makes the next lookup return the following packet
					' for this terminal.
					voiceAdvMsgHashTTS.Remove(kvTts)
					kvTts = GetKVFromHashTTS(terminalID)
					If kvTts.Value Is Nothing Then Exit Sub
					BatchSendMsg(EnumGBMsgDefine.数据下行透传指令, terminalID, kvTts.Value, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，发送下一包{2}", terminalID, ackIndex - 1, ackIndex))


				Case EnumACKResult.失败
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，失败，重发{2}", terminalID, ackIndex, 0))

				Case EnumACKResult.消息有误
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，消息有误:{2}", terminalID, ackIndex, 0))

			End Select

		Else
			ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，已发完", terminalID, ackIndex))

		End If
	End Sub

	''' <summary>
	''' Packets are keyed by (terminalID, packet index). For example, a success ack of 2 removes
	''' (tid, 2), sends (tid, 3) and logs 2 and 3; a failure resends (tid, 2); a message error only
	''' logs that packet's hex. When no entry exists for ackIndex + 1, as for the last packet or
	''' index 255, every result reaches the Else branch. That branch only logs completion, so the
	''' last packet's entry stays and a failure on it is not resent.
	''' </summary>
	Public Sub CmdSendAdvMsgToTerminal(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, ackIndex As Byte, result As EnumACKResult)
		' Packets remain while this terminal still has an entry for the index after ackIndex.
		If ackIndex < Byte.MaxValue AndAlso voiceAdvMsgHash.ContainsKey(New KeyValuePair(Of String, Byte)(terminalID, CByte(ackIndex + 1))) Then

			Select Case result
				Case EnumACKResult.成功_确认
					voiceAdvMsgHash.Remove(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
					ackIndex += 1
					' ackIndex is incremented before this lookup, so the log reports ackIndex - 1
					' as the acknowledged packet and ackIndex as the one just sent.
					Dim tobeSend As Byte() = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
					If tobeSend Is Nothing Then Exit Sub
					BatchSendMsg(EnumGBMsgDefine.数据下行透传指令, terminalID, tobeSend, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，发送下一包{2}", terminalID, ackIndex - 1, ackIndex))

				Case EnumACKResult.失败
					' On failure the same packet is sent again with acknowledgement and is not
					' removed, so its next acknowledgement is handled the same way.
					Dim tobeSend As Byte() = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
					If tobeSend Is Nothing Then Exit Sub

					BatchSendMsg(EnumGBMsgDefine.数据下行透传指令, terminalID, tobeSend, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，失败，重发{2}", terminalID, ackIndex, BitConverter.ToString(tobeSend)))

				Case EnumACKResult.消息有误
					Dim tobeSend As Byte() = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, ackIndex))
					If tobeSend Is Nothing Then Exit Sub
					ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，消息有误:{2}", terminalID, ackIndex, BitConverter.ToString(tobeSend)))

			End Select

		Else
			ClassMyLog.WriteEntry(String.Format("终端{0}的确认{1}，已发完", terminalID, ackIndex))

		End If
	End Sub



End Class
End Namespace
