' Builds binary frames for a voice terminal protocol, and for acknowledgements writes them
' straight to a TCP connection. The three call-voice builders share one payload layout: call
' source, phone channel, call index, length-prefixed ASCII phone and, for the upload, raw voice
' bytes. Each builder hands its payload to EscapeTerminalPack, which wraps it with the flags,
' command, BCD ids, channel and a two-byte length. Every builder logs exceptions and returns
' Nothing instead of throwing, so callers must check for Nothing before sending.
Imports CommonDll

Namespace Voice
Public Module ModuleFunction

    ''' <summary>
    ''' Every frame built here starts with this byte and ends with endFlag, including the shorter
    ''' acknowledgement frame.
    ''' </summary>
    Const headFlag As Byte = &H7E
    Const endFlag As Byte = &H7F


    Public Function EndSendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte,
                                     ByVal callIndex As Short, ByVal phone As String) As Byte()
        Try
            ' VB array bounds are upper indices, so the trailing -1 makes the length exactly 5
            ' plus the phone length; an 11-digit phone gives a 16-byte payload. A null phone
            ' throws here and yields Nothing.
            Dim msg(0 + 1 + 1 + 2 + 1 + phone.Length - 1) As Byte
            Dim k As Integer = 0
            msg(k) = callSrc
            k += 1
            msg(k) = phoneChannel
            k += 1
            Dim t = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
            Array.Copy(t, 0, msg, k, t.Length)
            k += t.Length
            ' Narrowing to a byte means a phone longer than 255 characters throws, is logged, and
            ' yields Nothing. ASCII encoding writes one byte per character, so the prefix matches
            ' the copied bytes.
            msg(k) = phone.Length
            k += 1
            t = System.Text.Encoding.ASCII.GetBytes(phone)
            Array.Copy(t, 0, msg, k, t.Length)
            Return EscapeTerminalPack(EnumVoiceCmd.结束上传叫车语音, tid, userID, channelID, msg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EndSendCallVoice")
        End Try
        Return Nothing
    End Function

    Public Function SendHeart(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
        ' Heartbeat, login and logout carry no payload, so each frame is the 21-byte envelope with
        ' a zero length.
        Return EscapeTerminalPack(EnumVoiceCmd.心跳包_设备空闲, tid, userID, channelID, {})
    End Function

    Public Function SendLogin(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
        Return EscapeTerminalPack(EnumVoiceCmd.登陆, tid, userID, channelID, {})
    End Function
    Public Function SendLogOut(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte) As Byte()
        Return EscapeTerminalPack(EnumVoiceCmd.注销, tid, userID, channelID, {})
    End Function

    Public Function SendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte,
        ByVal callIndex As Short, ByVal phone As String, ByVal voiceData As Byte()) As Byte()
        Try
            ' Same layout as the request, with the voice bytes appended and no length prefix of
            ' their own; they are whatever follows the phone. A null voiceData throws and yields
            ' Nothing.
            Dim msg(0 + 1 + 1 + 2 + 1 + phone.Length + voiceData.Length - 1) As Byte
            Dim k As Integer = 0
            msg(k) = callSrc
            k += 1
            msg(k) = phoneChannel
            k += 1
            Dim t = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
            Array.Copy(t, 0, msg, k, t.Length)
            k += t.Length
            msg(k) = phone.Length
            k += 1
            t = System.Text.Encoding.ASCII.GetBytes(phone)
            Array.Copy(t, 0, msg, k, t.Length)
            k += t.Length
            Array.Copy(voiceData, 0, msg, k, voiceData.Length)
            Return EscapeTerminalPack(EnumVoiceCmd.上传叫车语音, tid, userID, channelID, msg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCallVoice")
        End Try
        Return Nothing
    End Function

    Public Function ReqSendCallVoice(ByVal userID As String, ByVal tid As String, ByVal channelID As Byte, ByVal callSrc As EnumAccessDeviceType, ByVal phoneChannel As Byte,
        ByVal callIndex As Short, ByVal phone As String) As Byte()
        Try
            Dim msg(0 + 1 + 1 + 2 + 1 + phone.Length - 1) As Byte
            Dim k As Integer = 0
            msg(k) = callSrc
            k += 1
            msg(k) = phoneChannel
            k += 1
            Dim t = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
            Array.Copy(t, 0, msg, k, t.Length)
            k += t.Length
            msg(k) = phone.Length
            k += 1
            t = System.Text.Encoding.ASCII.GetBytes(phone)
            Array.Copy(t, 0, msg, k, t.Length)
            Return EscapeTerminalPack(EnumVoiceCmd.申请上传叫车语音, tid, userID, channelID, msg)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReqSendCallVoice")
        End Try
        Return Nothing
    End Function


    Public Function EscapeTerminalPack(ByVal cmd As EnumVoiceCmd, ByVal srcID As String, ByVal userID As String, ByVal channelID As Byte, ByVal content As Byte()) As Byte()
        Try
            ' Length is 21 plus content: 1 head, 1 cmd, 10 for the BCD tid, 5 for the BCD userID,
            ' 1 channel, 2 length, content, 1 end flag.
            Dim result(0 + 1 + 1 + 10 + 5 + 1 + 2 + content.Length + 1 - 1) As Byte
            Dim index As Integer = 0
            result(index) = headFlag
            index += 1
            result(index) = cmd
            index += 1
            ' The 10- and 5-byte slots assume the BCD helper returns exactly that many bytes. A
            ' longer result pushes later fields past the end, Array.Copy throws, and Nothing is
            ' returned.
            Dim t As Byte() = NetLibrary.ModuleBCD.GetBCDArrayBf(srcID, 20)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            t = NetLibrary.ModuleBCD.GetBCDArrayBf(userID, 10)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            result(index) = channelID
            index += 1
            ' The payload length goes in as a Short, so content over 32767 bytes fails the
            ' conversion and the frame becomes Nothing.
            t = NetLibrary.ModulePacket.ConvertShortToArray(content.Length)
            Array.Copy(t, 0, result, index, t.Length)
            index += t.Length
            Array.Copy(content, 0, result, index, content.Length)
            index += content.Length
            result(index) = endFlag
            Return result
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EscapeTerminalPack")
        End Try
        Return Nothing
    End Function

    Public Sub SendAckCmd(ByVal cmd As EnumVoiceCmd, ByVal result As EnumVoiceCmdResult, ByVal data As Byte(), ByVal itcp As NetLibrary.TITCP, ByVal writeFile As Boolean, ByVal targetTid As String)
        Try
            ' Acknowledgements drop the ids and channel and add a result byte, so the length is 6
            ' plus data.
            Dim msg(0 + 1 + 1 + 1 + 2 + 1 + data.Length - 1) As Byte
            Dim k As Integer = 0
            msg(k) = headFlag
            k += 1
            msg(k) = cmd
            k += 1
            msg(k) = result
            k += 1
            Dim dataLen As UInt16 = data.Length
            ' The length is written high byte first, so 300 data bytes give 0x01 then 0x2C. Data
            ' over 65535 bytes fails the UInt16 conversion.
            msg(k) = (dataLen >> 8) And &HFF
            k += 1
            msg(k) = dataLen And &HFF
            k += 1
            Array.Copy(data, 0, msg, k, data.Length)
            k += data.Length
            msg(k) = endFlag
            ' The frame is sent only on a connected socket. A disconnected one drops it without a
            ' log entry, while a missing connection is logged when writeFile is set.
            If Not itcp Is Nothing Then
                If itcp.Connected Then
                    itcp.Send(msg)
                    If writeFile Then
                        ClassMyLog.WriteEntry($" SendAckCmd 向{targetTid}发送命令{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}，结果{System.Enum.GetName(GetType(EnumVoiceCmdResult), result)}, hex:{BitConverter.ToString(msg)}")
                    End If
                End If
            Else
                If writeFile Then
                    ClassMyLog.WriteEntry($"SendAckCmd 向{targetTid}发送命令{System.Enum.GetName(GetType(EnumVoiceCmd), cmd)}，但itcp is nothing,结果{System.Enum.GetName(GetType(EnumVoiceCmdResult), result)}, hex:{BitConverter.ToString(msg)}")
                End If
            End If

        Catch ex As Exception
            ' Failures, including send errors, are logged and swallowed, so the caller gets no
            ' signal that the acknowledgement was not delivered.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"ClassVoiceManager_SendAckCmd,cmd:{cmd}, result:{result},data:{BitConverter.ToString(data)}, targetTid:{targetTid},stack:{ex.StackTrace}")
        End Try
    End Sub


End Module
End Namespace
