' Helpers for a GB platform message protocol, grouped in one module with no shared state. They
' decode terminal clock bytes into a DateTime and build the byte header for batch messages. They
' also compose a numeric region code and turn alarm bit flags into message text listing the
' affected channel or memory numbers.
Imports NetLibrary
Imports System.Text
Imports CommonDll
Module ModuleGB

#Region "9102"
    ''' <summary>
    ''' Copies length bytes from startPos and decodes them as raw byte values: year offset from
    ''' 2000, month, day, hour, minute, then an optional second. Five bytes give zero seconds. Fewer
    ''' than five bytes, or a startPos past the end of tmp, throw and fall to the MinValue return.
    ''' </summary>
    Public Function CmdGetTrackRecorderClock(ByVal tmp() As Byte, startPos As Integer, length As Integer) As DateTime
        Try
            Dim data(length - 1) As Byte
            Array.Copy(tmp, startPos, data, 0, data.Length)
            Dim sec As Byte
            If data.Length = 5 Then
                sec = 0
            Else
                sec = data(5)
            End If
            Return New DateTime(2000 + data(0), data(1), data(2), data(3), data(4), sec)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderClock")
        End Try

        ' Any failure, such as too few bytes or an invalid date, returns DateTime.MinValue.
        ' Callers can tell this from a real clock.
        Return DateTime.MinValue
    End Function
#End Region '9102

    ''' <summary>
    ''' Same decoding as the overload above, applied to the whole array, with DateTime.MinValue on
    ''' any failure.
    ''' </summary>
    Public Function CmdGetTrackRecorderClock(ByVal data As Byte()) As DateTime
        Try
            Dim sec As Byte
            If data.Length = 5 Then
                sec = 0
            Else
                sec = data(5)
            End If
            Return New DateTime(2000 + data(0), data(1), data(2), data(3), data(4), sec)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderClock")
        End Try

        Return DateTime.MinValue
    End Function


#Region "批量消息{总12字节}"

    ''' <summary>
    ''' Returns a 12-byte header, or 16 bytes when the split item is added. All multi-byte fields
    ''' are big-endian. Errors are logged and the partly filled array is still returned.
    ''' </summary>
    Public Function BatchMsgHeadCombin(ByVal msgId As GBPlatform.EnumGBMsgDefine, ByVal isPacketSplit As GBPlatform.EnumGBIsPacketSplit,
                                       ByVal isEncrypt As GBPlatform.EnumGBIsEncrypt, ByVal simCard As String,
                                       ByVal msgSerialNo As UShort, ByVal bodyLen As UShort,
                                       ByVal subMsgTotal As UShort, ByVal subMsgSerialNo As UShort) As Byte()
        Dim splitLen As Byte = 0
        ' Only values other than 正常包分包 reserve the 4-byte item with the total count and sub-serial
        ' number.
        If isPacketSplit <> GBPlatform.EnumGBIsPacketSplit.正常包分包 Then
            splitLen = 4
        End If
        Dim msgHeadArray(12 + splitLen - 1) As Byte
        Try
            Dim j = 0
            'msg id
            msgHeadArray(j) = (msgId >> 8) And &HFF
            j += 1
            msgHeadArray(j) = msgId And &HFF
            j += 1
            '属性
            Dim byteBodyLen As Int16 = (2 ^ 13) * isPacketSplit
            byteBodyLen += (2 ^ 9) * isEncrypt
            byteBodyLen += bodyLen
            msgHeadArray(j) = (byteBodyLen >> 8) And &HFF
            j += 1
            msgHeadArray(j) = byteBodyLen And &HFF
            j += 1
            '终端手机号
            Dim simCardBCDArray() = ModuleBCD.GetBCDArray(simCard, 12, "")
            ' After 2 id bytes, 2 attribute bytes and 2 serial bytes, the fixed 12 bytes leave
            ' room for exactly 6 BCD bytes here.
            Array.Copy(simCardBCDArray, 0, msgHeadArray, j, simCardBCDArray.Length)

            j += simCardBCDArray.Length
            '消息流水号
            msgHeadArray(j) = (msgSerialNo >> 8) And &HFF
            j += 1
            msgHeadArray(j) = msgSerialNo And &HFF
            j += 1
            '消息包装项
            If isPacketSplit <> GBPlatform.EnumGBIsPacketSplit.正常包分包 Then
                '消息总包数
                msgHeadArray(j) = (subMsgTotal >> 8) And &HFF
                j += 1
                msgHeadArray(j) = subMsgTotal And &HFF
                j += 1
                msgHeadArray(j) = (subMsgSerialNo >> 8) And &HFF
                j += 1
                msgHeadArray(j) = subMsgSerialNo And &HFF
                j += 1
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchMsgHeadCombin")
        End Try

        Return msgHeadArray
    End Function


    Public Function GetRegionCode(ByVal tr As GBPlatform.ClassGBTerminalRegister) As String
        ' SYID fills the digits above the last four. Example: SYID 44 and XYID 100 give "440100".
        Return (tr.SYID * 10000 + tr.XYID).ToString
    End Function

#End Region '批量指令

    ''' <summary>
    ''' Bit i set means channel i+1, listed with a trailing space each. Example: flag &amp;H5 lists
    ''' "1 3 ". A zero flag inserts an empty list. The two functions below follow the same pattern,
    ''' the last one over 16 bits for memory units.
    ''' </summary>
    Public Function GetVideoSignalLostAlert(ByVal flag As UInt32) As String
        Dim alerts As New System.Text.StringBuilder
        For i = 0 To 31
            Dim a As Byte = (flag >> i) And &H1
            If a = 1 Then
                alerts.AppendFormat("{0} ", i + 1)
            End If
        Next
        Return String.Format("第{0}通道产生视频信号丢失报警", alerts.ToString)
    End Function

    Public Function GetVideoSignalMaskAlert(ByVal flag As UInt32) As String
        Dim alerts As New System.Text.StringBuilder
        For i = 0 To 31
            Dim a As Byte = (flag >> i) And &H1
            If a = 1 Then
                alerts.AppendFormat("{0} ", i + 1)
            End If
        Next
        Return String.Format("第{0}通道产生视频信号遮挡报警", alerts.ToString)
    End Function

    Public Function GetVideoMemoryFaultAlert(ByVal flag As UInt16) As String
        Dim alerts As New System.Text.StringBuilder
        For i = 0 To 15
            Dim a As Byte = (flag >> i) And &H1
            If a = 1 Then
                alerts.AppendFormat("{0} ", i + 1)
            End If
        Next
        Return String.Format("第{0}号存储器故障报警", alerts.ToString)
    End Function
End Module
