' Builds the binary request that asks a terminal to play back recorded audio/video. ToBytes first
' sizes a buffer for the variable-length head (server address, ports, channel, resource type and
' stream type) and fills it. It then grows the array by a fixed 15-byte tail holding storage type,
' playback mode, speed and the BCD start and end times.
Imports NetLibrary
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBVideoRecordPlaybackReq
#Region "永久属性"
    ' IP地址或域名（见说明）、实时视频传输TCP端口号、实时视频传输UDP端口号、逻辑通道号、音视频资源类型、 
    ' 码流类型、存储器类型、回放方式、快进或快退倍数、开始时间、 结束时间

    ''' <summary>
    '''     实时视频传输UDP端口号
    ''' </summary>
    Public Property udpPort As UShort

    ''' <summary>
    '''     实时视频传输TCP端口号
    ''' </summary>
    Public Property tcpPort As UShort

    ''' <summary>
    ''' IP地址
    ''' </summary>
    Public Property serverIp As String = ""

    ''' <summary>
    ''' 逻辑通道号
    ''' </summary>
    Public Property logicalChannelID As EnumGBAVLogicalChannelID

    ''' <summary>
    ''' 音视频资源类型：0：音视频，1：音频，2：视频，3：视频或音视频
    ''' </summary>
    Public Property avType As EnumGBVideoResourceType

    ''' <summary>
    ''' 码流类型：1：主码流，2：子码流
    ''' </summary>
    Public Property codeStreamType As EnumGBVideoCodeStreamType

    ''' <summary>
    ''' 存储器类型：0：主存储器或不区分，1：灾备存储器
    ''' </summary>
    Public Property memoryType As EnumGBVideoResourceMemoryType

    ''' <summary>
    ''' 回放方式：0：正常回放，1：快进回放，2：关键帧快退回放，3：关键帧播放，4：单帧
    ''' </summary>
    Public Property playBackMode As EnumGBVideoPlayBackMode

    ''' <summary>
    ''' 快进或快退倍数，0：无效，1：1倍，2：2倍，3：4倍，4：8倍，5：16倍
    ''' </summary>
    Public Property playSpeed As EnumGBVideoPlaySpeed

    ''' <summary>
    ''' 开始时间
    ''' </summary>
    Public Property startTime As Date = Now

    ''' <summary>
    ''' 结束时间
    ''' </summary>
    Public Property endTime As Date = Now

#End Region

#Region "指令流程"

#End Region

#Region "数据处理/读写更新"
    Function ToBytes() As Byte()
        ' The Default encoding of serverIp sets the address length; an empty string gives a length
        ' byte of 0, and the ports follow it directly.
        Dim bytes() = Text.Encoding.Default.GetBytes(serverIp)
        Dim bytesReq(1 + bytes.Length + 2 + 2 + 3 - 1) As Byte
        Dim index As Integer = 0
        ' The address must encode to at most 255 bytes, since its length is stored in a single
        ' byte.
        bytesReq(index) = bytes.Length
        index += 1
        Array.Copy(bytes, 0, bytesReq, index, bytes.Length)
        index += bytes.Length

        bytes = ConvertShortToArray(tcpPort)
        Array.Copy(bytes, 0, bytesReq, index, bytes.Length)
        index += bytes.Length

        bytes = ConvertShortToArray(udpPort)
        Array.Copy(bytes, 0, bytesReq, index, bytes.Length)
        index += bytes.Length

        bytesReq(index) = logicalChannelID
        index += 1
        bytesReq(index) = avType
        index += 1
        ' An audio-only request carries 0 in the stream-type byte instead of codeStreamType.
        If avType = EnumGBVideoResourceType.音频 Then
            bytesReq(index) = 0
        Else
            bytesReq(index) = codeStreamType
        End If

        ' index still points at the stream-type byte just written because it was not advanced, so
        ' it is moved to the head length to start the tail right after it.
        index = bytesReq.Length
        ' 15 = storage type, playback mode and speed (1 each) + two 6-byte BCD times; the 16-byte
        ' example head becomes 31 bytes.
        Array.Resize(bytesReq, bytesReq.Length + 15)
        ' 以上还有asServerIP IP地址不定长
        bytesReq(index) = memoryType
        index += 1
        bytesReq(index) = playBackMode
        index += 1
        ' Speed is sent only for the fast-forward and key-frame rewind modes; every other mode
        ' sends 0 whatever playSpeed holds.
        Select Case playBackMode
            Case EnumGBVideoPlayBackMode.快进回放增加指定快进倍数, EnumGBVideoPlayBackMode.关键帧快退回放增加指定快退倍数
                bytesReq(index) = playSpeed
            Case Else
                bytesReq(index) = 0
        End Select
        index += 1
        Dim bytestartTime() = ConvertDateToBcd(startTime)
        Array.Copy(bytestartTime, 0, bytesReq, index, bytestartTime.Length)
        index += bytestartTime.Length
        Dim byteendTime() = ConvertDateToBcd(endTime)
        Array.Copy(byteendTime, 0, bytesReq, index, byteendTime.Length)
        index += byteendTime.Length

        Return bytesReq
    End Function
#End Region
End Class

End Namespace
