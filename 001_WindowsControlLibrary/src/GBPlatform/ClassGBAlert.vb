' Builds the byte payloads for terminal video alarm flags, video analysis alarm thresholds,
' audio/video channel lists and video encoding parameters. The flag classes map each
' EnumGBIsBitAlert property to a bit by parsing the property's name into a matching enum, so
' renaming a property or its enum member changes or breaks the encoding. The container classes
' keep lists, write a count header and then append each item's ToBytes output at a running offset.
' Their buffer sizes therefore depend on each item writing a fixed number of bytes. Multi-byte
' values go through shared helper converters, so their byte order is set there.
Namespace GBPlatform

    ''' <summary>
    ''' 1078-2016终端报警
    ''' </summary>
    Public Class ClassGBVideoAlert
        ''' <summary>
        ''' Packs the flags through ToInt32 and passes the 32-bit value to the shared converter, so
        ''' the byte order comes from that helper.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Return CommonDll.ModulePublic.ConvertInt32ToArray(ToInt32)
        End Function

        ''' <summary>
        ''' Builds the mask by reflection. Every public property typed EnumGBIsBitAlert counts as a
        ''' flag, and its bit index is the value of the EnumGBVideoAlert member with the same name.
        ''' </summary>
        Public Function ToInt32() As Int32
            Dim result As Int32 = 0
            For Each p As Reflection.PropertyInfo In Me.GetType.GetProperties
                ' Properties of other types are skipped, so adding a non-flag property leaves the
                ' mask unchanged.
                If p.PropertyType Is GetType(EnumGBIsBitAlert) Then
                    '通过同名GBVideoAlert枚举值确定位，Bool转整型 再 左移位
                    Dim bit As Byte = CType([Enum].Parse(GetType(EnumGBVideoAlert), p.Name), Byte)
                    Dim state As EnumGBIsBitAlert = CType(p.GetValue(Me, Nothing), Byte)
                    ' Adding powers of two acts as a bit OR only while each state is 0 or 1 and no
                    ' two properties share a bit. For example, set flags at bits 0 and 2 give 1 +
                    ' 4 = 5. The power is a Double that is converted back to Int32.
                    result += 2 ^ bit * state        '左移
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Reverses ToInt32. Each flag property's bit is shifted down to position 0 and masked, so
        ''' every property becomes 0 or 1, and bits with no matching property are ignored.
        ''' </summary>
        Public Sub FromInt32(ByVal result As Int32)

            For Each p As Reflection.PropertyInfo In Me.GetType.GetProperties
                If p.PropertyType Is GetType(EnumGBIsBitAlert) Then
                    Dim bit As Byte = CType([Enum].Parse(GetType(EnumGBVideoAlert), p.Name), Byte)
                    ' For example, result = 5 and bit = 2 give (5 >> 2) And 1 = 1.
                    Dim state As Byte = (result >> bit) And &H1
                    p.SetValue(Me, CType(state, EnumGBIsBitAlert), Nothing)
                End If
            Next
        End Sub
        Public Property 特殊报警录像达到存储阈值报警 As EnumGBIsBitAlert
        Public Property 异常驾驶行为报警 As EnumGBIsBitAlert
        Public Property 客车超员报警 As EnumGBIsBitAlert
        Public Property 其它视频设备故障报警 As EnumGBIsBitAlert
        Public Property 存储单元故障报警 As EnumGBIsBitAlert
        Public Property 视频信号遮挡报警 As EnumGBIsBitAlert
        Public Property 视频信号丢失报警 As EnumGBIsBitAlert
        ''' <summary>
        ''' Lists the flags in a fixed order that differs from the declaration order. A new flag
        ''' property must be added here by hand to appear in the text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("其它视频设备故障报警:{0}, 存储单元故障报警:{1}, 客车超员报警:{2}, 异常驾驶行为报警:{3}, 特殊报警录像达到存储阈值报警:{4}, 视频信号丢失报警:{5}, 视频信号遮挡报警:{6}",
                                     Me.其它视频设备故障报警, Me.存储单元故障报警, Me.客车超员报警, Me.异常驾驶行为报警, Me.特殊报警录像达到存储阈值报警, Me.视频信号丢失报警, Me.视频信号遮挡报警)
        End Function
    End Class

    ''' <summary>
    ''' 视频分析报警阀值
    ''' </summary>
    Public Class ClassGBVideoAnalysisAlertSet
        '超载阀值
        Public Property loadPersonCount As Byte
        ''' <summary>
        ''' Written as the second byte of ToBytes, after loadPersonCount.
        ''' </summary>
        Public Property pilaoGate As Byte

        ''' <summary>
        ''' Fixed two-byte payload: index 0 is loadPersonCount and index 1 is pilaoGate. New Byte(1)
        ''' gives an upper bound of 1, which means two elements.
        ''' </summary>
        Public Function ToBytes() As Byte()
            Dim result() As Byte = New Byte(1) {}
            Dim i As Int32 = 0
            result(i) = Me.loadPersonCount
            i += 1
            result(i) = Me.pilaoGate

            Return result
        End Function
    End Class

    ''' <summary>
    ''' 音视频通道列表
    ''' </summary>
    Public Class ClassGBAVChnanelList
        '音视频通道总数 sum
        Public ReadOnly Property avChannelTotal As Byte
            Get
                If Not videoChannelMapList Is Nothing Then
                    ' Recounts the maps of this type on every read. The Int32 count is narrowed to
                    ' Byte, so it must not exceed 255.
                    Return (From cm In videoChannelMapList Where cm.channelType = EnumGBVideoChannelType.音视频).ToList.Count
                End If

                ' Returning Nothing from a Byte property yields 0.
                Return Nothing
            End Get
        End Property
        '音频通道总数 sum
        Public ReadOnly Property audioChannelTotal As Byte
            Get
                If Not videoChannelMapList Is Nothing Then
                    Return (From cm In videoChannelMapList Where cm.channelType = EnumGBVideoChannelType.音频).ToList.Count
                End If

                Return Nothing
            End Get
        End Property
        '视频通道总数 sum
        Public ReadOnly Property videoChannelTotal As Byte
            Get
                If Not videoChannelMapList Is Nothing Then
                    Return (From cm In videoChannelMapList Where cm.channelType = EnumGBVideoChannelType.视频).ToList.Count
                End If

                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Keeps the maps in insertion order, and ToBytes writes them in that order rather than
        ''' grouped by type. ReadOnly only fixes the list reference; AddChannelMap and ClearMapList
        ''' change its contents.
        ''' </summary>
        Public ReadOnly Property videoChannelMapList As New List(Of ClassGBAVChannelMap)

        ''' <summary>
        ''' Builds a map from raw values. The logicalChannelID byte is stored into an enum-typed
        ''' property without any range check.
        ''' </summary>
        Public Sub AddChannelMap(ByVal physicalChannelId As Byte, ByVal logicalChannelID As Byte, ByVal channelType As EnumGBVideoChannelType, ByVal isConnectPTZ As EnumGBIsConnect)
            Dim cm As New ClassGBAVChannelMap
            cm.channelType = channelType
            cm.physicalChannelID = physicalChannelId
            cm.logicChannelID = logicalChannelID
            cm.isConnectPTZ = isConnectPTZ
            Me.videoChannelMapList.Add(cm)
        End Sub

        ''' <summary>
        ''' Adds the caller's own instance, so later changes to it show up in ToBytes.
        ''' </summary>
        Public Sub AddChannelMap(ByVal cm As ClassGBAVChannelMap)
            Me.videoChannelMapList.Add(cm)
        End Sub

        Public Sub ClearMapList()
            videoChannelMapList.Clear()
        End Sub

        Public Function ToBytes() As Byte()
            Dim channelTotalCount As Byte = Me.audioChannelTotal + Me.avChannelTotal + Me.videoChannelTotal
            ' The length is 3 header bytes plus 4 bytes per counted map, and the -1 is there
            ' because New Byte(n) takes an upper bound. For 2 audio-video maps and 1 video map
            ' this gives 3 + 3*4 = 15 bytes, indices 0 to 14.
            Dim channelCount As Int32 = 3 + channelTotalCount * 4 - 1
            Dim result() As Byte = New Byte(channelCount) {}

            Dim i As Int32 = 0
            ' The header order is audio-video total, then audio total, then video total.
            result(i) = Me.avChannelTotal
            i += 1
            result(i) = Me.audioChannelTotal
            i += 1
            result(i) = Me.videoChannelTotal
            i += 1

            ' Appends each map's 4 bytes at offset i. The buffer was sized only for maps of the
            ' three counted types.
            For Each cm In Me.videoChannelMapList
                Dim channelbytes() As Byte = cm.ToBytes
                Array.Copy(channelbytes, 0, result, i, channelbytes.Length)
                i += channelbytes.Length
            Next

            Return result
        End Function

    End Class
    ''' <summary>
    ''' 视频通道映射
    ''' </summary>
    Public Class ClassGBAVChannelMap
        Public Property physicalChannelID As Byte
        Public Property logicChannelID As EnumGBAVLogicalChannelID
        Public Property channelType As EnumGBVideoChannelType
        Public Property isConnectPTZ As EnumGBIsConnect

        Public Function ToBytes() As Byte()
            ' Four bytes in this order: physical ID, logical ID, channel type, PTZ flag. Each enum
            ' is narrowed to a single byte.
            Dim result() As Byte = New Byte(3) {}
            Dim i As Int32 = 0
            result(i) = Me.physicalChannelID
            i += 1
            result(i) = Me.logicChannelID
            i += 1
            result(i) = Me.channelType
            i += 1
            result(i) = Me.isConnectPTZ
            i += 1

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Holds OSD label switches as bit flags, encoded to and from a 16-bit value in the same way
    ''' ClassGBVideoAlert uses 32 bits.
    ''' </summary>
    Public Class ClassGBVideoOSDLabelSet
        '日期和时间
        Public Property 日期和时间 As EnumGBIsBitAlert
        '车牌号码
        Public Property 车牌号码 As EnumGBIsBitAlert
        '逻辑通道号
        Public Property 逻辑通道号 As EnumGBIsBitAlert
        '经纬度
        Public Property 经纬度 As EnumGBIsBitAlert
        '行驶记录速度
        Public Property 行驶记录速度 As EnumGBIsBitAlert
        '卫星定位速度
        Public Property 卫星定位速度 As EnumGBIsBitAlert
        '连续驾驶时间
        Public Property 连续驾驶时间 As EnumGBIsBitAlert

        ''' <summary>
        ''' Takes bit indices from the EnumGBVideoOSDCascadeLabelSet member named like each
        ''' property, and sums 2^bit times state. A property with no such member makes Enum.Parse
        ''' throw.
        ''' </summary>
        Public Function ToShort() As Int16
            Dim result As Int16 = 0
            For Each p As Reflection.PropertyInfo In Me.GetType.GetProperties
                If p.PropertyType Is GetType(EnumGBIsBitAlert) Then
                    '通过同名GBVideoOSDCascadeLabelSet枚举值确定位，Bool转整型 再 左移位
                    Dim bit As Byte = CType([Enum].Parse(GetType(EnumGBVideoOSDCascadeLabelSet), p.Name), Byte)
                    Dim state As EnumGBIsBitAlert = CType(p.GetValue(Me, Nothing), Byte)
                    ' The Double power is converted back to Int16 on assignment, so the total must
                    ' stay within the Int16 range.
                    result += 2 ^ bit * state        '左移
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Inverse of ToShort: each flag property receives the single bit found at its index.
        ''' </summary>
        Public Sub FromShort(ByVal result As Int16)

            For Each p As Reflection.PropertyInfo In Me.GetType.GetProperties
                If p.PropertyType Is GetType(EnumGBIsBitAlert) Then
                    Dim bit As Byte = CType([Enum].Parse(GetType(EnumGBVideoOSDCascadeLabelSet), p.Name), Byte)
                    ' The net result is the bit at the given index. For example, result = 6 and
                    ' bit = 1 give 6 >> 1 = 3, then 3 And &HF = 3, then 3 And 1 = 1.
                    Dim state As Byte = (result >> bit And &HF) And &H1
                    p.SetValue(Me, CType(state, EnumGBIsBitAlert), Nothing)
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Encodes one set of real-time and storage stream parameters, plus OSD flags and a sound
    ''' output byte.
    ''' </summary>
    Public Class ClassGBVideoParameterSet
        Public Property realStreamEncodeMode As EnumGBVideoRealStreamEncodeMode
        Public Property realStreamResolution As EnumGBVideoRealStreamResolution
        Public Property realStreamMainFrameInterval As Int16
        Public Property realStreamDstFrameRate As Byte
        Public Property realStreamDstEnCodeRate As Int32

        Public Property storeStreamEncodeMode As EnumGBVideoRealStreamEncodeMode
        Public Property storeStreamResolution As EnumGBVideoRealStreamResolution
        Public Property storeStreamMainFrameInterval As Int16
        Public Property storeStreamDstFrameRate As Byte
        Public Property storeStreamDstEncodeRate As Int32

        Public Property osdLabelCascadeSet As New ClassGBVideoOSDLabelSet
        Public Property isEnableSoundOutput As EnumGBIsBitAlert

        Public Function ToBytes() As Byte()
            ' The buffer holds 21 bytes: two 9-byte stream blocks (mode, resolution, 2-byte frame
            ' interval, frame rate, 4-byte encode rate), 2 OSD bytes and 1 sound byte. This
            ' assumes the short and Int32 helpers return 2 and 4 bytes.
            Dim result() As Byte = New Byte(20) {}
            Dim i As Int32 = 0
            Dim sourcebytes() As Byte
            result(i) = Me.realStreamEncodeMode
            i += 1
            result(i) = Me.realStreamResolution
            i += 1
            ' i advances by the helper's actual output length, so each following field lands
            ' directly after it.
            sourcebytes = NetLibrary.ModulePacket.ConvertShortToArray(Me.realStreamMainFrameInterval)
            Array.Copy(sourcebytes, 0, result, i, sourcebytes.Length)
            i += sourcebytes.Length

            result(i) = Me.realStreamDstFrameRate
            i += 1
            sourcebytes = CommonDll.ModulePublic.ConvertInt32ToArray(Me.realStreamDstEnCodeRate)
            Array.Copy(sourcebytes, 0, result, i, sourcebytes.Length)
            i += sourcebytes.Length

            result(i) = Me.storeStreamEncodeMode
            i += 1
            result(i) = Me.storeStreamResolution
            i += 1
            sourcebytes = NetLibrary.ModulePacket.ConvertShortToArray(Me.storeStreamMainFrameInterval)
            Array.Copy(sourcebytes, 0, result, i, sourcebytes.Length)
            i += sourcebytes.Length

            result(i) = Me.storeStreamDstFrameRate
            i += 1
            sourcebytes = CommonDll.ModulePublic.ConvertInt32ToArray(Me.storeStreamDstEncodeRate)
            Array.Copy(sourcebytes, 0, result, i, sourcebytes.Length)
            i += sourcebytes.Length

            ' Packs the OSD flags with ToShort and converts them to UInt16 before writing.
            sourcebytes = NetLibrary.ModulePacket.ConvertShortToArray(CType(Me.osdLabelCascadeSet.ToShort, UInt16))
            Array.Copy(sourcebytes, 0, result, i, sourcebytes.Length)
            i += sourcebytes.Length

            ' Last byte, at index 20. i is not advanced because nothing follows.
            result(i) = Me.isEnableSoundOutput

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Writes a one-byte channel count followed by each detail's bytes, in list order.
    ''' </summary>
    Public Class ClassGBVideoParameterSetSingle
        Public ReadOnly Property channelCount As Byte
            Get
                ' The list count is narrowed to Byte, so more than 255 details do not fit.
                Return Me.parameterSetList.Count
            End Get
        End Property
        Public ReadOnly Property parameterSetList As New List(Of ClassGBVideoParameterSetSingleDetail)

        Public Sub Add(ByVal sd As ClassGBVideoParameterSetSingleDetail)
            Me.parameterSetList.Add(sd)
        End Sub
        Public Sub Clear()
            Me.parameterSetList.Clear()
        End Sub

        Public Function ToBytes() As Byte()
            ' The size is 1 plus 21 bytes per detail, matching the fixed 21-byte output of the
            ' detail's ToBytes. Two details give 43 bytes.
            Dim result() As Byte = New Byte(1 + Me.channelCount * 21 - 1) {}
            Dim i As Int32 = 0
            result(i) = Me.channelCount
            i += 1

            For Each c As ClassGBVideoParameterSetSingleDetail In Me.parameterSetList
                Dim sourceBytes() As Byte = c.ToBytes
                Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
                i += sourceBytes.Length
            Next

            Return result
        End Function
    End Class

    ''' <summary>
    ''' Uses the same stream layout as ClassGBVideoParameterSet, but prefixed with the logical
    ''' channel ID and without the sound byte, so it also comes to 21 bytes.
    ''' </summary>
    Public Class ClassGBVideoParameterSetSingleDetail
        Public Property logicalChannelID As EnumGBAVLogicalChannelID
        Public Property realStreamEncodeMode As EnumGBVideoRealStreamEncodeMode
        Public Property realStreamResolution As EnumGBVideoRealStreamResolution
        Public Property realStreamMainFrameInterval As Int16
        Public Property realStreamDstFrameRate As Byte
        Public Property realStreamDstEnCodeRate As Int32

        Public Property storeStreamEncodeMode As EnumGBVideoRealStreamEncodeMode
        Public Property storeStreamResolution As EnumGBVideoRealStreamResolution
        Public Property storeStreamMainFrameInterval As Int16
        Public Property storeStreamDstFrameRate As Byte
        Public Property storeStreamDstEncodeRate As Int32

        Public Property osdLabelCascadeSet As New ClassGBVideoOSDLabelSet

        Public Function ToBytes() As Byte()
            ' 1 channel byte + 9 real-time bytes + 9 storage bytes + 2 OSD bytes = 21, indices 0
            ' to 20. This relies on the same 2-byte and 4-byte helper lengths.
            Dim result() As Byte = New Byte(20) {}
            Dim i As Int32 = 0
            Dim sourceBytes() As Byte
            result(i) = Me.logicalChannelID
            i += 1
            result(i) = Me.realStreamEncodeMode
            i += 1
            result(i) = Me.realStreamResolution
            i += 1
            sourceBytes = NetLibrary.ModulePacket.ConvertShortToArray(Me.realStreamMainFrameInterval)
            Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
            i += sourceBytes.Length

            result(i) = Me.realStreamDstFrameRate
            i += 1
            sourceBytes = CommonDll.ModulePublic.ConvertInt32ToArray(Me.realStreamDstEnCodeRate)
            Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
            i += sourceBytes.Length

            result(i) = Me.storeStreamEncodeMode
            i += 1
            result(i) = Me.storeStreamResolution
            i += 1
            sourceBytes = NetLibrary.ModulePacket.ConvertShortToArray(Me.storeStreamMainFrameInterval)
            Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
            i += sourceBytes.Length

            result(i) = Me.storeStreamDstFrameRate
            i += 1
            sourceBytes = CommonDll.ModulePublic.ConvertInt32ToArray(Me.storeStreamDstEncodeRate)
            Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
            i += sourceBytes.Length

            sourceBytes = NetLibrary.ModulePacket.ConvertShortToArray(CType(Me.osdLabelCascadeSet.ToShort, UInt16))
            Array.Copy(sourceBytes, 0, result, i, sourceBytes.Length)
            i += sourceBytes.Length

            ' By this point i has reached 21, so the buffer is completely filled.
            Return result
        End Function
    End Class

End Namespace
