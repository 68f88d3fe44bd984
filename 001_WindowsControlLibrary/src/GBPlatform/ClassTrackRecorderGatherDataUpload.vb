' Turns recorder byte arrays into objects: an upload header, mileage records, a stop time followed
' by speed and status pairs, and a block of vehicle VIN, plate number and plate color that can
' also be written back to bytes. Each parser walks a running index through the array field by
' field. Multi-byte numbers in the mileage record are read big-endian. The mileage parser takes
' its index ByRef so a caller can read records back to back. The other parsers catch exceptions,
' log them and return False.
Imports NetLibrary
Imports CommonDll

Namespace GBPlatform
Public Class ClassTrackRecorderGatherDataUpload
    Public Function FromBytes(data() As Byte) As Boolean
        Try
            Dim Index As Integer = 0

            ' The two-byte serial number sits at offset 0 and the one-byte command at offset 2, so
            ' the payload starts at offset 3.
            AckSerialNo = GetWordFromByte(data, Index)
            Index += 2

            Cmd = data(Index)
            Index += 1

            ' The upper bound data.Length - 4 gives data.Length - 3 bytes, which is everything
            ' after the 3-byte header. A 10-byte input gives a 7-byte DataBlock copied from offset
            ' 3.
            Dim tempData(data.Length - 2 - 1 - 1) As Byte
            Array.Copy(data, Index, tempData, 0, tempData.Length)
            DataBlock = tempData

            Return True
        Catch ex As Exception
            ' Any exception while reading, for example from a too-short input, is logged here, and
            ' the function then returns False.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderGatherUploadData")
        End Try

        Return False
    End Function
    ''' <summary>
    '''  应答流水号
    ''' </summary>
    Public Property AckSerialNo As UInt16


    ''' <summary>
    ''' 命令标识
    ''' </summary>
    Public Property Cmd As EnumGBTrackRecordControlCmd

    ''' <summary>
    ''' 数据内容体
    ''' </summary>
    Public Property DataBlock As Byte() = {}
End Class

    ''' <summary>
    ''' 行车记录仪在线里程数据块
    ''' </summary>
    Public Class ClassTrackRecorderMileDataBloack
    ''' <summary>
    ''' Reads one 8-byte record at i, 3 bytes of mileage and then 5 clock bytes, and leaves i on the
    ''' next record. There is no Try, so reading past the end throws to the caller.
    ''' </summary>
    Public Function FromBytes(data() As Byte, ByRef i As Integer) As Boolean
        Dim temp As Integer

        temp = data(i)
        i += 1

        ' Builds a 24-bit big-endian value in tenths. The bytes 00 04 D2 give 1234, which becomes
        ' Mile 123.4.
        temp <<= 8
        temp += data(i)
        i += 1

        temp <<= 8
        temp += data(i)
        i += 1

        Mile = temp / 10.0

        CurrentTime = CmdGetTrackRecorderClock(data, i, 5)
        i += 5

        Return True
    End Function

    ''' <summary>
    ''' 里程
    ''' </summary>
    Public Property Mile As Single

    ''' <summary>
    ''' 当前时间
    ''' </summary>
    Public Property CurrentTime As DateTime
End Class

    ''' <summary>
    ''' 行车记录仪上传的数据包包括速度、行驶记录，脉冲系数，状态量数据
    ''' </summary>
    Public Class ClassTrackRecorderIssueDataBlock
    ''' <summary>
    ''' The layout is 6 clock bytes and then speed and status byte pairs up to the end. If a pair is
    ''' cut off, the exception is logged and False is returned, but the pairs already added stay in
    ''' SpeedAndStatus.
    ''' </summary>
    Public Function FromBytes(data() As Byte) As Boolean
        Try
            Dim i As Integer = 0

            StopTime = CmdGetTrackRecorderClock(data, i, 6)
            i += 6
            While i < data.Length
                Dim obj As New ClassTrackRecorderIssueDataBlockBasic
                obj.Speed = data(i)
                i += 1

                ' Only bit 7 of the status byte is kept; see SetSatus.
                obj.SetSatus(data(i))
                i += 1

                SpeedAndStatus.Add(obj)
            End While

            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderIssueSpeedData")
        End Try

        Return False
    End Function
    ''' <summary>
    ''' 行车记录仪时钟，停车超过24小时
    ''' </summary>
    Public Property StopTime As DateTime

    ''' <summary>
    '''  速度时钟每秒行驶速度数据列表
    ''' </summary>
    Public Property SpeedAndStatus As New List(Of ClassTrackRecorderIssueDataBlockBasic)
End Class

    ''' <summary>
    '''  行车记录仪上传的速度和状态数据
    ''' </summary>
    Public Class ClassTrackRecorderIssueDataBlockBasic
    ''' <summary>
    '''   速度 0 ~ 255 单位：km/h
    ''' </summary>
    Public Property Speed As Byte

    ''' <summary>
    ''' 传感器状态量
    ''' </summary>
    Public Property Status As New ClassTrackRecorderIssueDataBlockProperty

    Public Sub SetSatus(ByVal b As Byte)
        ' Bit 7 becomes the brake signal: &H80 gives 1 and &H7F gives 0. The other seven bits are
        ' dropped.
        Status.ZhiDongXinHao = b >> 7

    End Sub
    Public Function GetStatus(ByVal status As ClassTrackRecorderIssueDataBlockProperty) As Byte

        ' Puts the brake value back into bit 7 and leaves the other bits zero, so 1 becomes &H80.
        Return status.ZhiDongXinHao << 7
    End Function
End Class

    Public Class ClassTrackRecorderIssueDataBlockProperty

    ''' <summary>
    '''  制动信号
    '''  0x01：制动
    ''' </summary>
    Public Property ZhiDongXinHao As EnumGBEnableState


End Class

    Public Class ClassTrackRecorderVINVnoVtype

    Public Function ToBytes() As Byte()
        ' The 41-byte buffer holds a 17-byte VIN at 0, a 12-byte plate slot at 17 (9 used and 3
        ' more) and a 12-byte color slot at 29 (8 used and 4 more). Bytes not written stay zero.
        ' FromBytes reads the same offsets.
        Dim data(17 + 9 + 3 + 8 + 4 - 1) As Byte

        Try
            Dim Index As Integer = 0
            Dim tempBytes As Byte() = ConvertStringToArray(Vin)
            Array.Copy(tempBytes, 0, data, Index, tempBytes.Length)
            Index += 17

            tempBytes = ConvertStringToArray(Vno)
            Array.Copy(tempBytes, 0, data, Index, tempBytes.Length)
            Index += 12

            tempBytes = ConvertStringToArray(VNoType)
            Array.Copy(tempBytes, 0, data, Index, tempBytes.Length)
            Index += 12

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdBatchVinVnoVtype")
        End Try

        Return data
    End Function

    Public Function FromBytes(data() As Byte) As Boolean
        Try
            Dim index As Integer = 0
            Dim tempData(17 - 1) As Byte

            Array.Copy(data, index, tempData, 0, tempData.Length)
            Vin = GetStringFromByteArray(tempData)
            index += tempData.Length

            ' Array.Resize keeps the old leading bytes, but the Copy that follows overwrites all
            ' of them.
            Array.Resize(tempData, 9)
            Array.Copy(data, index, tempData, 0, tempData.Length)
            Vno = GetStringFromByteArray(tempData)
            index += tempData.Length
            ' Skips the 3 bytes that follow the 9-byte plate, so the plate color is read from
            ' offset 29.
            index += 3

            Array.Resize(tempData, 8)
            Array.Copy(data, index, tempData, 0, tempData.Length)
            VNoType = GetStringFromByteArray(tempData)
            index += tempData.Length
            index += 4
            Return True
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderVINVnoVtype")
        End Try

        Return False
    End Function
    ''' <summary>
    '''  车辆识别码 17
    ''' </summary>
    Public Property Vin As String

    ''' <summary>
    ''' 车牌号 9
    ''' </summary>
    Public Property Vno As String

    ''' <summary>
    ''' 车牌颜色 8
    ''' </summary>
    Public Property VNoType As String

End Class
End Namespace
