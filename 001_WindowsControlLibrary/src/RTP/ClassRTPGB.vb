' Models one audio/video stream packet. FromBytes fills the properties from a received buffer, and
' ToBytes writes them back out. Both use a fixed 16-byte head, then optional timestamp and
' frame-interval fields chosen by dataType, then a 2-byte length and the body. IsVideo, IsAudio
' and IsMultiSlice classify a parsed packet from dataType and splitFlag. FromBytes moves the
' caller's startIndex only on success, so packets can be read one after another from one buffer.
Imports WindowsControlLibrary.GBPlatform
Imports CommonDll
Imports NetLibrary

Namespace RTP


Public Class ClassRTPGB

    Public Function IsVideo() As Boolean
        If (dataType = EnumGBVideoDataType.视频B帧 Or dataType = EnumGBVideoDataType.视频I帧 Or dataType = EnumGBVideoDataType.视频P帧) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsAudio() As Boolean
        Return dataType = EnumGBVideoDataType.音频帧
    End Function

    ''' <summary>
    ''' Any split flag other than the atomic one counts as part of a split sequence, so first,
    ''' middle and last pieces all return True.
    ''' </summary>
    Public Function IsMultiSlice() As Boolean
        If splitFlag = EnumGBVideoSplitFlag.原子包不可被拆分 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Property dataBody As Byte() = {}

    ''' <summary>
    ''' This is derived from dataBody on every read, so it cannot drift from the body that ToBytes
    ''' writes.
    ''' </summary>
    Public ReadOnly Property dataLen As UInt16
        Get
            Return dataBody.Length
        End Get
    End Property


    Public Property lastFrameInterval As UInt16
    Public Property lastIFrameInterval As UInt16
    Public Property TimeStamp As UInt64

    Public Property splitFlag As EnumGBVideoSplitFlag
    Public Property dataType As EnumGBVideoDataType
    Public Property logicalChannelID As EnumGBAVLogicalChannelID

    Public Property simCard As String = ""
    Public Property packetSeq As UInt16
    Public Property ptFlag As Byte
    Public Property mFlag As Byte
    ''' <summary>
    ''' If these are never set, ToBytes writes cc 1 and v 2.
    ''' </summary>
    Public Property ccFlag As Byte = 1
    Public Property xFlag As Byte = 0
    Public Property pFlag As Byte = 0
    Public Property vFlag As Byte = 2



    ''' <summary>
    ''' ToBytes always writes these four bytes first, while FromBytes skips them without comparing
    ''' them.
    ''' </summary>
    Public frameHeadFlagArr() As Byte = {&H30, &H31, &H63, &H64}

    ''' <summary>
    ''' startIndex is ByRef. On 正常 it points just past the body; on any other result it is left
    ''' unchanged, so a caller that gets 长度不够 can wait for more bytes and retry from the same place.
    ''' </summary>
    Public Function FromBytes(recBytes As Byte(), ByRef startIndex As Int32) As EnumProtocolAnalysResult
        Try

            Dim recBytesSize As Integer = recBytes.Length

            ' 16 bytes is the fixed head: 4 frame head, 2 flag bytes, 2 sequence, 6 SIM, 1 channel
            ' and 1 type/split byte. The later variable fields are checked one by one.
            If recBytesSize < (16 + startIndex) Then
                Return EnumProtocolAnalysResult.长度不够
            End If

            Dim index As Integer = startIndex
            index += 4 '忽略帧头4个字节
            Dim flagByte As Byte = recBytes(index)

            Dim bitStartPos As Integer = 0
            ' In VB a shift binds tighter than And, so each field is (byte >> pos) And mask. For
            ' example, 0x81 gives cc 1, x 0, p 0 and v 2.
            ccFlag = flagByte >> (bitStartPos Mod 8) And &HF
            bitStartPos += 4
            xFlag = flagByte >> (bitStartPos Mod 8) And &H1
            bitStartPos += 1
            pFlag = flagByte >> (bitStartPos Mod 8) And &H1
            bitStartPos += 1
            vFlag = flagByte >> (bitStartPos Mod 8) And &H3
            bitStartPos += 2

            bitStartPos = 0
            index += 1
            flagByte = recBytes(index)
            ' For example, 0xE2 gives pt 98 from the low 7 bits and m 1 from bit 7.
            ptFlag = flagByte >> (bitStartPos Mod 8) And &H7F
            bitStartPos += 7
            mFlag = flagByte >> (bitStartPos Mod 8) And &H1
            bitStartPos += 1


            bitStartPos = 0
            index += 1
            Me.packetSeq = ModulePacket.GetShortFromByteArray(recBytes, index)
            index += 2
            Me.simCard = ModuleBCD.GetBCDStr(recBytes, 6, index)
            index += 6
            Me.logicalChannelID = recBytes(index)
            index += 1

            flagByte = recBytes(index)
            bitStartPos = 0
            ' Split sits in the low nibble and data type in the high nibble, the same packing that
            ' ToBytes uses.
            Me.splitFlag = (flagByte >> (bitStartPos Mod 8)) And &HF
            bitStartPos += 4
            Me.dataType = (flagByte >> (bitStartPos Mod 8)) And &HF
            bitStartPos = 0
            index += 1
            ' Pass-through data has no timestamp. Audio has a timestamp but no intervals, and
            ' every other type carries both. For example, a video packet with a 100-byte body
            ' spans 16+8+4+2+100 = 130 bytes.
            If Me.dataType <> EnumGBVideoDataType.透传数据 Then
                If recBytesSize < (index + 8) Then
                    Return EnumProtocolAnalysResult.长度不够
                End If
                Me.TimeStamp = ModulePacket.GetULongFromByteB(recBytes, index)
                index += 8

                If dataType <> EnumGBVideoDataType.音频帧 Then
                    If recBytesSize < (index + 4) Then
                        Return EnumProtocolAnalysResult.长度不够
                    End If
                    Me.lastIFrameInterval = ModulePacket.GetShortFromByteArray(recBytes, index)
                    index += 2
                    Me.lastFrameInterval = ModulePacket.GetShortFromByteArray(recBytes, index)
                    index += 2
                End If
            End If

            If recBytesSize < (index + 2) Then
                Return EnumProtocolAnalysResult.长度不够
            End If
            ' This local holds the length read from the wire, not the dataLen property.
            Dim dataLen As Int16 = ModulePacket.GetShortFromByteArray(recBytes, index)
            index += 2
            ' A body over 980 bytes is rejected as malformed instead of waiting for more data.
            If dataLen > 980 Then
                Return EnumProtocolAnalysResult.长度错误
            End If
            ' The whole body must already be in the buffer; otherwise the caller retries later.
            If recBytesSize < (dataLen + index) Then
                Return EnumProtocolAnalysResult.长度不够
            End If

            Array.Resize(Me.dataBody, dataLen)
            Array.Copy(recBytes, index, dataBody, 0, dataLen)
            index += dataLen

            startIndex = index
            Return EnumProtocolAnalysResult.正常
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRTP_FromBytes" & BitConverter.ToString(recBytes))
        End Try
        Return EnumProtocolAnalysResult.解析错误
    End Function

    Public Function ToBytes() As Byte()
        Try

            ' Starts with the fixed 16-byte head; each optional part grows the array with
            ' Array.Resize before it is written.
            Dim result As Byte() = New Byte(15) {}
            Dim index As Integer = 0

            Array.Copy(Me.frameHeadFlagArr, 0, result, index, Me.frameHeadFlagArr.Length)
            index += Me.frameHeadFlagArr.Length
            Dim b As Byte = 0
            Dim bitStartPos As Integer = 0
            b += ccFlag << (bitStartPos Mod 8)
            bitStartPos += 4
            b += xFlag << (bitStartPos Mod 8)
            bitStartPos += 1
            b += pFlag << (bitStartPos Mod 8)
            bitStartPos += 1
            b += vFlag << (bitStartPos Mod 8)
            result(index) = b
            index += 1
            ' m goes in bit 7 above the 7-bit pt, so m 1 and pt 98 give 226.
            result(index) = (mFlag << 7) + ptFlag
            index += 1

            Dim temp As Byte() = ModulePacket.ConvertShortToArray(Me.packetSeq)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            ' The SIM number is encoded as 12 digits in the 6 BCD bytes that FromBytes reads.
            temp = ModuleBCD.GetBCDArray(Me.simCard, 12, "")
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            result(index) = logicalChannelID
            index += 1
            ' For example, dataType 3 and splitFlag 1 pack to 0x31.
            result(index) = (dataType << 4) + CInt(splitFlag)
            index += 1
            If dataType <> EnumGBVideoDataType.透传数据 Then
                Array.Resize(result, result.Length + 8)
                temp = ModulePacket.ConvertLongToArrayL(Me.TimeStamp)
                Array.Copy(temp, 0, result, index, temp.Length)
                index += temp.Length
            End If

            ' Interval fields are written only for the three video frame types.
            If dataType = EnumGBVideoDataType.视频B帧 Or dataType = EnumGBVideoDataType.视频I帧 Or dataType = EnumGBVideoDataType.视频P帧 Then

                Array.Resize(result, result.Length + 4)
                temp = ModulePacket.ConvertShortToArray(Me.lastIFrameInterval)
                Array.Copy(temp, 0, result, index, temp.Length)
                index += temp.Length

                temp = ModulePacket.ConvertShortToArray(Me.lastFrameInterval)
                Array.Copy(temp, 0, result, index, temp.Length)
                index += temp.Length
            End If


            ' The length prefix comes from dataBody.Length, so it always matches the body copied
            ' after it.
            Array.Resize(result, result.Length + 2 + Me.dataBody.Length)
            temp = ModulePacket.ConvertShortToArray(Me.dataBody.Length)
            Array.Copy(temp, 0, result, index, temp.Length)
            index += temp.Length
            Array.Copy(Me.dataBody, 0, result, index, Me.dataBody.Length)
            index += Me.dataBody.Length
            Return result

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassRTP_ToBytes")
        End Try
        ' On an exception the caller gets Nothing instead of a partial array.
        Return Nothing
    End Function

    ''' <summary>
    ''' All header fields and the body in hex, for log lines.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("v:{0},p:{1},x:{2},cc:{3},m:{4}," _
                             & "pt:{5},packetSeq:{6},simCard:{7},logicalChannelID:{8}," _
                             & "dataType:{9},split:{10},date:{11},lastIFrameInterval:{12},lastFrameInterval:{13},dataLen:{14},dataBody:{15}", vFlag, pFlag, xFlag, ccFlag, mFlag,
                             ptFlag, packetSeq, simCard, logicalChannelID,
                             dataType, splitFlag, TimeStamp, lastIFrameInterval, lastFrameInterval, dataLen, BitConverter.ToString(dataBody))


    End Function

End Class


End Namespace
