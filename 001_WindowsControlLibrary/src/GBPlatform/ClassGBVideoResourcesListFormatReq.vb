' Holds one query for recorded audio/video resources and converts it to and from fixed byte
' layouts. The query covers the channel, the time range, the alarm flags and the resource, stream
' and storage types. There are three layouts: 24 bytes with 6-byte BCD times, 28 bytes with 8-byte
' times shifted to UTC, and a 20-byte playback layout without alarm flags. Each overload taking a
' start index copies a fixed-size slice and passes it to the single-array overload, which checks
' the length and fills the properties in place. The methods are Overridable, so a derived record
' can append its own field after these layouts.
Imports Newtonsoft.Json
Imports NetLibrary
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBVideoResourcesListFormatReq
#Region "永久属性"
    ' 音视频通道号(1)、音视频资源类型(0：音视频，1：音频，2：视频，3：视频或音视频)
    ' 码流类型(1：主码流，2：子码流)、存储器类型(0：主存储器或不区分，1：灾备存储器)
    ' 开始时间(bcd_6)、结束时间(bcd_6)、告警标志(BY32)
    ' 注意：日期格式为 YYMMDDHHmmss
    ' 查询描述，由平台向终端发起
    ''' <summary>
    ''' 音视频通道号
    ''' </summary>
    Public Property logicalChannelID As Byte

    ''' <summary>
    ''' 开始时间
    ''' </summary>
    Public Property startTime As Date = Now

    ''' <summary>
    ''' 结束时间
    ''' </summary>
    Public Property endTime As Date = Now

    ''' <summary>
    ''' 位置告警标志
    ''' </summary>
    Public Property positionAlertFlag As New ClassGBPositionAlert


    ''' <summary>
    ''' 常规标志（供应商ID_终端自定义）
    ''' </summary>
    Public Property videoAlertFlag As New ClassGBVideoAlert

    ''' <summary>
    ''' 音视频资源类型：0：音视频，1：音频，2：视频，3：视频或音视频
    ''' </summary>
    Public Property resourceType As EnumGBVideoResourceType

    ''' <summary>
    ''' 码流类型：1：主码流，2：子码流
    ''' </summary>
    Public Property codeStreamType As EnumGBVideoResourceCodeStreamType


    ''' <summary>
    ''' 存储器类型：0：主存储器或不区分，1：灾备存储器
    ''' </summary>
    Public Property memoryType As EnumGBVideoResourceMemoryType

#End Region

#Region "指令流程"

#End Region

#Region "数据处理/读写更新"
    Public Overrides Function ToString() As String
        ' Enum fields print by member name; a value not defined in its enum makes Enum.GetName
        ' return Nothing, which prints as empty text.
        Dim str = String.Format("codeStreamType:{0},endTime:{1},logicalChannelID:{2},memoryType:{3},positionAlertFlag:{4},resourceType:{5},startTime:{6},videoAlertFlag:{7}",
                                System.Enum.GetName(GetType(EnumGBVideoResourceCodeStreamType), codeStreamType),
                                endTime, logicalChannelID,
                                System.Enum.GetName(GetType(EnumGBVideoResourceMemoryType), memoryType),
                                positionAlertFlag.ToStringTrace(),
                                System.Enum.GetName(GetType(EnumGBVideoResourceType), resourceType),
                                startTime, videoAlertFlag.ToString)
        Return str
    End Function

    Public Overridable Function ToBytes() As Byte()
        ' 24 bytes = channel (1) + start and end BCD times (6 each) + alarm flags (8) + resource,
        ' stream and storage types (1 each).
        Dim outBytes(23) As Byte
        Dim index As Integer = 0
        outBytes(index) = logicalChannelID
        index += 1
        Dim bytestartTime() = ConvertDateToBcd(startTime)
        Array.Copy(bytestartTime, 0, outBytes, index, bytestartTime.Length)
        index += bytestartTime.Length
        Dim byteendTime() = ConvertDateToBcd(endTime)
        Array.Copy(byteendTime, 0, outBytes, index, byteendTime.Length)
        index += byteendTime.Length
        ' The 64-bit flag word carries the video alarm bits in its high 32 bits and the position
        ' alarm bits in its low 32; FromBytes splits it the same way.
        Dim byteFlag() = ConvertLongToArray((CType(videoAlertFlag.ToInt32, UInt64) << 32) + positionAlertFlag.ToInt)
        Array.Copy(byteFlag, 0, outBytes, index, byteFlag.Length)
        index += byteFlag.Length
        outBytes(index) = resourceType
        index += 1
        outBytes(index) = codeStreamType
        index += 1
        ' index is not advanced after this byte because it fills the last slot, 23.
        outBytes(index) = memoryType
        Return outBytes
    End Function

    Public Overridable Function ToBytesUtc() As Byte()
        ' 28 bytes: the same fields as ToBytes, but each time takes 8 bytes instead of 6.
        Dim outBytes(27) As Byte
        Dim index As Integer = 0
        outBytes(index) = logicalChannelID
        index += 1
        Dim tempDate = startTime
        ' Local times are shifted to UTC with the zone's base offset, which leaves out
        ' daylight-saving changes; FromBytesUtc adds the same offset back.
        tempDate = tempDate.Subtract(TimeZoneInfo.Local.BaseUtcOffset)
        Dim bytestartTime() = ConvertDateToUtcBytes(tempDate)
        Array.Copy(bytestartTime, 0, outBytes, index, bytestartTime.Length)
        index += bytestartTime.Length
        tempDate = endTime
        tempDate = tempDate.Subtract(TimeZoneInfo.Local.BaseUtcOffset)
        Dim byteendTime() = ConvertDateToUtcBytes(tempDate)
        Array.Copy(byteendTime, 0, outBytes, index, byteendTime.Length)
        index += byteendTime.Length
        Dim byteFlag() = ConvertLongToArray((CType(videoAlertFlag.ToInt32, UInt64) << 32) + positionAlertFlag.ToInt)
        Array.Copy(byteFlag, 0, outBytes, index, byteFlag.Length)
        index += byteFlag.Length
        outBytes(index) = resourceType
        index += 1
        outBytes(index) = codeStreamType
        index += 1
        outBytes(index) = memoryType
        Return outBytes
    End Function

    Public Overridable Function FromBytes(recBytes() As Byte, startIndex As Integer) As Boolean
        Dim bytesTemp(23) As Byte
        ' Array.Copy throws if fewer than 24 bytes remain after startIndex, so a short input fails
        ' here before the length check below.
        Array.Copy(recBytes, startIndex, bytesTemp, 0, bytesTemp.Length)
        Return FromBytes(bytesTemp)
    End Function

    Public Overridable Function FromBytes(ByVal recBytes() As Byte) As Boolean
        ' Longer arrays are accepted and only the first 24 bytes are read, which lets the derived
        ' record pass its 28-byte array here.
        If recBytes.Length < 24 Then
            Return False
        Else
            Dim index As Integer = 0
            logicalChannelID = recBytes(index)
            index += 1
            ' Each BCD time is read as YYMMDDHHmmss and takes 6 bytes.
            startTime = GetDateFromBCDStrYYMMDDHHmmss(recBytes, index)
            index += 6
            endTime = GetDateFromBCDStrYYMMDDHHmmss(recBytes, index)
            index += 6

            Dim tempResult = GetLongFromByte(recBytes, index)
            ' The low 32 bits go to the position alarm and the high 32 bits to the video alarm,
            ' mirroring ToBytes.
            positionAlertFlag.FromInt((tempResult And &HFFFFFFFFUL))
            videoAlertFlag.FromInt32((tempResult >> 32) And &HFFFFFFFF)
            index += 8

            ' The three type bytes are stored in the enum properties as they are, even when a
            ' value has no named member.
            resourceType = recBytes(index)
            index += 1
            codeStreamType = recBytes(index)
            index += 1
            memoryType = recBytes(index)

            Return True
        End If
    End Function

    Public Overridable Function FromBytesUtc(recBytes() As Byte, startIndex As Integer) As Boolean
        ' The slice is 28 bytes, matching the ToBytesUtc layout.
        Dim bytesTemp(27) As Byte
        Array.Copy(recBytes, startIndex, bytesTemp, 0, bytesTemp.Length)
        Return FromBytesUtc(bytesTemp)
    End Function

    Public Overridable Function FromBytesUtc(ByVal recBytes() As Byte) As Boolean
        If recBytes.Length < 28 Then
            Return False
        Else
            Dim index As Integer = 0
            logicalChannelID = recBytes(index)
            index += 1
            startTime = GetDateFromUtc(recBytes, index)
            index += 8
            endTime = GetDateFromUtc(recBytes, index)
            index += 8
            ' Both times are moved back from UTC to local time with the base offset, undoing the
            ' shift in ToBytesUtc.
            startTime = startTime.Add(TimeZoneInfo.Local.BaseUtcOffset)
            endTime = endTime.Add(TimeZoneInfo.Local.BaseUtcOffset)

            Dim tempResult = GetLongFromByte(recBytes, index)
            positionAlertFlag.FromInt((tempResult And &HFFFFFFFFUL))
            videoAlertFlag.FromInt32((tempResult >> 32) And &HFFFFFFFF)
            index += 8

            resourceType = recBytes(index)
            index += 1
            codeStreamType = recBytes(index)
            index += 1
            memoryType = recBytes(index)

            Return True
        End If
    End Function

    Public Overridable Function FromBytesPlayBack(recBytes() As Byte, startIndex As Integer) As Boolean
        Dim bytesTemp(19) As Byte
        Array.Copy(recBytes, startIndex, bytesTemp, 0, bytesTemp.Length)
        Return FromBytesPlayBack(bytesTemp)
    End Function

    ''' <summary>
    ''' Playback layout of 20 bytes: the channel and the three type bytes come first, then two
    ''' 8-byte UTC times; the alarm flags keep their current values.
    ''' </summary>
    Public Overridable Function FromBytesPlayBack(ByVal recBytes() As Byte) As Boolean
        If recBytes.Length < 20 Then
            Return False
        Else
            Dim index As Integer = 0
            logicalChannelID = recBytes(index)
            index += 1
            resourceType = recBytes(index)
            index += 1
            codeStreamType = recBytes(index)
            index += 1
            memoryType = recBytes(index)
            index += 1
            startTime = GetDateFromUtc(recBytes, index)
            index += 8
            endTime = GetDateFromUtc(recBytes, index)
            index += 8
            ' The same base-offset shift to local time as in FromBytesUtc.
            startTime = startTime.Add(TimeZoneInfo.Local.BaseUtcOffset)
            endTime = endTime.Add(TimeZoneInfo.Local.BaseUtcOffset)
            Return True
        End If
    End Function
#End Region

End Class

End Namespace
