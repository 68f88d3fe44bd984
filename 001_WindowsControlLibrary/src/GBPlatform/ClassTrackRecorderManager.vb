' Builds recorder commands, sends them to terminals, and splits returned recorder frames. Each
' command has two overloads. One sends through a ClassTerminalManager by terminal id. The other
' sends through the shared smt sender to the SIM card and TCP connection in a ClassGBMsgContent
' and asks for an acknowledgement. Gather commands send only the command byte. Parameter commands
' wrap a payload with EscapeRecorderData: header AA 75, command, length, one zero byte, data and
' an XOR check, with the command byte put in front. UnEscapeRecorderData finds 55 7A frames,
' checks them, raises one event per frame and recurses on the remaining bytes.
Imports CommonDll
Imports NetLibrary
Imports ClassLibraryGB

Namespace GBPlatform
Public Class ClassTrackRecorderManager

#Region "下载数据 通过命令 上报数据通过事件"
    ''' <summary>
    ''' Used by every overload that takes a ClassGBMsgContent. The terminal-id overloads use the
    ''' passed ClassTerminalManager instead.
    ''' </summary>
    Private smt As New ClassSendMsgToTerminal

#Region "设置执行命令"
    ''' <summary>
    ''' 下载其他数据（下行）
    ''' </summary>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalid As String,
                                          ByVal tm As ClassTerminalManager,
                                          ByVal crcList As ClassCrcSendByte,
                                           ByVal cmd As EnumGBTrackRecordControlCmd)

        ' The gather request is just the command byte, with no frame and no check byte.
        Try
            '设置数据
            Dim array(0) As Byte
            array(0) = cmd
            '下载数据
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录数据采集命令, terminalid, array, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub
    ''' <summary>
    ''' Same one-byte request as the overload above, but sent through smt to mc's SIM card and TCP
    ''' connection, with an acknowledgement required.
    ''' </summary>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent,
                                          ByVal crcList As ClassCrcSendByte,
                                           ByVal cmd As EnumGBTrackRecordControlCmd)

        Try
            '设置数据
            Dim array(0) As Byte
            array(0) = cmd

            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录数据采集命令, mc.SimCard, array, mc.TITCP, crcList, EnumGBIsNeedAck.需要应答)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub

    ''' <summary>
    ''' The loop ends only when the record parser moves index to or past the end of data, or throws.
    ''' On an exception, the records collected so far are returned.
    ''' </summary>
    Public Function CmdGetTrackRecorderSpeedBlock(data() As Byte) As List(Of ClassTrackRecorderSpeedBlock)
        Dim mList As New List(Of ClassTrackRecorderSpeedBlock)

        Try
            Dim index As Integer = 0

            Do While index < data.Length

                Dim obj As New ClassTrackRecorderSpeedBlock
                If obj.FromBytes(data, index) <> 0 Then
                    mList.Add(obj)
                End If
            Loop

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderSpeedBlock")
        End Try

        Return mList
    End Function
    ''' <summary>
    ''' Same loop as the speed blocks. Termination depends on FromBytes moving index forward, and a
    ''' failure returns the records parsed so far.
    ''' </summary>
    Public Function CmdGetTrackRecorderSingleDriverOverTime(data() As Byte) As List(Of ClassTrackRecorderSingleDriverOverTime)
        Dim mList As New List(Of ClassTrackRecorderSingleDriverOverTime)

        Try
            Dim index As Integer = 0

            Do While index < data.Length

                Dim obj As New ClassTrackRecorderSingleDriverOverTime
                If obj.FromBytes(data, index) Then
                    mList.Add(obj)
                End If
            Loop

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderSingleDriverOverTime")
        End Try

        Return mList
    End Function
    ''' <summary>
    ''' 返回行车记录仪实时在线里程
    ''' </summary>
    Public Function CmdGetTrackRecorderMileData(data() As Byte) As List(Of ClassTrackRecorderMileDataBloack)
        ' Each record takes 8 bytes. A 17-byte buffer gives two records, and reading the third
        ' throws at byte 17, so two records come back.
        Dim mList As New List(Of ClassTrackRecorderMileDataBloack)
        Try
            Dim i As Integer = 0
            Do While i < data.Length
                Dim obj As New ClassTrackRecorderMileDataBloack
                If obj.FromBytes(data, i) Then
                    mList.Add(obj)

                End If
            Loop
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderMileData")
        End Try
        Return mList
    End Function

    ''' <summary>
    ''' 构造车辆特征系数数据块
    ''' </summary>
    Private Function CmdBatchVehicleSpecification(ByVal spc As Integer) As Byte()
        ' Writes the low 24 bits big-endian, and any higher bits are dropped. For example, 3600 =
        ' &H000E10 gives 00 0E 10.
        Dim data(2) As Byte

        Try
            Dim Index As Integer = 0
            data(Index) = CByte((spc >> 16) And &HFF)
            Index += 1

            data(Index) = CByte((spc >> 8) And &HFF)
            Index += 1

            data(Index) = CByte(spc And &HFF)
            Index += 1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdBatchVehicleSpecification")
        End Try

        Return data
    End Function

    ''' <summary>
    ''' 解析车辆特征系数
    ''' </summary>
    Public Function CmdGetTrackRecorderVehicleSpecification(data() As Byte) As Integer
        ' Reverses CmdBatchVehicleSpecification: 00 0E 10 gives 3600. If fewer than 3 bytes are
        ' given, the exception is logged and the value built so far is returned.
        Dim spc As Integer = 0

        Try
            Dim Index As Integer = 0
            spc += data(Index)
            Index += 1

            spc <<= 8
            spc += data(Index)
            Index += 1

            spc <<= 8
            spc += data(Index)
            Index += 1
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderVehicleSpecification")
        End Try

        Return spc
    End Function

    ''' <summary>
    ''' 构造记录仪时钟数据块
    ''' </summary>
    Private Function CmdBatchClockData() As Byte()
        ' The time is taken from the local clock when the payload is built, so it reflects the
        ' moment of sending.
        Dim data(5) As Byte

        Try
            Dim Index As Integer = 0
            ' Six bytes in order: year, month, day, hour, minute, second. The year is sent as its
            ' last two digits.
            Dim t As DateTime = Now
            data(Index) = CByte(t.Year Mod 100)
            Index += 1

            data(Index) = CByte(t.Month)
            Index += 1

            data(Index) = CByte(t.Day)
            Index += 1

            data(Index) = CByte(t.Hour)
            Index += 1

            data(Index) = CByte(t.Minute)
            Index += 1

            data(Index) = CByte(t.Second)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdBatchClockData")
        End Try

        Return data
    End Function

    ''' <summary>
    ''' 构造完整下发数据包，且设置记录仪时钟
    ''' </summary>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String,
                                          ByVal tm As ClassTerminalManager,
                                          ByVal crcList As ClassCrcSendByte)

        ' The clock payload is built for each call, and no caller time is passed in.
        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置记录仪时钟
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, CmdBatchClockData())
            '下载数据
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录参数下传命令, terminalId, datagram, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置记录仪时钟")
        End Try
    End Sub

    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent,
                                          ByVal crcList As ClassCrcSendByte)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置记录仪时钟
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, CmdBatchClockData())
            '下载数据
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录参数下传命令, mc.SimCard, datagram, mc.TITCP, crcList, EnumGBIsNeedAck.需要应答)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置记录仪时钟")
        End Try
    End Sub

    ''' <summary>
    ''' 构造完整下发数据包，且设置车辆特征系数
    ''' </summary>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String,
                                          ByVal tm As ClassTerminalManager,
                                          ByVal crcList As ClassCrcSendByte,
                                          ByVal spc As Integer)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置车辆特征系数
            ' Only the low 24 bits of spc reach the recorder.
            Dim data() As Byte = CmdBatchVehicleSpecification(spc)
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录参数下传命令, terminalId, datagram, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置车辆特征系数")
        End Try
    End Sub

    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent,
                                          ByVal crcList As ClassCrcSendByte,
                                          ByVal spc As Integer)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置车辆特征系数
            Dim data() As Byte = CmdBatchVehicleSpecification(spc)
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录参数下传命令, mc.SimCard, datagram, mc.TITCP, crcList, EnumGBIsNeedAck.需要应答)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置车辆特征系数")
        End Try
    End Sub

    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String,
                                       ByVal tm As ClassTerminalManager,
                                       ByVal crcList As ClassCrcSendByte,
                                       ByVal vin As String, ByVal vno As String, ByVal vtype As String)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置记录仪中车辆VIN号车牌号分类
            '构造数据块
            Dim obj As New ClassTrackRecorderVINVnoVtype
            ' ToBytes places these three strings at offsets 0, 17 and 29 of a 41-byte block.
            obj.Vin = vin
            obj.Vno = vno
            obj.VNoType = vtype
            Dim data() As Byte = obj.ToBytes
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录参数下传命令, terminalId, datagram, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置记录仪中车辆VIN号车牌号分类")
        End Try
    End Sub
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent,
                                          ByVal crcList As ClassCrcSendByte,
                                          ByVal vin As String, ByVal vno As String, ByVal vtype As String)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置记录仪中车辆VIN号车牌号分类
            '构造数据块
            Dim obj As New ClassTrackRecorderVINVnoVtype
            obj.Vin = vin
            obj.Vno = vno
            obj.VNoType = vtype
            Dim data() As Byte = obj.ToBytes
            '创建命令包
            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录参数下传命令, mc.SimCard, datagram, mc.TITCP, crcList, EnumGBIsNeedAck.需要应答)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "设置记录仪中车辆VIN号车牌号分类")
        End Try
    End Sub

    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String,
                                          ByVal tm As ClassTerminalManager,
                                          ByVal crcList As ClassCrcSendByte,
                                           ByVal driverCode As String, ByVal driverID As String)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置驾驶员代码驾驶证号码
            ' The driver block is serialized by ClassTrackRecorderDriverCodeDataBlock.ToBytes and
            ' framed the same way as the other parameters.
            Dim driver As New ClassTrackRecorderDriverCodeDataBlock
            driver.DriverCode = driverCode
            driver.DriverID = driverID
            Dim data() As Byte = driver.ToBytes

            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录参数下传命令, terminalId, datagram, crcList)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent,
                                          ByVal crcList As ClassCrcSendByte,
                                           ByVal driverCode As String, ByVal driverID As String)

        Try
            '设置数据
            Dim cmd As EnumGBTrackRecordControlCmd = EnumGBTrackRecordControlCmd.设置驾驶员代码驾驶证号码
            Dim driver As New ClassTrackRecorderDriverCodeDataBlock
            driver.DriverCode = driverCode
            driver.DriverID = driverID
            Dim data() As Byte = driver.ToBytes

            Dim datagram As Byte() = EscapeRecorderData(cmd, data)
            '下载数据
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录参数下传命令, mc.SimCard, datagram, mc.TITCP, crcList, EnumGBIsNeedAck.需要应答)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub




#End Region
    ''' <summary>
    ''' 回复数据包，再打包
    ''' </summary>
    Private Function EscapeRecorderData(ByVal cmd As EnumGBTrackRecordControlCmd,
                                        ByVal data() As Byte) As Byte()
        ' The upper bound 6 + length gives 7 + length bytes: AA 75, cmd, 2 length bytes, a zero
        ' byte at offset 5, the data from offset 6, and the check byte last. The receive side
        ' expects the same size.
        Dim Datagram(5 + 1 + data.Length) As Byte


        Try
            Dim Index As Integer = 0
            Datagram(Index) = &HAA
            Index += 1

            Datagram(Index) = &H75
            Index += 1

            Datagram(Index) = cmd
            Index += 1

            ' The length goes into bytes 3 and 4 in the order produced by ConvertShortToArray.
            Dim tempData() As Byte = ConvertShortToArray(data.Length)
            Datagram(Index) = tempData(0)
            Index += 1
            Datagram(Index) = tempData(1)
            ' Skips offset 5, which stays zero, so the data starts at offset 6 as the receive side
            ' expects.
            Index += 2

            If data.Length > 0 Then
                Array.Copy(data, 0, Datagram, Index, data.Length)
                Index += data.Length
            End If

            ' XOR of every byte except the last, including both header bytes and the zero byte.
            ' With command 00 and empty data the check is AA xor 75 = DF.
            Dim checkbit As Byte = 0
            For i As Integer = 0 To Datagram.Length - 1 - 1
                checkbit = checkbit Xor Datagram(i)
            Next i

            Datagram(Index) = checkbit

            ' Reuses tempData as the output: the command byte and then the whole frame. A 3-byte
            ' payload makes a 10-byte frame, so 11 bytes are returned. If an exception occurs, the
            ' frame without the leading command byte is returned.
            Array.Resize(tempData, Datagram.Length + 1)
            tempData(0) = cmd
            Array.Copy(Datagram, 0, tempData, 1, Datagram.Length)

            Return tempData
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EscapeRecorder")
        End Try

        Return Datagram
    End Function

    ''' <summary>
    ''' Returns the index of the first 55 7A pair, or -1. An array shorter than 2 bytes never enters
    ''' the loop.
    ''' </summary>
    Private Function FindPackHead(ByVal data() As Byte) As Integer
        Dim i As Integer = 0
        Try
            While i < data.Length - 1
                ' Both indexes stay in range because i is below data.Length - 1, so evaluating
                ' both sides of And does no harm.
                If data(i) = &H55 And data(i + 1) = &H7A Then
                    Return i
                End If
                i += 1
            End While
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindPackHead")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Parses one frame and recurses on the bytes after it, so every frame in the buffer is
    ''' visited. Bytes before a header are skipped, and parsing stops when no header remains or an
    ''' exception is logged.
    ''' </summary>
    Public Sub UnEscapeRecorderData(ByVal data() As Byte)
        Try
            Dim Index As Integer
            Index = FindPackHead(data)
            If Index = -1 Then
                Return
            End If

            Dim tempindex As Integer = Index

            ' The command is the third byte of the frame, right after 55 7A.
            Dim cmd As EnumGBTrackRecordControlCmd = data(Index + 2)
            Select Case cmd
                Case EnumGBTrackRecordControlCmd.设置记录仪时钟,
                     EnumGBTrackRecordControlCmd.校验记录仪实时时钟
                    ' For these two commands the parser raises no event and moves on 5 bytes past
                    ' the header.
                    tempindex += 5
                Case Else
                    ' The length sits at offsets 3 and 4 of the frame, so the frame is 7 + length
                    ' bytes. A length of 3 gives a 10-byte frame, whose first 9 bytes are XORed.
                    Dim length As UInt16 = GetWordFromByte(data, tempindex + 3)
                    Dim tempdata(6 + length + 1 - 1) As Byte
                    Array.Copy(data, Index, tempdata, 0, tempdata.Length)

                    Dim i As Integer = 0
                    Dim checkbit As Byte = 0
                    While i < tempdata.Length - 1
                        checkbit = checkbit Xor tempdata(i)
                        i += 1
                    End While
                    If tempdata(tempdata.Length - 1) = checkbit Then
                        ' Handlers run synchronously here, receiving the whole buffer as sender
                        ' and the single frame as packet.
                        RaiseEvent recEntirePacket(data, tempdata, cmd)
                    Else
                        RaiseEvent recErrorPacket(data, tempdata, cmd)
                    End If

                    ' Moves past the whole frame, so the recursive call starts right after its
                    ' check byte.
                    tempindex += tempdata.Length
            End Select

            ' When the frame ends exactly at the end of data, the remainder is empty, and the next
            ' call finds no header and returns.
            Dim tempd(data.Length - tempindex - 1) As Byte
            Array.Copy(data, tempindex, tempd, 0, tempd.Length)

            UnEscapeRecorderData(tempd)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "UnEscapeRecorderData")
        End Try

    End Sub
    ''' <summary>
    ''' Raised once for each frame whose XOR check matches. recErrorPacket gets the frames that fail
    ''' the check.
    ''' </summary>
    Public Event recEntirePacket(ByVal sender As Object, ByVal packet() As Byte, ByVal cmd As EnumGBTrackRecordControlCmd)

    Public Event recErrorPacket(ByVal sender As Object, ByVal packet() As Byte, ByVal cmd As EnumGBTrackRecordControlCmd)
#End Region

End Class
End Namespace
