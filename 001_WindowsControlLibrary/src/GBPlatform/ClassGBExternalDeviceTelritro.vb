' Handles frames from external devices attached to terminals. GetSplit cuts a received buffer into
' single frames and raises FoundSplit for each one. BatchRecData parses a frame with
' ClassExternalDevicePacket and dispatches on its command. A trip-start command stores a
' DeepCopyByReflect result of the terminal's ClassSendMsg in RunHash under the terminal ID, and a
' later trip-end command reads that entry back as the start position. BatchRecYingYunData decodes
' the trip data, acknowledges it through SendACKToDevice and then raises recTaxiRunningInfoUpload.
' SaveCurrentData and ReadCurrentData write RunHash to a file and load it back.
Imports CommonDll
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleString
Imports NetLibrary.ModuleCRC
Imports NetLibrary.ModuleBCD
Imports NetLibrary.ModuleDate
Namespace GBPlatform
Public Class ClassGBExternalDeviceTelritro
    ''' <summary>
    ''' Raised once for each frame GetSplit finds, with the terminal ID passed as the sender.
    ''' </summary>
    Public Event FoundSplit(ByVal o As Object, ByVal entirePacket() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
    ''' <summary>
    ''' Raised by SendACKToDevice, with the payload bytes as the sender and the finished frame as
    ''' sendData.
    ''' </summary>
    Public Event NeedSendToTerminal(ByVal o As Object, ByVal tid As String, ByVal itcp As NetLibrary.TITCP, ByVal sendData() As Byte)


    ''' <summary>
    ''' RunHash is written to and read from this file in the application base directory.
    ''' </summary>
    Private taxiRunHashFile As String = AppDomain.CurrentDomain.BaseDirectory + "\taxiRunHashFile.mem"
    ''' <summary>
    ''' Maps each terminal ID to the ClassSendMsg recorded at that terminal's last trip start.
    ''' </summary>
    Private RunHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    Public Sub GetSplit(ByVal recBytes() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP, ByVal oriRecBytes() As Byte)
        Try
            ' splitIndex points at the AA that closes the first frame, so the first piece is
            ' splitIndex + 1 bytes long.
            Dim splitIndex As Integer = FindSplit(recBytes)
            If splitIndex <> -1 Then
                Dim tempBytes(splitIndex) As Byte
                Array.Copy(recBytes, 0, tempBytes, 0, tempBytes.Length)
                RaiseEvent FoundSplit(tid, tempBytes, tid, sm, itcp)

                ' Example: two back-to-back 12-byte frames give a match at 10 and a splitIndex of
                ' 11. That yields a 12-byte first piece and a 12-byte remainder from index 12,
                ' which recurses, finds no further split and is raised whole.
                If recBytes.Length > tempBytes.Length Then
                    Array.Resize(tempBytes, recBytes.Length - tempBytes.Length)
                    Array.Copy(recBytes, splitIndex + 1, tempBytes, 0, tempBytes.Length)
                    GetSplit(tempBytes, tid, sm, itcp, oriRecBytes)
                End If
            Else
                ' With no split, the whole buffer is raised as one frame; this includes buffers
                ' shorter than four bytes.
                RaiseEvent FoundSplit(tid, recBytes, tid, sm, itcp)
            End If
        Catch ex As Exception
            ' oriRecBytes is used only here, so the log shows the full buffer alongside the piece
            ' that failed.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSplit_TELRITRO" & ex.StackTrace & BitConverter.ToString(recBytes) & " oriRecBytes:" & BitConverter.ToString(oriRecBytes))
        End Try
    End Sub
    Private Function FindSplit(ByVal b() As Byte) As Integer
        Try
            ' The last start position checked is Length - 4, so b(i + 3) stays in range.
            For i As Integer = 0 To b.Length - 3 - 1
                If b(i) = &H55 And b(i + 1) = &HAA And b(i + 2) = &H55 And b(i + 3) = &HAA Then
                    ' Returns the index of the first frame's closing AA, not the index of the next
                    ' header.
                    Return i + 1
                End If
            Next

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 收到出租车营运数据上传包(单次拼车和单次抢答)事件
    ''' </summary>
    ''' <param name="data">数据包内容</param>
    ''' <param name="tri">解出来的营运数据实体类</param>
    Public Event recTaxiRunningInfoUpload(ByVal o As Object, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo, ByVal edr As EnumGBExternalDeviceCmd)
    ''' <summary>
    ''' 收到终端上线指令
    ''' </summary>
    ''' <remarks></remarks>
    Public Event recTaxiLoadOn(ByVal o As Object, ByVal data() As Byte, ByVal tid As String)
    Public Sub SaveCurrentData()

        Try
            ClassMyLog.WriteEntry("正在保存出租车运行状态数据，共：" & RunHash.Count)
            ' FileMode.Create replaces any earlier file.
            SaveMemFileFromHashtable(Of Hashtable)(taxiRunHashFile, RunHash, "SaveCurrentData_taxiRunHashFile", IO.FileMode.Create)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveCurrentData")
        End Try


    End Sub
    Public Sub ReadCurrentData()
        Try
            ClassMyLog.WriteEntry("正在读取状态数据")
            Dim temp As Hashtable = ReadMemFile2Hashtable(Of Hashtable)(taxiRunHashFile)
            ' If the file yields Nothing, the existing table is kept.
            If Not temp Is Nothing Then
                RunHash = temp
            End If
            ClassMyLog.WriteEntry("状态数据读取完成")
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
        End Try
    End Sub

    ''' <summary>
    ''' 收到的营运数据，处理成营运数据类
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="tid"></param>
    ''' <param name="pingJia"></param>
    ''' <remarks></remarks>
    Private Sub BatchRecYingYunData(ByVal edp As ClassExternalDevicePacket, ByVal beginSm As ClassSendMsg, ByVal endSm As ClassSendMsg, ByVal tid As String, ByVal recBytes() As Byte, ByVal pingJia As NetLibrary.ModuleEnum.EnumPingJiaQi, ByVal deviceCmd As EnumGBExternalDeviceCmd, ByVal itcp As NetLibrary.TITCP)
        Try
            Dim i As Integer = 0
            ' The payload has a fixed layout of 66 bytes: a 6-byte vehicle number, a 16-byte
            ' yingYunZheng and a 19-byte zhiGeZheng in ASCII, a 5-byte BCD start time, a 2-byte
            ' end hour and minute, then BCD distances, fees and wait time, a 4-byte car number and
            ' a pay-mode byte. A shorter payload throws and is answered with the error ACK.
            Dim b(edp.data.Length - 1) As Byte
            Array.Copy(edp.data, i, b, 0, b.Length)

            i = 0
            With b
                i = 0
                Dim vehicleNo As String = System.Text.Encoding.ASCII.GetString(b, i, 6)
                i += 6

                Dim yingYunZheng As String = GetStringFromByteArrayAscii(b, 16, i)
                i += 16

                Dim zhiGeZheng As String = GetStringFromByteArrayAscii(b, 19, i)
                i += 19

                Dim beginDate As Date = GetDateFromBCDStrYYMMDDHHmm(b, i)
                i += 5

                ' Hex turns each BCD byte into its digits, so &H23 becomes hour 23. The end time
                ' takes the begin date's day, or the next day when it would fall before the begin time.
                Dim endDate As New Date(beginDate.Year, beginDate.Month, beginDate.Day, Hex(b(i)), Hex(b(i + 1)), 0)
                If endDate < beginDate Then endDate = endDate.AddDays(1)
                i += 2

                ' Each BCD amount is divided by 10, so a reading of 1234 becomes 123.4.
                Dim countDistance As Decimal = GetBCDStr(b, 3, i) / 10
                i += 3

                Dim loadOffDistance As Decimal = GetBCDStr(b, 2, i) / 10
                i += 2

                Dim extendFei As Decimal = GetBCDStr(b, 3, i) / 10
                i += 3

                ' The first byte is minutes and the second is seconds, so readings 2 and 30 give
                ' 150.
                Dim weiTimeSecond As Integer = GetBCDStr(b, 1, i) * 60 + GetBCDStr(b, 1, i + 1)
                i += 2

                Dim tradeFei As Decimal = GetBCDStr(b, 3, i) / 10
                i += 3

                Dim currentCarNumber As UInt32 = GetUInt32FromByteArray(b, i)
                i += 4

                Dim tradeType As EnumTaxiPayMode = b(i)
                i += 1

                Dim tri As New ClassTaxiRunningInfo
                With tri
                    .beginDate = beginDate
                    .countDistance = countDistance
                    .createDate = Now
                    .currentCarNumber = currentCarNumber
                    .dianZhaoID = 0
                    .endDate = endDate
                    .extendFei = extendFei
                    .loadOffDistance = loadOffDistance
                    .pingJia = pingJia
                    .pingJiaID = 0
                    ' Start and end coordinates are filled only for the trip-end command; for
                    ' 计价器营运数据补传指令 they stay unset. A missing RunHash entry leaves the start
                    ' coordinates unset.
                    If deviceCmd = EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令 Then
                        If Not endSm Is Nothing Then
                            .endLat = endSm.MyRecLatitude
                            .endLng = endSm.MyRecLongtitude
                        End If
                        If Not beginSm Is Nothing Then
                            .startLat = beginSm.MyRecLatitude
                            .startLng = beginSm.MyRecLongtitude
                        End If
                    End If

                    .terminalID = tid
                    .tradeFei = tradeFei
                    .tradeType = tradeType
                    .vehicleNo = vehicleNo
                    .weiTimeSecond = weiTimeSecond
                    .yingYunID = 0
                    .yingYunZheng = yingYunZheng
                    .zhiGeZheng = zhiGeZheng
                End With
                ' The success ACK goes out before the event. The event has its own Try, so a
                ' handler failure is only logged and does not also trigger the error ACK below.
                SendACKToDevice(edp.manualFlag, edp.deviceType, deviceCmd, GetRunOverAck(EnumGBExternalDeviceResult.执行正确), itcp, tid)
                Try
                    RaiseEvent recTaxiRunningInfoUpload(Me, recBytes, tri, deviceCmd)
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "recTaxiRunningInfoUpload")
                End Try
            End With
        Catch ex As Exception
            ' Any failure before the upload event, including a short payload, answers the device
            ' with 执行错误, and no upload event is raised.
            SendACKToDevice(edp.manualFlag, edp.deviceType, deviceCmd, GetRunOverAck(EnumGBExternalDeviceResult.执行错误), itcp, tid)
        End Try
    End Sub
    ''' <summary>
    ''' 设备上传的数据都从这里进入
    ''' </summary>
    ''' <param name="recBytes"></param>
    ''' <param name="tid"></param>
    ''' <remarks></remarks>
    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal tid As String, ByVal pingJia As NetLibrary.ModuleEnum.EnumPingJiaQi, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
        Dim edp As New ClassExternalDevicePacket
        ' Frames that fail parsing are dropped with no ACK and no log entry.
        If edp.FromBytes(recBytes) = False Then
            Exit Sub
        End If
        Select Case edp.cmd
            Case EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令
                ' Hashtable returns Nothing for a missing key, so a trip end with no recorded
                ' start still proceeds with beginSm set to Nothing.
                Dim beginSm As ClassSendMsg = RunHash(tid)
                Dim endSm As ClassSendMsg = sm
                BatchRecYingYunData(edp, beginSm, endSm, tid, recBytes, pingJia, EnumGBExternalDeviceCmd.单次营运结束后营运数据发送指令, itcp)
            Case EnumGBExternalDeviceCmd.单次营运开始通知指令
                SendACKToDevice(edp.manualFlag, edp.deviceType, EnumGBExternalDeviceCmd.单次营运开始通知指令, GetRunOverAck(EnumGBExternalDeviceResult.执行正确), itcp, tid)
                RaiseEvent recTaxiLoadOn(Me, recBytes, tid)

                ' This is set before the entry is stored, so the RunHash entry is made from sm
                ' after the change.
                sm.LastLoadOnState = EnumLoadOnState.上线

                ' Add throws on an existing key, so a repeat start for the same terminal replaces
                ' the entry instead.
                If RunHash(tid) Is Nothing Then
                    RunHash.Add(tid, DeepCopyByReflect(Of ClassSendMsg)(sm, ""))
                Else
                    RunHash(tid) = DeepCopyByReflect(Of ClassSendMsg)(sm, "")
                End If

            Case EnumGBExternalDeviceCmd.计价器营运数据补传指令
                ' Re-uploaded data is passed no start message, and its end message is not used for
                ' coordinates.
                BatchRecYingYunData(edp, Nothing, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmd.计价器营运数据补传指令, itcp)
            Case Else
                ' Other commands are only logged with a hex dump; no ACK is sent.
                ClassMyLog.WriteEntry(String.Format("rec I6 tid:{0},data:{1}", tid, BitConverter.ToString(recBytes)))
        End Select
    End Sub
    Public Function GetRunOverAck(ByVal result As EnumGBExternalDeviceResult) As Byte()
        ' The payload is a single byte holding the result code.
        Dim data(0) As Byte
        data(0) = result
        Return data
    End Function
    ''' <summary>
    ''' The ACK echoes the request's manual flag, device type and command. A one-byte payload gives
    ''' a 12-byte frame with a length field of 5. The frame is both returned and passed to
    ''' NeedSendToTerminal.
    ''' </summary>
    Public Function SendACKToDevice(ByVal manualFlag As Byte, ByVal deviceType As Byte, ByVal cmd As EnumGBExternalDeviceCmd, ByVal data() As Byte, ByVal itcp As NetLibrary.TITCP, ByVal tid As String) As Byte()
        Dim edp As ClassExternalDevicePacket = New ClassExternalDevicePacket
        Dim sendData() As Byte
        With edp
            .data = data
            .cmd = cmd
            .manualFlag = manualFlag
            .deviceType = deviceType
            sendData = .ToBytes()
        End With
        RaiseEvent NeedSendToTerminal(data, tid, itcp, sendData)
        Return sendData

    End Function
    ''' <summary>
    ''' 发送心跳应答
    ''' </summary>
    ''' <param name="jsqState">计价器状态</param>
    ''' <param name="timeLimit">营运限制切换时间</param>
    ''' <param name="countLimit">营运限制切换次数</param>
    ''' <remarks></remarks>
    Public Function SendHeartAckToDevice(ByVal jsqState As Short, ByVal timeLimit As String, ByVal countLimit As Byte) As Byte()
        ' The payload is fixed at 10 bytes: 2 for jsqState, then the BCD bytes of timeLimit, then
        ' countLimit. The BCD result must therefore be no more than 7 bytes, and any unused bytes
        ' stay zero.
        Dim data(9) As Byte
        Dim i As Integer = 0
        Dim tempBytes() As Byte = ConvertShortToArray(jsqState)
        Array.Copy(tempBytes, 0, data, i, tempBytes.Length)
        i += tempBytes.Length

        tempBytes = GetBCDArray(timeLimit, 10, "")
        Array.Copy(tempBytes, 0, data, i, tempBytes.Length)
        i += tempBytes.Length

        data(i) = countLimit
        i += 1

        ' Unlike SendACKToDevice, this only returns the 21-byte frame and raises no event. The
        ' device type is fixed to 计价器 and the manual flag to 0.
        Dim edp As New ClassExternalDevicePacket
        edp.data = data
        edp.cmd = EnumGBExternalDeviceCmd.心跳命令
        edp.manualFlag = 0
        edp.deviceType = EnumExternalDeviceType.计价器
        Return edp.ToBytes()
    End Function
End Class
End Namespace
