' Reassembles multimedia uploads that arrive split into numbered sub-packets, and builds or parses
' related multimedia messages. ClassGBMultiMediaData holds one upload. FromBytesHeader parses the
' first packet's header and position block, and FromBytesData adds later packets. Both append
' ClassGBMultiMediaBasic entries keyed by sub-packet number, skip repeats, and set IsComplete once
' the stored count reaches TotalPackCount; GetMMData then joins the payloads in packet order.
' ClassMultiMediaTakePhoto serializes a 12-byte capture command. ClassMultiMediaSearchACk walks a
' search reply and fills SearchList with ClassGBMultiMediaSearchAckBasic records, with most
' failures logged through WriteException and turned into Nothing or False.
Imports WindowsControlLibrary.GBPlatform.JTCommand
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleSyncIO
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleOperation
Imports ClassLibraryGB
Imports ClassLibraryGB.Operation_GBData


Namespace GBPlatform
''' <summary>
''' State of one multimedia upload from a terminal: packets go in through FromBytesHeader or
''' FromBytesData, and GetMMData reads back the joined payload.
''' </summary>
Public Class ClassGBMultiMediaData
#Region "input"
    ''' <summary>
    ''' Passed to the position parser in FromBytesHeader, so the position block is decoded for the
    ''' chosen protocol variant.
    ''' </summary>
    Private _gbProtocolType As EnumGbProtocolType

    ''' <summary>
    ''' tpc sets the expected packet count, but FromBytesHeader later replaces it with the message's
    ''' SubPacketTotal. Any exception here is logged rather than thrown out of construction.
    ''' </summary>
    Public Sub New(ByVal tid As String, ByVal tpc As UShort, ByVal gbProtocolType As EnumGbProtocolType)
        Try
            _gbProtocolType = gbProtocolType
            IsComplete = False
            MyTerminalid = tid
            TotalPackCount = tpc
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaData_New")
        End Try
    End Sub

#End Region
#Region "c"

    ''' <summary>
    ''' Set to True only in FromBytesHeader or FromBytesData, when the stored packet count reaches
    ''' TotalPackCount; nothing in this class sets it back to False after construction.
    ''' </summary>
    Private isCompleteValue As Boolean
    Public Property IsComplete() As Boolean
        Get
            Return isCompleteValue
        End Get
        Set(ByVal value As Boolean)
            isCompleteValue = value
        End Set
    End Property

    Private myTerminalIDValue As String
    Public Property MyTerminalid As String
        Get
            Return myTerminalIDValue
        End Get
        Set(value As String)
            myTerminalIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Expected number of sub-packets; it is compared with MultiMediaDataList.Count to decide
    ''' completion.
    ''' </summary>
    Private totalPackCountValue As UShort
    Public Property TotalPackCount As UInt16
        Get
            Return totalPackCountValue
        End Get
        Set(value As UInt16)
            totalPackCountValue = value
        End Set
    End Property
    ''' <summary>
    ''' 是否包已经存在,-1是不存在，其他包号是已经存在
    ''' </summary>
    ''' <param name="pn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsSubPackNo(ByVal pn As Integer) As Integer
        ' Returns a 1-based position in MultiMediaDataList, not the packet number, and callers
        ' here only test it against -1. Null entries are skipped but still counted, so the
        ' position matches list order. Example: stored numbers [3, 5] and pn = 5 give 2, while pn
        ' = 4 gives -1.
        Try
            ' A null list can only come from the property setter, and it is treated as "packet not
            ' present".
            If MultiMediaDataList Is Nothing Then Return -1
            Dim i As Integer = 1
            For Each mmd As ClassGBMultiMediaBasic In MultiMediaDataList
                If mmd IsNot Nothing AndAlso mmd.SubPackNo = pn Then
                    Return i
                End If
                i += 1
            Next
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "IsContainsSubPackNo")
        End Try
        Return -1
    End Function

    Public Function FromBytesData(ByVal body As Byte(), ByVal subPackNo As UInt16) As ClassGBMultiMediaBasic
        Try

            ' Refreshed for every arriving packet, repeats included, so it records the latest
            ' activity rather than the latest new data.
            UpdateDate = Now()
            If IsContainsSubPackNo(subPackNo) = -1 Then
                '之前不存在这个包号
                Dim mmBase As New ClassGBMultiMediaBasic
                With mmBase
                    .SubPackNo = subPackNo
                    .MultiMediaData = body
                End With
                MultiMediaDataList.Add(mmBase)
                ' Same completion rule as the header path: with a total of 10, ten distinct
                ' packets set IsComplete.
                If MultiMediaDataList.Count >= TotalPackCount Then
                    IsComplete = True
                End If
                Return mmBase
            Else '已经存在同样包号数据 '还要更新一些包号进度信息
                If MultiMediaDataList.Count >= TotalPackCount Then
                    IsComplete = True
                End If
                Return Nothing
            End If
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "FromBytesData")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' 返回是空表示是无效的数据了，清不要再分包
    ''' </summary>
    ''' <param name="body"></param>
    ''' <param name="subPackNo"></param>
    ''' <returns></returns>
    Public Function FromBytesHeader(ByVal body As Byte(), ByVal subPackNo As UInt16, ByVal mc As ClassGBMsgContent, ByVal is24bitLoadOn As Boolean, ByVal oriData As Byte()) As ClassGBMultiMediaBasic
        Try

            ' Header layout read here: a 4-byte ID, then one byte each for media type, encoding,
            ' event and channel, ending at offset 8.
            Dim startIndex As Integer = 0
            ID = GetDWordFromByte(body, startIndex)
            startIndex += 4

            MultiMediaType = body(startIndex)
            startIndex += 1

            MultiMediaEncodeType = body(startIndex)
            startIndex += 1

            ActionType = body(startIndex)
            startIndex += 1

            ChannelID = body(startIndex)
            startIndex += 1

            ' A body of 8 bytes or fewer carries only the header, so no packet is recorded and
            ' Nothing is returned.
            If body.Length <= startIndex Then
                Return Nothing
            End If

            ' The 28-byte position block starts at offset 8, and everything after it is media.
            ' Example: a 100-byte body gives mediaData of 100 - 28 - 8 = 64 bytes copied from
            ' offset 36. A body of 9 to 35 bytes makes a copy throw, which is logged and returns
            ' Nothing.
            Dim gpsInfoByte(27) As Byte
            Array.Copy(body, 8, gpsInfoByte, 0, gpsInfoByte.Length)
            Dim mediaData(body.Length - gpsInfoByte.Length - 8 - 1) As Byte
            Array.Copy(body, 8 + gpsInfoByte.Length, mediaData, 0, mediaData.Length)

            UpdateDate = Now()
            ' The parse result is not checked, so a position that fails to decode still lets the
            ' packet be stored.
            GpsData.FromBytes(gpsInfoByte, mc.SimCard, is24bitLoadOn, _gbProtocolType)
            ' The message's own packet total overrides the constructor value, and the whole
            ' message content is kept in MsgContent.
            TotalPackCount = mc.SubPacketTotal
            MsgContent = mc
            ' The packet is stored only after the header fields and position have been
            ' overwritten, so a repeated first packet still refreshes them.
            Dim packIndex = IsContainsSubPackNo(subPackNo)
            If (packIndex = -1) Then '之前不存在这个包号
                Dim mmBase As New ClassGBMultiMediaBasic
                With mmBase
                    .SubPackNo = subPackNo
                    .MultiMediaData = mediaData
                End With
                MultiMediaDataList.Add(mmBase)
                ' Completion is count >= TotalPackCount, so a total of 10 is complete after 10
                ' distinct packets. The comparison is done as Integer, so a total of 0 marks the
                ' first stored packet complete.
                If MultiMediaDataList.Count >= TotalPackCount Then
                    IsComplete = True
                End If
                Return mmBase
            Else '已经存在同样包号数据 '还要更新一些包号进度信息
                If MultiMediaDataList.Count >= TotalPackCount Then
                    IsComplete = True
                End If
                Return Nothing
            End If

        Catch ex As Exception
            ' The log entry carries the body and the original frame in hex, together with the
            ' packet number.
            WriteException(ex, TraceEventType.Critical, "ClassMultiMediaUpLoadDataFromBytes:" + String.Format("body:{0},subPackNo:{1},oriData:{2}", BitConverter.ToString(body), subPackNo, BitConverter.ToString(oriData)))
        End Try
        Return Nothing
    End Function

    Private msgContentValue As New ClassGBMsgContent
    Public Property MsgContent As ClassGBMsgContent
        Get
            Return msgContentValue
        End Get
        Set(value As ClassGBMsgContent)
            msgContentValue = value
        End Set
    End Property


    ''' <summary>
    ''' Holds packets in arrival order; GetMMData sorts this list in place.
    ''' </summary>
    Private multiMediaDataListValue As New List(Of ClassGBMultiMediaBasic)
    Public Property MultiMediaDataList() As List(Of ClassGBMultiMediaBasic)
        Get
            Return multiMediaDataListValue
        End Get
        Set(ByVal value As List(Of ClassGBMultiMediaBasic))
            multiMediaDataListValue = value
        End Set
    End Property
    Public Function GetMMData() As Byte()
        Try
            ' Sorting by SubPackNo puts payloads in packet order whatever the arrival order was.
            ' Example: packet 2 (3 bytes) arrives before packet 1 (5 bytes); the result is 8 bytes
            ' with packet 1's bytes first.
            MultiMediaDataList.Sort(Function(x, y) x.SubPackNo.CompareTo(y.SubPackNo))
            Dim dataLen As Integer = 0
            For Each mmd As ClassGBMultiMediaBasic In MultiMediaDataList
                dataLen += mmd.MultiMediaData.Length
            Next
            ' An empty list gives dataLen 0 and a zero-length array. A null payload in any entry
            ' throws, which is logged and returns Nothing.
            Dim pData(dataLen - 1) As Byte
            Dim i As Integer = 0
            For Each mmd As ClassGBMultiMediaBasic In MultiMediaDataList
                Dim b() As Byte = mmd.MultiMediaData
                Array.Copy(b, 0, pData, i, b.Length)
                i += b.Length
            Next
            Return pData
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "GetMMData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 包下载最后更新时间
    ''' </summary>

    Private updateDateValue As Date
    Public Property UpdateDate() As Date
        Get
            Return updateDateValue
        End Get
        Set(ByVal value As Date)
            updateDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the header packet's position block; it is never replaced with Nothing inside
    ''' this class.
    ''' </summary>
    Private gpsDataValue As New ClassGBBasicPositionInfo
    Public Property GpsData As ClassGBBasicPositionInfo
        Get
            Return gpsDataValue
        End Get
        Set(value As ClassGBBasicPositionInfo)
            gpsDataValue = value
        End Set
    End Property
    ''' <summary>
    ''' 逻辑通道
    ''' </summary>

    Private channelIDValue As Byte
    Public Property ChannelID As Byte
        Get
            Return channelIDValue
        End Get
        Set(value As Byte)
            channelIDValue = value
        End Set
    End Property

    Private actionTypeValue As EnumGBMutiMediaEventCode
    ''' <summary>
    ''' 事件
    ''' </summary>

    Public Property ActionType As EnumGBMutiMediaEventCode
        Get
            Return actionTypeValue
        End Get
        Set(value As EnumGBMutiMediaEventCode)
            actionTypeValue = value
        End Set
    End Property

    Private multiMediaEncodeTypeValue As EnumGBMultiMediaFormatCode
    ''' <summary>
    ''' 多媒体编码类型
    ''' </summary>

    Public Property MultiMediaEncodeType As EnumGBMultiMediaFormatCode
        Get
            Return multiMediaEncodeTypeValue
        End Get
        Set(value As EnumGBMultiMediaFormatCode)
            multiMediaEncodeTypeValue = value
        End Set
    End Property

    Private multiMediaTypeValue As EnumMultiMediaType
    ''' <summary>
    ''' 多媒体类型
    ''' </summary>

    Public Property MultiMediaType As EnumMultiMediaType
        Get
            Return multiMediaTypeValue
        End Get
        Set(value As EnumMultiMediaType)
            multiMediaTypeValue = value
        End Set
    End Property
    Private IDValue As Integer

    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set(ByVal value As Integer)
            IDValue = value
        End Set
    End Property
#End Region


End Class

''' <summary>
''' One received sub-packet: its number and its payload bytes.
''' </summary>
Public Class ClassGBMultiMediaBasic
    Public Sub New()
    End Sub

    Private multiMediaDataValue As Byte()
    ''' <summary>
    ''' 多媒体数据
    ''' </summary>

    Public Property MultiMediaData() As Byte()
        Get
            Return multiMediaDataValue
        End Get
        Set(ByVal value As Byte())
            multiMediaDataValue = value
        End Set
    End Property

    Private subPackNoValue As UInt16
    ''' <summary>
    ''' 数据包编号
    ''' </summary>
    Public Property SubPackNo As UShort
        Get
            Return subPackNoValue
        End Get
        Set(value As UShort)
            subPackNoValue = value
        End Set
    End Property
    Public Function ToStringDetail() As String
        ' Hex-dumps the payload, so MultiMediaData must be set before this is called.
        Return String.Format("包号：{0},数据：{1}", SubPackNo, BitConverter.ToString(MultiMediaData))
    End Function
End Class

''' <summary>
''' Parameters of a capture command, serialized by ToBytes.
''' </summary>
Public Class ClassMultiMediaTakePhoto
    Private chromaValue As Byte
    ''' <summary>
    ''' 色度
    ''' </summary>
    Public Property Chroma As Byte
        Get
            Return chromaValue
        End Get
        Set(value As Byte)
            chromaValue = value
        End Set
    End Property

    Private saturatenessValue As Byte
    ''' <summary>
    ''' 饱和度
    ''' </summary>
    Public Property Saturateness As Byte
        Get
            Return saturatenessValue
        End Get
        Set(value As Byte)
            saturatenessValue = value
        End Set
    End Property
    Private contrastValue As Byte
    ''' <summary>
    ''' 对比度
    ''' </summary>
    Public Property Contrast As Byte
        Get
            Return contrastValue
        End Get
        Set(value As Byte)
            contrastValue = value
        End Set
    End Property

    Private brightnessValue As Byte
    ''' <summary>
    ''' 亮度
    ''' </summary>

    Public Property Brightness() As Byte
        Get
            Return brightnessValue
        End Get
        Set(ByVal value As Byte)
            brightnessValue = value
        End Set
    End Property
    Private qualityValue As Byte
    ''' <summary>
    ''' 视频质量
    ''' </summary>

    Public Property Quality() As Byte
        Get
            Return qualityValue
        End Get
        Set(ByVal value As Byte)
            qualityValue = value
        End Set
    End Property

    Private resolutionValue As EnumResolution
    ''' <summary>
    ''' 分辨率
    ''' </summary>

    Public Property Resolution As EnumResolution
        Get
            Return resolutionValue
        End Get
        Set(value As EnumResolution)
            resolutionValue = value
        End Set
    End Property

    Private saveFlagValue As EnumSaveFlag
    ''' <summary>
    ''' 保存标志
    ''' </summary>

    Public Property SaveFlag As EnumSaveFlag
        Get
            Return saveFlagValue
        End Get
        Set(value As EnumSaveFlag)
            saveFlagValue = value
        End Set
    End Property

    Private takeIntervalValue As UInt16
    ''' <summary>
    ''' 拍照间隔/录像时间
    ''' </summary>

    Public Property TakeInterval() As UInt16
        Get
            Return takeIntervalValue
        End Get
        Set(ByVal value As UInt16)
            takeIntervalValue = value
        End Set
    End Property

    Private takeCmdValue As UInt16
    ''' <summary>
    ''' 拍摄指令
    ''' </summary>

    Public Property TakeCmd() As UInt16
        Get
            Return takeCmdValue
        End Get
        Set(ByVal value As UInt16)
            takeCmdValue = value
        End Set
    End Property

    Private channelIDValue As Byte
    Public Property ChannelID As Byte
        Get
            Return channelIDValue
        End Get
        Set(value As Byte)
            channelIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fixed 12-byte body: channel (1), command (2) and interval (2), then save flag,
    ''' resolution, quality, brightness, contrast, saturation and chroma at one byte each in offsets
    ''' 5 to 11. The two 16-bit fields take whatever byte order ConvertShortToArray produces.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim i As Integer = 0
            Dim b(11) As Byte
            b(i) = ChannelID
            i += 1
            Array.Copy(ConvertShortToArray(TakeCmd), 0, b, i, 2)
            i += 2
            Array.Copy(ConvertShortToArray(TakeInterval), 0, b, i, 2)
            i += 2
            ' Enum values are narrowed to one byte each here.
            b(i) = SaveFlag
            i += 1
            b(i) = Resolution
            i += 1
            b(i) = Quality
            i += 1
            b(i) = Brightness
            i += 1
            b(i) = Contrast
            i += 1
            b(i) = Saturateness
            i += 1
            b(i) = Chroma
            Return b
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassMultiMediaBasic_ToBytes")
        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' 多媒体检索应答
''' </summary>
Public Class ClassMultiMediaSearchACk
    ''' <summary>
    ''' Body layout: a 2-byte reply serial, 2 count bytes that are skipped, then item records until
    ''' the end. The counts carried in the body are not used; SearchList grows only by records whose
    ''' position parsed.
    ''' </summary>
    Public Function CmdBatchMultiMediaSearchACK(ByVal body As Byte(), ByVal simcard As String, ByVal _is24bitLoadOn As Boolean) As Boolean
        Try

            Dim i As Integer = 0
            AckSerialNo = GetWordFromByte(body, i)
            i += 2
            i += 2 '数据项个数、检索总个数
            While i < body.Length
                ' A fresh item per record means a record whose position fails does not inherit the
                ' previous record's Position.
                Dim ml As New ClassGBMultiMediaSearchAckBasic(_gbProtocolType)
                ' FromBytes takes the offset by value, so its own advances are lost to this loop,
                ' which must step i itself.
                If ml.FromBytes(body, i, simcard, _is24bitLoadOn) AndAlso ml.Position IsNot Nothing Then
                    SearchList.Add(ml)
                End If
                ' Each item advances by its re-serialized length, which is 31 bytes (3 header
                ' bytes plus a 31-byte buffer). A body with 2 items is 4 + 62 = 66 bytes. An
                ' item whose position fails to parse is not added, and the loop still advances
                ' by the same length to the next item.
                i += ml.ToBytes.Length
            End While
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "CmdBatchMultiMediaSearchACK")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Passed to every item, so positions are parsed for the same protocol variant.
    ''' </summary>
    Private _gbProtocolType As EnumGbProtocolType

    Public Sub New(ByVal gbProtocolType As EnumGbProtocolType)
        _gbProtocolType = gbProtocolType
    End Sub
    ''' <summary>
    ''' 应答流水号
    ''' </summary>

    Private ackSerialNoValue As UInt16
    Public Property AckSerialNo() As UInt16
        Get
            Return ackSerialNoValue
        End Get
        Set(ByVal value As UInt16)
            ackSerialNoValue = value
        End Set
    End Property

    ''' <summary>
    ''' 数据项个数
    ''' </summary>
    Private searchListValue As New List(Of ClassGBMultiMediaSearchAckBasic)
    Public Property SearchList() As List(Of ClassGBMultiMediaSearchAckBasic)
        Get
            Return searchListValue
        End Get
        Set(ByVal value As List(Of ClassGBMultiMediaSearchAckBasic))
            searchListValue = value
        End Set
    End Property

    ''' <summary>
    ''' 检索总个数
    ''' </summary>
    Public ReadOnly Property MultiMediaCount As UInt16
        Get
            ' Counts only the records kept, which can be fewer than the records in the body, since
            ' records without a parsed position are dropped.
            Return SearchList.Count
        End Get
    End Property
End Class

''' <summary>
''' One search result record: media type, channel, event and a decoded position.
''' </summary>
Public Class ClassGBMultiMediaSearchAckBasic
    Public Sub New(ByVal gbProtocolType As EnumGbProtocolType)
        _gbProtocolType = gbProtocolType
    End Sub

    Private _gbProtocolType As EnumGbProtocolType
    Private positionValue As ClassGBBasicPositionInfo
    Public Property Position() As ClassGBBasicPositionInfo
        Get
            Return positionValue
        End Get
        Set(ByVal value As ClassGBBasicPositionInfo)
            positionValue = value
        End Set
    End Property
    Private actionTypeValue As EnumGBMutiMediaEventCode
    ''' <summary>
    ''' 事件
    ''' </summary>
    Public Property ActionType As EnumGBMutiMediaEventCode
        Get
            Return actionTypeValue
        End Get
        Set(value As EnumGBMutiMediaEventCode)
            actionTypeValue = value
        End Set
    End Property

    Private channelIDValue As Byte
    ''' <summary>
    ''' 通道ID
    ''' </summary>
    Public Property ChannelID As Byte
        Get
            Return channelIDValue
        End Get
        Set(value As Byte)
            channelIDValue = value
        End Set
    End Property
    Private multiMediaTypeValue As EnumMultiMediaType
    ''' <summary>
    ''' 多媒体类型
    ''' </summary>
    Public Property MultiMediaType As EnumMultiMediaType
        Get
            Return multiMediaTypeValue
        End Get
        Set(value As EnumMultiMediaType)
            multiMediaTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 31 bytes on success: three header bytes, then the position bytes from offset 3. With
    ''' no Position the tail stays zero. The batch parser relies on this length to step between
    ''' records.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim b(30) As Byte
            Dim i As Integer = 0
            b(i) = MultiMediaType
            i += 1
            b(i) = ChannelID
            i += 1
            b(i) = ActionType
            i += 1
            If Position IsNot Nothing Then
                Dim bb() As Byte = Position.ToBytes()
                Array.Copy(bb, 0, b, i, bb.Length)
            End If
            Return b
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaSearchAckBasic_ToBYtes")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Hands every byte after this record's 3 header bytes to the position parser, not just this
    ''' record's share, so the parser reads from the front of the remaining data. Returns True
    ''' whenever the header bytes exist, even when Position stays Nothing.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte(), ByVal i As Integer, ByVal simCard As String, ByVal _is24bitLoadOn As Boolean) As Boolean
        Try
            MultiMediaType = body(i)
            i += 1
            ChannelID = body(i)
            i += 1
            ActionType = body(i)
            i += 1

            ' When i equals body.Length, bb is a zero-length array and the position parser
            ' receives no data.
            Dim bb(body.Length - i - 1) As Byte
            Array.Copy(body, i, bb, 0, bb.Length)

            Dim pos As New ClassGBBasicPositionInfo
            If pos.FromBytes(bb, simCard, _is24bitLoadOn, _gbProtocolType) Then Position = pos
            i += bb.Length
            Return True

        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaSearchAckBasic_FromBYtes")
        End Try
        Return False
    End Function
End Class
End Namespace
