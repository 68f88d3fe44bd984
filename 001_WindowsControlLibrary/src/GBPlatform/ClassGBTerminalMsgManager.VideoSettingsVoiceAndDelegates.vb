' Builds outbound command payloads for GB terminals (video resource-list queries, video
' transmit-status notices, terminal parameter settings and voice pass-through sub-commands) and
' passes each to BatchSendMsg with a message id, the terminal id, the connection objects (TITCP,
' UDP server, ip and port) and an acknowledgement flag. The parameter-set overloads first add
' their argument to a ClassGBTerminalParameterManager and then send whatever that manager
' serializes for the terminal, using the class-level crcList. The voice commands build small byte
' arrays whose first byte is an EnumVoiceSubCmd value. Handlers for multiMediaManager acknowledge
' uploads, request resends and re-raise the results as this class's events. Each send method
' catches and logs its own exceptions, so a failed send never reaches the caller.
Imports System.Text
Imports NetLibrary
Imports CommonDll
Imports WindowsControlLibrary.ZENVODEX

Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager

#Region "内部全局变量"

#End Region

#Region "事件"

#End Region

#Region "一般传输发送函数"

    ''' <summary>
    ''' The request body comes entirely from resourceListBasic.ToBytes, and no acknowledgement is
    ''' requested. If resourceListBasic is Nothing, the resulting exception is caught and logged,
    ''' not thrown to the caller.
    ''' </summary>
    Public Sub CmdSendTerminalVideoResourceListQuery(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal resourceListBasic As ClassGBVideoResourcesListFormatReq)
        Try
            BatchSendMsg(EnumGBMsgDefine.视频监控资源列表查询, terminalID, resourceListBasic.ToBytes, itcp, EnumGBIsNeedAck.不用确认, udpServer, ip, port)
        Catch ex As Exception
            ' The exception is logged at Critical level with the method name as context and then
            ' swallowed, so callers cannot tell a failed send from a successful one.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoResourceListQuery")
        End Try

    End Sub

    ''' <summary>
    ''' 视频/音频传输状态通报
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="logicalChannelID"></param>
    ''' <param name="loseRate"></param>
    Public Sub CmdSendTerminalVideoTransitStatusMsg(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal logicalChannelID As EnumGBAVLogicalChannelID, ByVal loseRate As Byte)
        Try
            ' In VB, Dim data(1) gives upper bound 1, so the array has two elements. Byte 0 holds
            ' the logical channel id and byte 1 holds the loss rate, in that order.
            Dim data(1) As Byte
            Dim i As Integer = 0
            ' The enum value is stored as a single byte, so only its low-range values fit this
            ' one-byte field.
            data(i) = logicalChannelID
            i += 1
            data(i) = loseRate
            i += 1
            ' Unlike the resource-list query above, this notice is sent with an acknowledgement
            ' requested.
            BatchSendMsg(EnumGBMsgDefine.实时视频传输状态通知, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoTransitStatusMsg")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="specialAlert"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal specialAlert As ClassGBVideoTerminalSleepWakeModeSet, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        Try
            ' The setting is added to tm rather than serialized directly. It must be added before
            ' GetTerminalParameterForSend is called, or it will not be part of the bytes that tm
            ' returns for this terminal.
            tm.AddParameter(specialAlert)
            ' The body is whatever tm produces for terminalID together with crcList, a field
            ' shared by all the parameter-set overloads in this class. What gets sent therefore
            ' depends on tm's accumulated state as well as on specialAlert.
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="specialAlert"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal specialAlert As ClassGBVideoAnalysisAlertSet, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' This overload matches the one above but takes a ClassGBVideoAnalysisAlertSet. Overload
        ' resolution chooses by the argument's compile-time type, so each settings class reaches
        ' its own tm.AddParameter overload.
        Try
            ' The add-then-serialize order matters here for the same reason as in the sleep/wake
            ' overload.
            tm.AddParameter(specialAlert)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="specialAlert"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal specialAlert As ClassGBVideoAlert, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' This overload is for ClassGBVideoAlert settings and has the same add-then-send sequence
        ' and the same default of no acknowledgement.
        Try
            tm.AddParameter(specialAlert)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="specialAlert"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal specialAlert As ClassGBSpecialAlertRecordParameterSet, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' This overload is for ClassGBSpecialAlertRecordParameterSet. Its catch log uses the same
        ' method name as the other overloads, so log entries do not show which overload failed.
        Try
            tm.AddParameter(specialAlert)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub
    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="videoParaSet"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal videoParaSet As ClassGBVideoParameterSetSingle, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' This overload takes a single video parameter set (ClassGBVideoParameterSetSingle), while
        ' the next one takes ClassGBVideoParameterSet. The compile-time type of the argument
        ' decides which one runs.
        Try
            tm.AddParameter(videoParaSet)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的视频设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="videoParaSet"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal videoParaSet As ClassGBVideoParameterSet, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' This overload is for the ClassGBVideoParameterSet form. It sends through the same
        ' terminal-setting message id as every other parameter-set overload.
        Try
            tm.AddParameter(videoParaSet)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的音视频通道列表
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="avChannelList"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalVideoParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal avChannelList As ClassGBAVChnanelList, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' The audio/video channel list is sent as a terminal setting through tm, the same way as
        ' the video parameters, and not as a separate message type.
        Try
            tm.AddParameter(avChannelList)
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVideoParameterSet")
        End Try
    End Sub

    ''' <summary>
    ''' 中心端发送的终端设置参数
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="tm"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="isNeedAck"></param>
    Public Sub CmdSendTerminalParameterSet(ByVal terminalID As String, ByVal itcp As TITCP, ByVal tm As ClassGBTerminalParameterManager, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, Optional ByVal isNeedAck As EnumGBIsNeedAck = EnumGBIsNeedAck.不用确认)
        ' Nothing is added to tm here. The method sends what tm already holds, so a caller can add
        ' several parameters to the manager and then push them in one terminal-setting message.
        Try
            BatchSendMsg(EnumGBMsgDefine.终端设置, terminalID, tm.GetTerminalParameterForSend(terminalID, crcList), itcp, isNeedAck, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalParameterSet")
        End Try
    End Sub
#End Region

#Region "0x9300透传数据"

    ''' <summary>
    ''' 查询当前语音参数信息
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    Public Sub CmdSendTerminalVoiceParaQuery(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer)
        Try
            ' The payload is one byte, the sub-command, with no arguments. ReDim Preserve to the
            ' same upper bound 0 leaves the size at one element.
            Dim data(0) As Byte
            ReDim Preserve data(0)
            Dim i As Integer = 0
            data(i) = EnumVoiceSubCmd.获取终端对讲信息
            ' All voice commands in this region go out under the DTF pass-through message id with
            ' an acknowledgement requested. The terminal tells them apart only by the first
            ' payload byte.
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceParaQuery")
        End Try
    End Sub

    ''' <summary>
    ''' 开启/关闭语音
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    Public Sub CmdSendTerminalVoiceOpenClose(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal oc As EnumVoiceOpenCloseMode)
        Try
            ' There are two bytes: the sub-command first, then the open/close mode value converted
            ' to a byte.
            Dim data(1) As Byte
            Dim i As Integer = 0
            data(i) = EnumVoiceSubCmd.关闭_开启对讲功能
            i += 1
            data(i) = oc
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceOpenClose")
        End Try
    End Sub

    ''' <summary>
    ''' 修改语音通道id
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="channelId"></param>
    Public Sub CmdSendTerminalVoiceModifyChannelid(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal channelId As Byte)
        Try
            Dim data(0) As Byte
            ' The one-element array is grown to upper bound 1 (two elements) before it is filled.
            ' Preserve keeps the existing element, which is then overwritten anyway.
            ReDim Preserve data(1)
            Dim i As Integer = 0
            data(i) = EnumVoiceSubCmd.修改终端对讲频道
            i += 1
            ' The channel id is passed through unchanged as the second byte. No range check is
            ' done here.
            data(i) = channelId
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceModifyChannelid")
        End Try
    End Sub

    ''' <summary>
    ''' 修改语音ip
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="voiceIp"></param>
    ''' <param name="voicePort"></param>
    Public Sub CmdSendTerminalVoiceModifyIp(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal voiceIp As String, ByVal voicePort As UInt16)
        Try
            Dim data(0) As Byte
            ' The address is trimmed before its length is taken, so the length byte and the copied
            ' bytes describe the same string. VB's Trim returns an empty string for Nothing,
            ' giving a zero-length address field.
            voiceIp = Trim(voiceIp)
            Dim dataIndex As Integer = 2 + voiceIp.Length + 2
            ' The upper bound is the size minus one, because VB array declarations take the last
            ' index, not the count.
            ReDim Preserve data(dataIndex - 1)
            ' dataIndex is reused as the write cursor, so it is reset to 0 after sizing.
            dataIndex = 0
            data(dataIndex) = EnumVoiceSubCmd.修改对讲服务器地址
            dataIndex += 1
            ' The length field holds the character count of the trimmed address, which equals the
            ' number of ASCII bytes copied next.
            data(dataIndex) = voiceIp.Length
            dataIndex += 1
            ' ASCII encoding yields exactly one byte per character, with non-ASCII characters
            ' replaced by '?'. That keeps the copy length equal to voiceIp.Length, so it fits the
            ' slot sized above.
            Dim tempData() As Byte = Encoding.ASCII.GetBytes(voiceIp)
            Array.Copy(tempData, 0, data, dataIndex, tempData.Length)
            dataIndex += tempData.Length
            ' The port goes last. The allocation reserves exactly two bytes for it, so the copy
            ' fits only if ConvertShortToArray returns two bytes.
            tempData = ModulePacket.ConvertShortToArray(voicePort)
            Array.Copy(tempData, 0, data, dataIndex, tempData.Length)
            dataIndex += tempData.Length
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceModifyIp")
        End Try
    End Sub

    ''' <summary>
    ''' 锁定/释放语音通道
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="isLockIt"></param>
    Public Sub CmdSendTerminalVoiceChannelLock(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal isLockIt As Boolean)
        Try
            Dim data(0) As Byte
            ReDim Preserve data(1)
            Dim i As Integer = 0
            ' The layout is the sub-command byte followed by a lock flag byte.
            data(i) = EnumVoiceSubCmd.修改终端频道锁定状态
            i += 1
            ' IIf evaluates both branches and returns Object, so the result is converted back to
            ' Byte on assignment: 1 when locking, 0 when releasing.
            data(i) = IIf(isLockIt, 1, 0)
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalVoiceChannelLock")
        End Try
    End Sub

    ''' <summary>
    ''' 修改监听通道ID
    ''' </summary>
    ''' <param name="terminalID"></param>
    ''' <param name="itcp"></param>
    ''' <param name="udpServer"></param>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="channelId"></param>
    Public Sub CmdSendTerminalModifyVoiceListenChannel(ByVal terminalID As String, ByVal itcp As TITCP, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer, ByVal channelId As Byte)
        Try
            Dim data(0) As Byte
            ReDim Preserve data(1)
            Dim i As Integer = 0
            ' This has the same two-byte layout as the talk-channel change, but the sub-command
            ' selects the listen channel instead.
            data(i) = EnumVoiceSubCmd.修改终端监听频道
            i += 1
            data(i) = channelId
            BatchSendMsg(EnumGBMsgDefine.DTF透传协议, terminalID, data, itcp, EnumGBIsNeedAck.需要确认, udpServer, ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdSendTerminalModifyVoiceListenChannel")
        End Try
    End Sub

#End Region

#Region "多媒体传输"

    ''' <summary>
    ''' Completed multimedia data is re-raised as this class's own event with the original sender,
    ''' so subscribers never bind to multiMediaManager directly.
    ''' </summary>
    Private Sub multiMediaManager_recEntirePacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData) Handles multiMediaManager.recEntirePacket
        Try
            RaiseEvent recTerminalMultiMediaEntirePacket(o, mmd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recEntirePacket")
        End Try
    End Sub

    Private Sub multiMediaManager_recMsgPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent) Handles multiMediaManager.recMsgPacket
        Try
            ' The success acknowledgement echoes the serial number of the received message and is
            ' sent before the event is raised. If a subscriber throws, the terminal has still been
            ' acknowledged, and the exception is caught and logged below.
            SendNormalACKToTerminal(mc, mc.SerialNo, EnumGBMsgDefine.多媒体事件信息上传, EnumACKResult.成功_确认)
            ' Subscribers receive the multimedia data as text through mmd.ToString, along with the
            ' raw message content.
            RaiseEvent recTerminalMultiMediaMsgUpload(o, mmd.ToString, mc)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recMsgPacket")
        End Try
    End Sub

    Private Sub multiMediaManager_recNeedResendPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal resendArray() As Byte) Handles multiMediaManager.recNeedResendPacket
        Try
            ' This BatchSendMsg overload takes the resend array as the body and the stored message
            ' content of mmd in place of explicit terminal and connection arguments. It answers
            ' under the multimedia-upload reply id without asking for an acknowledgement.
            BatchSendMsg(EnumGBMsgDefine.多媒体数据上传应答, resendArray, mmd.MsgContent, EnumGBIsNeedAck.不用确认)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "multiMediaManager_recNeedResendPacket")
        End Try
    End Sub

    Private Sub multiMediaManager_recPhotoDataPacket(ByVal o As Object, ByVal mmb As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal mmd As ClassGBMultiMediaData) Handles multiMediaManager.recPhotoDataPacket
        ' Unlike the other handlers here, this one has no Try/Catch, so an exception thrown by a
        ' recTerminalPhotoPacket subscriber propagates back into multiMediaManager's raising code.
        RaiseEvent recTerminalPhotoPacket(o, mmb, mc, gpsData, mmd)
    End Sub

#End Region

#Region "内部类型"

    Private Enum EnumNormalHeadFlag As Integer
        TerminalHeadFlag = 126
        TerminalReplaceFlag = 125
        PlatFormHeadFlag = 36
        PlatFormReplaceFlag = 124
        ClientHeadFlag = 35
        ClientReplaceFlag = 34
    End Enum

    ''' <summary>
    ''' These delegates fix the handler signatures for the events this class declares and raises.
    ''' The three multimedia ones match the RaiseEvent calls in the region above, so changing a
    ''' signature here also means changing those calls.
    ''' </summary>
    Public Delegate Sub RecEntirePacketEventHandler(ByVal sender As Object, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub RecErrorCRCPacketEventHandler(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal oriData() As Byte)
    Public Delegate Sub RecLongMsgEntirePacketEventHandler(ByVal sender As Object, ByVal mc As ClassGBMsgContent, ByVal isFull As Boolean)
    Public Delegate Sub SendDataToTerminalEventEventHandler(ByVal sender As Object, ByVal sendData() As Byte, ByVal ip As String, ByVal port As Integer, ByVal sendMode As EnumTerminalLoginMode, ByVal terminalID As String)
    Public Delegate Sub recAVPropertyEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal avProperty As StruGBAVProperty, ByVal isSuccess As Boolean)
    Public Delegate Sub recAVResourceListEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal resourceList As List(Of ClassGBVideoResourcesListFormatRet))
    Public Delegate Sub recCCIDEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal ccid As String)
    Public Delegate Sub recDTFProtocolDataEventHandler(ByVal sender As Object, ByVal mc As ClassGBMsgContent, ByVal oriData() As Byte)
    Public Delegate Sub recDataTransmitUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal transType As Byte, ByVal data() As Byte)
    Public Delegate Sub recDriverInfoEventHandler(ByVal o As Object, ByVal driverWorkState As EnumDriverWorkState, ByVal icCardReadStatus As EnumDriverCardReadStatus, ByVal driverInfo As ClassDriver, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recEWayBillDataEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal eWayBillData() As Byte)
    Public Delegate Sub recFileUploadFinishEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal ackSerialNo As UShort, ByVal akcResult As EnumACKResult)
    ''' <summary>
    ''' lng and lat are ByRef, so a handler can write coordinates back to the code that raises this
    ''' event, and the raiser sees the last value written.
    ''' </summary>
    Public Delegate Sub recLocInfoEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal status As CommonDll.EnumIsPowerOn, ByVal voltage As Decimal, ByVal recDate As DateTime, ByVal locinfo1 As StruLocInfo, ByVal locinfo2 As StruLocInfo, ByVal locinfo3 As StruLocInfo, ByRef lng As Decimal, ByRef lat As Decimal)
    Public Delegate Sub recPassengerCountEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal onCarPersonCount As Short, ByVal offCarPersonCount As Short)
    Public Delegate Sub recTaxiRunningInfoUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo)
    ''' <summary>
    ''' Handlers receive the parsed position along with the raw body and original bytes, plus flags
    ''' for whether an acknowledgement is expected and whether the data came as a batch upload.
    ''' </summary>
    Public Delegate Sub recTerminalBasicPositionInfoEventHandler(ByVal e As Object, ByVal GBBasicPositionInfo As ClassGBBasicPositionInfo, ByVal mc As ClassGBMsgContent, ByVal isNeedAck As EnumGBIsNeedAck, ByVal isBatchUpload As Boolean, ByVal body() As Byte, ByVal oriData() As Byte)
    Public Delegate Sub recTerminalExtPositionInfoEventHandler(ByVal e As Object, ByVal GBExtPositionInfo As ClassGBExtPositionInfo, ByVal mc As ClassGBMsgContent, ByVal isNeedAck As EnumGBIsNeedAck, ByVal isBatchUpload As Boolean, ByVal body() As Byte)
    Public Delegate Sub recTerminalHeartEventHandler(ByVal e As Object, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalJianQuanEventHandler(ByVal sender As Object, ByVal pass As String, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalMultiMediaEntirePacketEventHandler(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData)
    Public Delegate Sub recTerminalMultiMediaMsgUploadEventHandler(ByVal o As Object, ByVal msgContent As String, ByVal mc As ClassGBMsgContent)
    Public Delegate Sub recTerminalNormalAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal normalAck As ClassGBNormalAck)
    Public Delegate Sub recTerminalPhotoPacketEventHandler(ByVal o As Object, ByVal mmdb As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal mmd As ClassGBMultiMediaData)
    Public Delegate Sub recTerminalQueryParaAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal result As String)
    Public Delegate Sub recTerminalRegMsgEventHandler(ByVal sender As Object, ByVal cr As ClassGBTerminalRegister, ByVal mc As ClassGBMsgContent)
    ''' <summary>
    ''' The retransmission request carries the serial number of the original message and the list of
    ''' packet ids to resend, both as signed Short values.
    ''' </summary>
    Public Delegate Sub recTerminalRetransReqEventHandler(ByVal sender As Object, ByVal reqSerialNo As Short, ByVal reqPacketIDList As List(Of Short))
    Public Delegate Sub recTerminalUpdateResultEventHandler(ByVal sender As Object, ByVal updateModule As EnumUpdateModule, ByVal updateResult As EnumACKResult)
    Public Delegate Sub recTerminalZENVODEXAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal ackSn As UShort, ByVal ackCmd As EnumZenvodexSubMsgId, ByVal r As EnumACKResult)
    Public Delegate Sub recTxtMsgUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal type As EnumGBTextMsgFlag, ByVal recTxt As String)
    Public Delegate Sub recVoiceAdvAckEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal resultAck As EnumACKResult, ByVal ackIndex As Byte, ByVal msgType As EnumAdvType)
    Public Delegate Sub recVoiceUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal subCmd As EnumVoiceSubCmd, ByVal result As String)
    ''' <summary>
    ''' The state type is written fully qualified, although the ZENVODEX namespace is also imported
    ''' at the top of this part.
    ''' </summary>
    Public Delegate Sub recZENVODEXStateEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal state As WindowsControlLibrary.ZENVODEX.ClassZENVODEXState, ByVal locInfoList As List(Of StruLocInfo))
    Public Delegate Sub recZipDataUploadEventHandler(ByVal o As Object, ByVal mc As ClassGBMsgContent, ByVal zipData() As Byte, ByVal zipString As String)

#End Region

End Class
End Namespace
