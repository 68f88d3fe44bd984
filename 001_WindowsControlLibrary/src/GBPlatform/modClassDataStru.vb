' Parses fixed-layout byte payloads into three types: an audio/video capability structure, a
' custom command wrapper taken from a platform message body, and the body format carried in such
' messages. Each FromBytes reads fields in wire order with a running offset, so reordering reads
' shifts every later field. The two classes check a declared length against the bytes remaining
' before reading the payload, and they log and return False on any exception.
Imports NetLibrary.ModuleString
Imports NetLibrary.ModulePacket
Imports CommonDll.ModulePublic
Imports CommonDll
Imports ClassLibraryGB

Namespace GBPlatform
Public Structure StruGBAVProperty
    Public Overrides Function ToString() As String
        Return String.Format("音频编码方式:{0} 音频声道数量:{1} 音频采样率:{2} 音频采样位数:{3} 音频帧长度:{4} " & vbCrLf & "是否支持音频输出:{5} 视频编码类型:{6} 最大音频物理通道数:{7}", [Enum].GetName(GetType(EnumGBAvEncodeType), audioEncodeType), audioSoundChannelNum,
            [Enum].GetName(GetType(EnumGBAudioSampleRate), audioSampleRate), audioSampleBit, audioFrameLen, isSupportAudioOutput, [Enum].GetName(GetType(EnumGBAvEncodeType), videoEncodeType), maxAudioLogicalChannelNum)
    End Function
    Public Property videoEncodeType As EnumGBAvEncodeType
    Public Property maxAudioLogicalChannelNum As Byte
    Public Property maxVideoLogicalChannelNum As Byte
    Public Property audioEncodeType As EnumGBAvEncodeType
    Public Property audioSoundChannelNum As Byte
    Public Property audioSampleRate As EnumGBAudioSampleRate
    Public Property audioSampleBit As Byte
    Public Property audioFrameLen As UInt16
    Public Property isSupportAudioOutput As EnumGBIsBitAlert
    Public Function FromBytes(ByVal recBytes As Byte()) As Boolean
        ' The layout needs exactly ten bytes: eight single-byte fields plus a two-byte frame
        ' length. Shorter input returns False before any field changes.
        If recBytes.Length < 10 Then Return False
        Dim pos As Integer = 0
        ' Raw byte values go into the enum-typed properties without checking that they match a
        ' defined member.
        audioEncodeType = recBytes(pos)
        pos += 1
        audioSoundChannelNum = recBytes(pos)
        pos += 1
        audioSampleRate = recBytes(pos)
        pos += 1
        audioSampleBit = recBytes(pos)
        pos += 1
        ' Occupies offsets 4 and 5, with byte order set by GetShortFromByteArray.
        audioFrameLen = GetShortFromByteArray(recBytes, pos)
        pos += 2
        isSupportAudioOutput = recBytes(pos)
        pos += 1
        videoEncodeType = recBytes(pos)
        pos += 1
        maxAudioLogicalChannelNum = recBytes(pos)
        pos += 1
        maxVideoLogicalChannelNum = recBytes(pos)
        Return True
    End Function
End Structure
''' <summary>
''' 上级平台向下级平台自定义命令类
''' </summary>
Public Class ClassGBPlatFormMsg
    Public Property SubDataType As GBUpPlatformSubDataType
    Public Property SubDataLen As UInt32
    Public Property SubData As Byte()
    Public Function FromBytes(ByVal mc As MsgContentPlatform) As Boolean
        Try
            Dim pos As Integer = 0
            ' The header is a 2-byte subtype and a 4-byte length, so the payload starts at offset
            ' 6.
            SubDataType = GetShortFromByteArray(mc.Msgbody, pos)
            pos += 2
            SubDataLen = GetInt32FromByteArray(mc.Msgbody, pos)
            pos += 4
            ' For example, a 10-byte body leaves 4 bytes after the header, so a SubDataLen of 5
            ' throws and the method returns False.
            If SubDataLen > CLng(mc.Msgbody.Length) - pos Then
                Throw New ArgumentOutOfRangeException("SubDataLen", SubDataLen, "SubDataLen exceeds message body length")
            End If
            ' A SubDataLen of zero gives an empty array (0 To -1).
            Dim temp(0 To SubDataLen - 1) As Byte
            Array.Copy(mc.Msgbody, pos, temp, 0, temp.Length)
            SubData = temp
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_PlatForm_MSG" & BitConverter.ToString(mc.Msgbody))
        End Try
        Return False
    End Function
End Class
''' <summary>
''' 上级平台向下级平台发送自定义格式消息中的格式
''' </summary>
Public Class ClassGBPlatFormMsgBody
    Public Property InfoID As UInt32
    Public Property InfoLen As UInt32
    Public Property Info As String
    Public Property ObjectType As EnumGBUpPlatFormMsgPostQueryACKObjectType
    Public Property ObjectID As String
    Public Function FromBytes(ByVal data As Byte()) As Boolean
        Try
            Dim pos As Integer = 0
            ' The layout is a 1-byte object type, a 12-byte ObjectID, a 4-byte InfoID and a 4-byte
            ' InfoLen, followed by the Info text from offset 21.
            ObjectType = data(pos)
            pos += 1
            ObjectID = GetStringFromByteArray(data, 12, pos)
            pos += 12
            InfoID = GetInt32FromByteArray(data, pos)
            pos += 4
            InfoLen = GetInt32FromByteArray(data, pos)
            pos += 4
            ' For example, 30 bytes of data leave 9 after offset 21, so any InfoLen up to 9 is
            ' accepted.
            If InfoLen > CLng(data.Length) - pos Then
                Throw New ArgumentOutOfRangeException("InfoLen", InfoLen, "InfoLen exceeds data length")
            End If
            Info = GetStringFromByteArray(data, CInt(InfoLen), pos)
            Return True
        Catch ex As Exception
            ' Properties set before the failure keep their values, and the whole input is logged
            ' as hex.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Batch_Slave_Rec_Down_PlatForm_MSG_Post_Query_Req" & BitConverter.ToString(data))
        End Try
        Return False
    End Function
End Class
End Namespace
