' Sends cached terminal commands for the SIM card of an incoming message, one per call. The
' single-argument overload sends whatever the send cache holds at its head. The acknowledgement
' overload first drops the acknowledged serial number from crcList and from the cache, then sends
' the new head, so each ack moves the queue on. SendCacheHead does the sending and reports each
' buffer through SendDataToTerminalEvent. Both overloads log exceptions as critical and do not
' rethrow them.
Imports ClassLibraryGB
Imports CommonDll

Namespace GBPlatform
Partial Public Class ClassGBTerminalMsgManager

    Public Event recFileUploadFinish As recFileUploadFinishEventHandler
    Public Event recTxtMsgUpload As recTxtMsgUploadEventHandler '接收到文本信息上传
    Public Event recVoiceUpload As recVoiceUploadEventHandler
    Public Event recLocInfo As recLocInfoEventHandler

    ''' <summary>
    ''' Nothing is removed here; only the acknowledgement overload takes an entry out of the cache.
    ''' </summary>
    Public Sub BatchCacheCommand(mc As ClassGBMsgContent)
        Try
            Dim cacheSend As ClassGBSendCacheBase

            Dim SendBytes() As Byte
            cacheSend = sendCacheManager.GetHeadCache(mc.SimCard)
            If cacheSend IsNot Nothing Then
                SendBytes = cacheSend.SendBytes
                SendCacheHead(mc, SendBytes)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "终端命令缓存发送")

        End Try
    End Sub

    Public Sub BatchCacheCommand(mc As ClassGBMsgContent, na As ClassGBNormalAck)
        Try
            crcList.Remove(na.SerialNo)

            Dim cacheSend As ClassGBSendCacheBase
            Dim SendBytes() As Byte

            '终端应答
            cacheSend = sendCacheManager.GetBySimCardSerialNo(mc.SimCard, na.SerialNo)
            ' Removal must come before GetHeadCache below; otherwise the acknowledged command
            ' could be returned as head and sent again.
            If cacheSend IsNot Nothing Then sendCacheManager.Remove(mc.SimCard, na.SerialNo)

            '建立新的缓存
            cacheSend = sendCacheManager.GetHeadCache(mc.SimCard)
            If cacheSend IsNot Nothing Then
                SendBytes = cacheSend.SendBytes
                SendCacheHead(mc, SendBytes)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "终端通用应答_处理")

        End Try

    End Sub

    ''' <summary>
    ''' Sends over mc's TITCP, or with no TITCP over the UdpClientStateObject in mc.Tag.
    ''' </summary>
    Private Sub SendCacheHead(mc As ClassGBMsgContent, SendBytes() As Byte)
        ' TCP wins over UDP; with neither TITCP nor a UdpClientStateObject in Tag, nothing is sent
        ' and no event is raised.
        If mc.TITCP IsNot Nothing Then
            mc.TITCP.Send(SendBytes)
            RaiseEvent SendDataToTerminalEvent(Me, SendBytes, mc.TITCP.RemoteIp, mc.TITCP.RemotePort, EnumTerminalLoginMode.tcp, mc.SimCard)
        Else
            Dim usco As UdpClientStateObject = mc.Tag
            If usco IsNot Nothing Then
                usco.Send(SendBytes)
                RaiseEvent SendDataToTerminalEvent(Me, SendBytes, usco.RemoteIp, usco.RemotePort, EnumTerminalLoginMode.udp, mc.SimCard)
            End If
        End If
    End Sub

End Class

End Namespace
