' Builds the binary bodies of platform-to-terminal commands and sends most of them through
' BatchSendMsg, passing a message ID, an acknowledgement flag, the TCP object, the UDP server and
' the target address. Advert bodies use a header of type, total, index, a 2-byte length and the
' content, then type-length-value extension fields from GetAdvExtinfo. Split advert messages are
' kept in the class-level voiceAdvMsgHash and voiceAdvMsgHashTTS, and parameter queries use the
' class-level crcList. The terminal-control builders only return bytes, leaving the sending to the
' caller. Every method catches its own exceptions and logs them through ClassMyLog, so a failure
' means nothing is sent or Nothing is returned.
Imports System.Collections.Generic

Imports CommonDll
Imports NetLibrary
Imports System.Text


Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager

    ''' <summary>
    ''' Encodes advContentStr by advType and sends one advert message with acknowledgement required.
    ''' AMBE content is split into blocks and TTS content is split into comma-separated segments;
    ''' the pieces are stored per terminal and only the first one is sent here. Prompt content
    ''' becomes a single message with interval and count extensions taken from advProperty. For any
    ''' other advType the Select matches no case and nothing is built or sent.
    ''' </summary>
    Public Sub CmdSendAdvMsgToTerminal(advType As EnumAdvType, advContentStr As String, terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, advProperty As String)
        Try
            Select Case advType
                Case EnumAdvType.AMBE格式
                    ' Content is encoded as UTF-8 and cut into blocks of up to 600 bytes by
                    ' SplitArrayToBlocks. Each block then becomes its own framed message.
                    Dim tempList As ArrayList = SplitArrayToBlocks(System.Text.Encoding.UTF8.GetBytes(advContentStr), 600)

                    For i As Byte = 0 To tempList.Count - 1

                        Dim advContent As Byte() = tempList(i)

                        ' The upper bound content+1+1+2+1-1 gives an array of content+5 bytes. For
                        ' a 600-byte block that is 605 bytes: byte 0 is the type, byte 1 the block
                        ' total, byte 2 this block's index, bytes 3-4 the length and bytes 5-604
                        ' the content.
                        Dim advMsg As Byte() = New Byte(advContent.Length + 1 + 1 + 2 + 1 - 1) {}
                        Dim index As Integer = 0

                        advMsg(index) = advType
                        index += 1
                        ' The block count and the block index are each stored in a single header
                        ' byte.
                        advMsg(index) = tempList.Count
                        index += 1
                        advMsg(index) = i
                        index += 1
                        ' The 5-byte header assumes ConvertShortToArray yields two bytes; the
                        ' index advance below uses the actual length returned.
                        Dim contentCount As Byte() = ConvertShortToArray(advContent.Length)
                        Array.Copy(contentCount, 0, advMsg, index, contentCount.Length)
                        index += contentCount.Length

                        Array.Copy(advContent, 0, advMsg, index, advContent.Length)

                        ' Each block is stored under the pair (terminalID, block index). The later
                        ' blocks therefore stay in voiceAdvMsgHash to be looked up by that key.
                        voiceAdvMsgHash.Add(New KeyValuePair(Of String, Byte)(terminalID, i), advMsg)
                    Next

                    Dim sendPackIndex As Byte = 0
                    ' Only block 0 is fetched and sent in this call.
                    Dim sendMsg As Byte() = voiceAdvMsgHash(New KeyValuePair(Of String, Byte)(terminalID, sendPackIndex))
                    Dim advExtionMsg As Byte() = New Byte(-1) {}

                    If sendMsg Is Nothing = False Then


                        Dim index As Integer = sendMsg.Length

                        ' advExtionMsg is empty, so this resize and copy leave sendMsg at its
                        ' original length and content.
                        Array.Resize(sendMsg, sendMsg.Length + advExtionMsg.Length)
                        Array.Copy(advExtionMsg, 0, sendMsg, index, advExtionMsg.Length)

                        BatchSendMsg(EnumGBMsgDefine.广告消息, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If

                Case EnumAdvType.TTS格式
                    ' Counts the comma-separated TTS segments and becomes each segment's
                    ' storage-position value. For input "a,b" the first message gets position 0
                    ' and the second gets position 1.
                    Dim index As Integer = 0

                    For Each ttsMsg As String In advContentStr.Split(","c)

                        ' TTS text is encoded with gb2312, whereas the AMBE branch uses UTF-8.
                        Dim contentAmessage As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(ttsMsg)


                        ' Same 5-byte header as the AMBE branch, but the total is fixed at 1 and
                        ' the index at 0, because each segment is framed as a standalone message.
                        Dim advMsg As Byte() = New Byte(contentAmessage.Length + 1 + 1 + 2 + 1 - 1) {}
                        Dim advMsgIndex As Integer = 0

                        advMsg(advMsgIndex) = advType
                        advMsgIndex += 1
                        advMsg(advMsgIndex) = 1
                        advMsgIndex += 1
                        advMsg(advMsgIndex) = 0
                        advMsgIndex += 1
                        Dim contentCount As Byte() = ConvertShortToArray(contentAmessage.Length)
                        Array.Copy(contentCount, 0, advMsg, advMsgIndex, contentCount.Length)
                        advMsgIndex += contentCount.Length

                        Array.Copy(contentAmessage, 0, advMsg, advMsgIndex, contentAmessage.Length)
                        advMsgIndex += contentAmessage.Length

                        Dim splitTemp As String() = advProperty.Split(","c)

                        Dim advExtinfo As Byte() = New Byte() {}

                        ' The storage-position extension is 3 bytes: type, length 1 and the
                        ' position. A segment of n encoded bytes therefore produces an n+5+3 byte
                        ' message.
                        Dim exMsg As Byte() = GetAdvExtinfo(EnumAdvExtProperty.存储位置, index)
                        Dim oldLength As Integer = advExtinfo.Length
                        Array.Resize(advExtinfo, advExtinfo.Length + exMsg.Length)
                        Array.Copy(exMsg, 0, advExtinfo, oldLength, exMsg.Length)

                        Array.Resize(advMsg, advMsg.Length + advExtinfo.Length)

                        ' advMsgIndex now equals the pre-resize length (content+5), so the
                        ' extension is appended right after the content.
                        Array.Copy(advExtinfo, 0, advMsg, advMsgIndex, advExtinfo.Length)

                        ' Every segment is added to voiceAdvMsgHashTTS under the same terminalID.
                        ' They are appended as pairs in segment order rather than keyed by
                        ' position.
                        voiceAdvMsgHashTTS.Add(New KeyValuePair(Of String, Byte())(terminalID, advMsg))

                        index += 1

                    Next


                    ' GetKVFromHashTTS chooses which stored entry for this terminal is sent now. A
                    ' pair with a Nothing value means there is nothing to send, and the send is
                    ' skipped.
                    Dim kvTts As KeyValuePair(Of String, Byte()) = GetKVFromHashTTS(terminalID)
                    If kvTts.Value Is Nothing = False Then
                        BatchSendMsg(EnumGBMsgDefine.广告消息, terminalID, kvTts.Value, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If
                    Return
                Case EnumAdvType.提示信息

                    ' Prompt text is encoded with gb2312 and sent as one message with total 1 and
                    ' index 0.
                    Dim contentAmessage As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(advContentStr)


                    Dim advMsg As Byte() = New Byte(contentAmessage.Length + 1 + 1 + 2 + 1 - 1) {}
                    Dim index As Integer = 0

                    advMsg(index) = advType
                    index += 1
                    advMsg(index) = 1
                    index += 1
                    advMsg(index) = 0
                    index += 1
                    Dim contentCount As Byte() = ConvertShortToArray(contentAmessage.Length)
                    Array.Copy(contentCount, 0, advMsg, index, contentCount.Length)
                    index += contentCount.Length

                    Array.Copy(contentAmessage, 0, advMsg, index, contentAmessage.Length)
                    index += contentAmessage.Length

                    ' advProperty must hold at least two comma-separated values, the interval
                    ' first and the count second. Fewer values make splitTemp(1) throw, which is
                    ' logged and nothing is sent. The strings are converted implicitly to the
                    ' Integer parameter, so a non-numeric value also throws.
                    Dim splitTemp As String() = advProperty.Split(","c)

                    Dim advExtinfo As Byte() = New Byte() {}
                    Dim indexAdvExt As Integer = 0

                    ' The interval field is written first and the count field after it, each as 4
                    ' bytes (type, length 2, 2-byte value). For advProperty "30,5" this gives 8
                    ' extension bytes, and the message totals content+5+8 bytes.
                    contentCount = GetAdvExtinfo(EnumAdvExtProperty.提示信息播放间隔, splitTemp(0))
                    Array.Resize(advExtinfo, advExtinfo.Length + contentCount.Length)
                    ' indexAdvExt tracks where the next field starts in advExtinfo: 0 for the
                    ' interval, 4 for the count.
                    Array.Copy(contentCount, 0, advExtinfo, indexAdvExt, contentCount.Length)
                    indexAdvExt += contentCount.Length

                    contentCount = GetAdvExtinfo(EnumAdvExtProperty.提示信息播放次数, splitTemp(1))
                    Array.Resize(advExtinfo, advExtinfo.Length + contentCount.Length)
                    Array.Copy(contentCount, 0, advExtinfo, indexAdvExt, contentCount.Length)

                    Array.Resize(advMsg, advMsg.Length + advExtinfo.Length)
                    ' index equals content+5, which is the old end of advMsg, so the extensions
                    ' land directly after the content.
                    Array.Copy(advExtinfo, 0, advMsg, index, advExtinfo.Length)

                    If advMsg Is Nothing = False Then
                        BatchSendMsg(EnumGBMsgDefine.广告消息, terminalID, advMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
                    End If
                    Return

            End Select


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendAdvMsgToTerminal")
        End Try
    End Sub


    ''' <summary>
    ''' Builds one advert extension field as type, length and value. The storage position produces 3
    ''' bytes with a 1-byte value. Play count and play interval produce 4 bytes with a 2-byte value
    ''' from ConvertShortToArray. Any other type returns only the 1-byte type.
    ''' </summary>
    Public Function GetAdvExtinfo(advExtType As EnumAdvExtProperty, extValue As Integer) As Byte()

        ' The array starts as the type byte alone. That single byte is what unmatched types get
        ' back.
        Dim advExtinfo As Byte() = New Byte() {advExtType}

        Dim index As Integer = 0
        Select Case advExtType
            Case EnumAdvExtProperty.存储位置
                Array.Resize(advExtinfo, 3)
                advExtinfo(index) = advExtType
                index += 1
                advExtinfo(index) = 1
                index += 1
                ' The storage position is written to one byte, so extValue has to fit in a byte.
                advExtinfo(index) = extValue

            Case EnumAdvExtProperty.提示信息播放次数
                Array.Resize(advExtinfo, 4)
                advExtinfo(index) = advExtType
                index += 1
                advExtinfo(index) = 2
                index += 1
                ' The value is written after the 2-byte type-and-length prefix and fills the
                ' remaining two bytes.
                Dim value As Byte() = ConvertShortToArray(extValue)
                Array.Copy(value, 0, advExtinfo, index, value.Length)

            Case EnumAdvExtProperty.提示信息播放间隔
                Array.Resize(advExtinfo, 4)
                advExtinfo(index) = advExtType
                index += 1
                advExtinfo(index) = 2
                index += 1
                Dim value As Byte() = ConvertShortToArray(extValue)
                Array.Copy(value, 0, advExtinfo, index, value.Length)
        End Select


        Return advExtinfo
    End Function


#Region "   终端控制"
    ''' <summary>
    ''' 无线升级
    ''' </summary>
    ''' <param name="serverIp"></param>
    ''' <param name="tcpPort"></param>
    ''' <param name="udpPort"></param>
    ''' <param name="manuID">制造商ID</param>
    ''' <param name="hdVer">硬件版本</param>
    ''' <param name="firmVer">固件版本</param>
    ''' <param name="time">连接到指定服务器时限，
    ''' 单位为分钟（min），
    ''' 0表示不限制，若没有该字段，则默认认为不限制</param>
    ''' <param name="ftpUserName"></param>
    ''' <param name="ftpPass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CmdTerminalControlUpgrade(serverIp As String, Optional tcpPort As UShort = 0,
                                               Optional udpPort As UShort = 0, Optional manuID As String = Nothing,
                                               Optional hdVer As String = Nothing, Optional firmVer As String = Nothing,
                                               Optional time As UShort = 3600, Optional ftpUserName As String = Nothing, Optional ftpPass As String = Nothing) As Byte()
        ' Fills a ClassGBTerminalControl and serializes it with the 无线升级 command. The URL and the
        ' address both receive serverIp, and the dial point name is fixed to "CMNET" with no dial
        ' credentials. An exception is logged and the function returns Nothing.
        Try
            Dim p As New ClassGBTerminalControl
            With p
                .URL地址 = serverIp
                .拨号点名称 = "CMNET"
                .拨号用户名 = Nothing
                .拨号密码 = Nothing
                .地址 = serverIp
                ' A port of 0 is passed through as 0, the same as a direct assignment; ToBytes
                ' decides how a zero port is encoded.
                If tcpPort = 0 Then
                    .TCP端口 = 0
                Else
                    .TCP端口 = tcpPort
                End If

                If udpPort = 0 Then
                    .UDP端口 = 0
                Else
                    .UDP端口 = udpPort
                End If

                .制造商ID = manuID
                .硬件版本 = hdVer
                .固件版本 = firmVer

                ' time defaults to 3600 when omitted; per the parameter doc, 0 means no connection
                ' time limit.
                If time = 0 Then
                    .连接到指定服务器时限 = 0
                Else
                    .连接到指定服务器时限 = time
                End If


                .FtpUserName = ftpUserName
                .FtpPass = ftpPass
            End With

            Return p.ToBytes(EnumGBTerminalControlCmd.无线升级)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlUpgrade")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 终端控制之连接指定服务器
    ''' </summary>
    ''' <param name="serverMode"></param>
    ''' <param name="pwd"></param>
    ''' <param name="apn"></param>
    ''' <param name="dialName"></param>
    ''' <param name="dialPwd"></param>
    ''' <param name="serverIp"></param>
    ''' <param name="tcpPort"></param>
    ''' <param name="udpPort"></param>
    ''' <param name="time"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CmdTerminalControlConnectToServer(serverMode As ClassGBTerminalControl.连接控制Enum,
                                                      Optional pwd As String = Nothing, Optional apn As String = Nothing,
                                                      Optional dialName As String = Nothing, Optional dialPwd As String = Nothing,
                                                      Optional serverIp As String = Nothing, Optional tcpPort As UShort = 0,
                                                      Optional udpPort As UShort = 0, Optional time As UShort = 0) As Byte()
        ' Copies each argument straight onto a ClassGBTerminalControl and serializes it with the
        ' 控制终端连接指定服务器 command. The caller sends the returned bytes; on an exception the error is
        ' logged and Nothing is returned.
        Try
            Dim c As New ClassGBTerminalControl
            With c
                .连接控制 = serverMode
                .监控平台鉴权码 = pwd
                .拨号点名称 = apn
                .拨号密码 = dialPwd
                .拨号用户名 = dialName
                .地址 = serverIp
                .TCP端口 = tcpPort
                .UDP端口 = udpPort
                .连接到指定服务器时限 = time
            End With


            Return c.ToBytes(EnumGBTerminalControlCmd.控制终端连接指定服务器)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTerminalControlConnectToServer")
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a fixed command body without sending it. CByte(1) &amp; ";" forms the string "1;",
    ''' which GBK encodes as 2 bytes.
    ''' </summary>
    Public Function CmdConnectToServer() As Byte()
        Dim contentStr As String = CByte(1) & ";"
        Dim contentBytes As Byte() = Encoding.GetEncoding("GBK").GetBytes(contentStr)

        ' The buffer is 1 + content length, i.e. 3 bytes: 2 at offset 0 followed by the encoded
        ' "1;".
        Dim msg As Byte() = New Byte(0 + 1 + contentBytes.Length - 1) {}

        Dim index As Integer = 0
        msg(index) = 2

        index += 1
        Array.Copy(contentBytes, 0, msg, index, contentBytes.Length)
        Return msg
    End Function

    ''' <summary>
    ''' 设置电话本
    ''' </summary>
    ''' <param name="tPBS"></param>
    ''' <param name="terminalID"></param>
    ''' <param name="tm"></param>
    ''' <remarks></remarks>
    Public Sub CmdTelePhoneBookSet(tPBS As ClassTelePhoneBookSet, terminalID As String, tm As ClassTerminalManager, crcList As ClassCrcSendByte)
        ' The phone book serializes itself. Unlike most senders here, it goes out through the
        ' terminal manager's SendMsgToTerminal with the CRC send list rather than BatchSendMsg.
        Try
            Dim msg As Byte() = tPBS.ToBytes()
            If msg Is Nothing = False Then
                tm.SendMsgToTerminal(EnumGBMsgDefine.设置电话本, terminalID, msg, crcList)
            Else
                ' A Nothing body is logged rather than sent, so the caller gets no signal that
                ' nothing went out.
                CommonDll.ClassMyLog.WriteEntry("EnumGBMsgDefine.设置电话本 is nothing")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTelePhoneBookSet")
        End Try

    End Sub

    ''' <summary>
    ''' Sends a callback request whose body is one call-type byte followed by the phone number, with
    ''' acknowledgement required.
    ''' </summary>
    Public Sub CmdTelephoneCallBack(terminalID As String, callType As ClassTelephoneCallBack.CallType, phoneNum As String,
                                    itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try

            ' Numbers longer than 20 characters are truncated to their first 20 characters.
            If phoneNum.Length > 20 Then
                phoneNum = Left(phoneNum, 20)
            End If
            ' The buffer is sized as one byte per character plus the type byte, so a 12-character
            ' number gives a 13-byte message. If ConvertStringToArray returns more bytes than
            ' there are characters, Array.Copy throws and the failure is logged.
            Dim msg As Byte() = New Byte(1 + phoneNum.Length - 1) {}
            Dim index As Integer = 0
            msg(index) = callType
            index += 1
            Dim phoneNumBytes As Byte() = ConvertStringToArray(phoneNum)
            Array.Copy(phoneNumBytes, 0, msg, index, phoneNumBytes.Length)
            index += phoneNumBytes.Length

            BatchSendMsg(EnumGBMsgDefine.终端电话回拨, terminalID, msg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTelephoneCallBack")
        End Try
    End Sub

    ''' <summary>
    ''' 创建命令
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CmdNormal(cmd As EnumGBTerminalControlCmd) As Byte()
        ' The whole command body is the command code as a single byte.
        Try
            Return New Byte() {cmd}
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdNormal")
        End Try
        Return Nothing
    End Function


#End Region

#Region "   终端参数"

    ''' <summary>
    ''' The body comes from the parameter manager's GetTerminalParameterForSend for this terminal,
    ''' using the class-level crcList. It is sent with acknowledgement required.
    ''' </summary>
    Public Sub CmdSendTerminalParameterQuery(terminalID As String, itcp As TITCP, tm As ClassGBTerminalParameterManager, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            BatchSendMsg(EnumGBMsgDefine.查询终端参数, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalParameterQuery")
        End Try
    End Sub

    ''' <summary>
    ''' 查询指定终端参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="paraIdList"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <remarks></remarks>
    Public Sub QueryTerminalParameter(terminalID As String, paraIdList As List(Of Integer), itcp As TITCP,
                                      udpServer As ClassUdpServer, ip As String, port As Integer)
        ' The body is a 1-byte count followed by each parameter ID as 4 bytes. Three IDs give
        ' 1+3*4 = 13 bytes, and an empty list gives the single byte 0. It is sent without
        ' requesting acknowledgement.
        Try
            Dim sendMsg As Byte() = New Byte(paraIdList.Count * 4 - 1 + 1) {}
            Dim index As Integer = 0
            ' The count is one byte, so the list length has to fit in a byte.
            sendMsg(index) = paraIdList.Count
            index += 1
            For Each id As Integer In paraIdList
                Dim idBytes As Byte() = CommonDll.ConvertInt32ToArray(id)
                Array.Copy(idBytes, 0, sendMsg, index, idBytes.Length)
                ' Advancing by a fixed 4 assumes ConvertInt32ToArray returns exactly four bytes,
                ' matching the buffer size.
                index += 4
            Next

            BatchSendMsg(EnumGBMsgDefine.查询指定参数终端参数, terminalID, sendMsg, itcp, EnumGBIsNeedAck.无, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "QueryTerminalParameter")
        End Try

    End Sub

    Public Sub QueryTerminalParameter(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try
            ' After the resize the body is empty: the query for all parameters carries no payload.
            Dim sendMsg As Byte() = New Byte(1 - 1) {}
            Array.Resize(sendMsg, 0)

            BatchSendMsg(EnumGBMsgDefine.查询终端参数, terminalID, sendMsg, itcp, EnumGBIsNeedAck.无, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "QueryTerminalParameter")
        End Try
    End Sub

#End Region

#Region "  视频相关的交互"

    Public Sub CmdSendTerminalVideoParameterQuery(terminalID As String, itcp As TITCP, tm As ClassGBTerminalParameterManager, udpServer As ClassUdpServer, ip As String, port As Integer)
        Try

            ' Reuses the terminal-parameter payload from GetTerminalParameterForSend under the
            ' audio/video parameter message ID, without acknowledgement. The log tag names the
            ' general parameter query method.
            BatchSendMsg(EnumGBMsgDefine.请求音视频参数设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, EnumGBIsNeedAck.无, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalParameterQuery")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoTransRequest(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, realTransReq As ClassGBAVRealTransReq)
        Try
            ' The request object serializes its own body, which is sent with acknowledgement
            ' required.
            BatchSendMsg(EnumGBMsgDefine.请求实时音视频传输, terminalID, realTransReq.ToBytes(), itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoTransRequest")
        End Try
    End Sub


    Public Sub CmdSendTerminalVideoPlaybackReq(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, playbackReq As ClassGBVideoRecordPlaybackReq)
        Try
            ' The playback request is serialized by its own ToBytes and sent without
            ' acknowledgement.
            BatchSendMsg(EnumGBMsgDefine.前端存储音视频资源回放请求, terminalID, playbackReq.ToBytes(), itcp, EnumGBIsNeedAck.无, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPlaybackReq")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoPlaybackControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, channelId As EnumGBAVLogicalChannelID,
                                                   playControl As EnumGBVideoPlayBackControl, playSpeed As EnumGBVideoPlaySpeed, playPosition As DateTime)
        Try
            ' New Byte(8) gives 9 bytes: channel, control, speed, then 6 bytes remain for the BCD
            ' play position. A BCD result longer than 6 bytes would make Array.Copy throw, and the
            ' failure is logged.
            Dim sendMsg As Byte() = New Byte(4 + 4 + 1 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = channelId
            index += 1
            sendMsg(index) = playControl
            index += 1
            sendMsg(index) = playSpeed
            index += 1
            Dim dateBytes As Byte() = ConvertDateToBcd(playPosition)
            Array.Copy(dateBytes, 0, sendMsg, index, dateBytes.Length)

            BatchSendMsg(EnumGBMsgDefine.前端控制录像回放, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPlaybackControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoFtpControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, ackSerialNo As UShort,
                                              uploadControl As EnumGBAVFTPUploadControl)
        Try
            ' The body is 3 bytes: the 2-byte serial number being answered, then the upload
            ' control byte.
            Dim sendMsg As Byte() = New Byte(3 - 1) {}
            Dim snoBytes As Byte() = ConvertShortToArray(ackSerialNo)
            Dim index As Integer = 0
            Array.Copy(snoBytes, 0, sendMsg, index, snoBytes.Length)
            index += snoBytes.Length
            sendMsg(index) = uploadControl

            BatchSendMsg(EnumGBMsgDefine.前端控制文件上传, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoFtpControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoPTZRotateControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID, _
                                                    direction As EnumGBAVPTZDirection, speed As Byte)
        Try
            ' The body is 3 bytes: logical channel, direction, speed.
            Dim sendMsg As Byte() = New Byte(3 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = direction
            index += 1
            sendMsg(index) = speed
            BatchSendMsg(EnumGBMsgDefine.摄像头转动, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZRotateControl")
        End Try
    End Sub


    Public Sub CmdSendTerminalVideoPTZFocusControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID,
                                                   focus As EnumGBAVPTZFocusControl)
        Try
            ' The body is 2 bytes: logical channel, then the focus control value.
            Dim sendMsg As Byte() = New Byte(2 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = focus
            BatchSendMsg(EnumGBMsgDefine.摄像头调焦, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZFocusControl")
        End Try
    End Sub


    Public Sub CmdSendTerminalVideoPTZIRISControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID,
                                                   focus As EnumGBAVPTZFocusControl)
        Try
            ' Same 2-byte layout as the focus command; the second byte is taken from the focus
            ' parameter but sent under the 摄像头光圈 message ID.
            Dim sendMsg As Byte() = New Byte(2 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = focus
            BatchSendMsg(EnumGBMsgDefine.摄像头光圈, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZIRISControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoPTZRainFreshControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID,
                                                        isEnable As EnumIsEnabled)
        Try
            ' The body is 2 bytes: logical channel, then the enabled flag from EnumIsEnabled.
            Dim sendMsg As Byte() = New Byte(2 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = isEnable
            BatchSendMsg(EnumGBMsgDefine.摄像头雨刷, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZRainFreshControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoPTZIRLightControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID,
                                                        isEnable As EnumIsEnabled)
        Try
            ' Same 2-byte channel-and-flag body as the wiper command, sent under the 摄像头补光灯
            ' message ID.
            Dim sendMsg As Byte() = New Byte(2 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = isEnable
            BatchSendMsg(EnumGBMsgDefine.摄像头补光灯, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZIRLightControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoPTZZoomControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID,
                                                  isEnable As EnumGBAVPTZFocusControl)
        Try
            ' The second byte is the zoom direction, typed as EnumGBAVPTZFocusControl even though
            ' the parameter is named isEnable.
            Dim sendMsg As Byte() = New Byte(2 - 1) {}
            Dim index As Integer = 0
            sendMsg(index) = logicalChannelID
            index += 1
            sendMsg(index) = isEnable
            BatchSendMsg(EnumGBMsgDefine.摄像头变倍, terminalID, sendMsg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoPTZZoomControl")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoFtpFileReq(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, ftpUpload As ClassGBAVFtpUpload, ByRef serialNo As UShort)
        Try

            ' serialNo is ByRef and receives the serial number returned by BatchSendMsg, so the
            ' caller can match later replies. If an exception occurs it keeps the caller's value.
            serialNo = BatchSendMsg(EnumGBMsgDefine.文件上传指令, terminalID, ftpUpload.ToBytes(), itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoFtpFileReq")
        End Try
    End Sub

    Public Sub CmdSendTerminalVideoControl(terminalID As String, itcp As TITCP, udpServer As ClassUdpServer, ip As String, port As Integer, logicalChannelID As EnumGBAVLogicalChannelID, _
                                           controlCode As EnumGBVideoControlCode, closeAVType As EnumGBVideoCloseAVType, switchCodeStreamType As EnumGBVideoCodeStreamType)
        Try
            ' New Byte(3) gives 4 bytes: logical channel, control code, type of audio/video to
            ' close, and stream type to switch to.
            Dim msg As Byte() = New Byte(3) {}
            Dim index As Integer = 0
            msg(index) = logicalChannelID
            index += 1
            msg(index) = controlCode
            index += 1
            msg(index) = closeAVType
            index += 1
            msg(index) = switchCodeStreamType

            BatchSendMsg(EnumGBMsgDefine.前端点播, terminalID, msg, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoControl")
        End Try
    End Sub

#End Region

End Class

End Namespace
