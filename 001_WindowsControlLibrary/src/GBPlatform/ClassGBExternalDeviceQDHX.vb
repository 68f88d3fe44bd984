' Handles one device protocol on the platform side: it cuts incoming byte streams into frames,
' dispatches parsed frames by command, and builds replies. GetSplit raises FoundSplit once for
' each frame it finds. BatchRecData parses a frame with ClassExternalDevicePacketQDHX, then tracks
' load state, reports trip records or reports price-adjust replies through events. RunHash is
' keyed by terminal id and keeps a deep copy of the message stored when a vehicle became loaded;
' single trip reports take their start position from it. SaveCurrentData and ReadCurrentData keep
' that table in a file beside the application. Replies are framed by SendACKToDevice and handed
' out through NeedSendToTerminal.
Imports CommonDll.ClassMyLog
Imports NetLibrary.ModuleCRC
Imports NetLibrary.ModulePacket
Imports NetLibrary.ModuleManualCall
Imports NetLibrary.ModuleString
Imports NetLibrary.ModuleEnum
Imports NetLibrary.ModuleBCD
Imports NetLibrary.ModuleDate
Imports NetLibrary.ModuleAlgorithm
Imports NetLibrary.ModulePicture
Imports System.Text
Namespace GBPlatform
Public Class ClassGBExternalDeviceQDHX
    Public Event FoundSplit(ByVal o As Object, ByVal entirePacket() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
    Public Event NeedSendToTerminal(ByVal o As Object, ByVal tid As String, ByVal itcp As NetLibrary.TITCP, ByVal sendData() As Byte)
    Dim taxiRunHashFile As String = AppDomain.CurrentDomain.BaseDirectory & "\taxiRunHashFileQDHX.mem"
    ''' <summary>
    ''' Wrapped by Synchronized, so single calls on it are serialized across threads.
    ''' ReadCurrentData may replace it with the table read from the file.
    ''' </summary>
    Dim RunHash As Hashtable = System.Collections.Hashtable.Synchronized(New Hashtable)   '正在运营记录

    Public Sub GetSplit(ByVal recBytes() As Byte, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
        Try


            ' The returned index points at the CC of a "55 CC 55 AA" boundary. Two 23-byte frames
            ' joined into 46 bytes give 22, so the first frame is bytes 0–22.
            Dim index As Integer = FindSplit(recBytes)
            If index <> -1 Then
                Dim entirePacket(index) As Byte
                Array.Copy(recBytes, 0, entirePacket, 0, entirePacket.Length)
                RaiseEvent FoundSplit(tid, entirePacket, tid, sm, itcp)

                ' The remainder is 46 - 23 = 23 bytes, copied from index 23. It recurses until no
                ' boundary is left, and that last piece is raised whole.
                Array.Resize(entirePacket, recBytes.Length - entirePacket.Length)
                Array.Copy(recBytes, index + 1, entirePacket, 0, entirePacket.Length)
                GetSplit(entirePacket, tid, sm, itcp)
            Else
                RaiseEvent FoundSplit(tid, recBytes, tid, sm, itcp)
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetSplit_qdhx" & ex.StackTrace & BitConverter.ToString(recBytes))
        End Try
    End Sub
    Private Function FindSplit(ByVal b() As Byte) As Integer
        Try
            ' Stops four bytes before the end so that b(i + 3) stays in range. Arrays shorter than
            ' four bytes skip the loop and return -1.
            For i As Integer = 0 To b.Length - 3 - 1
                If b(i) = &H55 And b(i + 1) = &HCC And b(i + 2) = &H55 And b(i + 3) = &HAA Then
                    Return i + 1
                End If
            Next
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "FindSplit")
        End Try
        Return -1
    End Function


    Public Event recTaxiRunningInfoUpload(ByVal o As Object, ByVal data() As Byte, ByVal tri As ClassTaxiRunningInfo, ByVal edr As EnumGBExternalDeviceCmdQDHX)

    Public Event recTaxiTiaoJiaResult(ByVal o As Object, ByVal data() As Byte, ByVal edr As ClassExternalDevicePacketQDHX, ByVal tjr As EnumTiaoJiaResult, ByVal tid As String, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
    Public Event recTaxiLoadOn(ByVal o As Object, ByVal data() As Byte, ByVal tid As String)

    Public Sub SaveCurrentData()
        Try
            WriteEntry("正在保存出租车运行状态数据，共：" & RunHash.Count)
            CommonDll.ModuleMem.SaveMemFileFromHashtable(taxiRunHashFile, RunHash, "SaveCurrentData_taxiRunHashFile", System.IO.FileMode.Create)
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "SaveCurrentData")
        End Try
    End Sub
    Public Sub ReadCurrentData()
        Try
            WriteEntry("正在读取状态数据")

            ' A Nothing result leaves the current table in place, so a missing or unreadable file
            ' does not clear the state.
            Dim hash As Hashtable = CommonDll.ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(taxiRunHashFile)
            If hash IsNot Nothing Then
                RunHash = hash
            End If
            WriteEntry("状态数据读取完成")
        Catch ex As Exception
            WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
        End Try
    End Sub
    Private Sub BatchRecYingYunData(ByVal edp As ClassExternalDevicePacketQDHX, ByVal beginSm As ClassSendMsg, ByVal endSm As ClassSendMsg, ByVal tid As String, ByVal recBytes() As Byte, ByVal pingJia As EnumPingJiaQi, ByVal deviceCmd As EnumGBExternalDeviceCmdQDHX, ByVal itcp As NetLibrary.TITCP)
        Try
            ' Offset 3 skips the two serial-number bytes and the command byte at the start of
            ' data.
            Dim i As Integer = 3


            Dim driverCode As String = GetBCDStr(edp.data, 4, i)
            i += 4

            Dim VNO As String = System.Text.Encoding.ASCII.GetString(edp.data, i, 6)
            i += 6

            ' A BCD field divided by 10 gives one decimal place: bytes 01 25 give "0125", which is
            ' 12.5.
            Dim tjf As Decimal = GetBCDStr(edp.data, 2, i) / 10
            i += 2

            ' The start time takes six bytes: year, month, day, hour and minute.
            Dim ddT As Date = GetDateFromBCDStrYYYYMMDDHHmm(edp.data, i)
            i += 6

            ' Hex turns a BCD byte into its decimal digits, e.g. &H15 gives "15", hour 15. The end
            ' time takes the date of the start time, or the next day when it lies before the start
            ' time.
            Dim commEndT As New Date(ddT.Year, ddT.Month, ddT.Day, Hex(edp.data(i)), Hex(edp.data(i + 1)), 0)
            If commEndT < ddT Then commEndT = commEndT.AddDays(1)
            i += 2

            Dim yy As Decimal = GetBCDStr(edp.data, 2, i) / 100
            i += 2
            Dim newCount As Decimal = GetBCDStr(edp.data, 2, i) / 10
            i += 2

            ' Three BCD bytes give hours, minutes and seconds: 01 02 03 gives 1*3600 + 2*60 + 3 =
            ' 3723 seconds.
            Dim wtSeconds As Decimal = (Hex(edp.data(0 + i))) * 3600 + (Hex(edp.data(1 + i))) * 60 + (Hex(edp.data(2 + i)))
            i += 3

            Dim yajingFei As Decimal = GetBCDStr(edp.data, 3, i) / 100
            i += 3
            Dim yajingEndType As EnumTaxiPayMode = edp.data(i)

            Dim tri As New ClassTaxiRunningInfo
            With tri
                .beginDate = ddT
                .countDistance = newCount
                .createDate = Now
                .currentCarNumber = 0
                .dianZhaoID = 0
                .endDate = commEndT
                .extendFei = 0
                .loadOffDistance = tjf
                .pingJia = pingJia
                .pingJiaID = 0
                ' Only live single reports get positions. The start comes from the snapshot kept
                ' at load-on and the end from the current message.
                If deviceCmd = EnumGBExternalDeviceCmdQDHX.单笔营运数据上报 Then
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
                .tradeFei = yajingFei
                .tradeType = yajingEndType
                .vehicleNo = VNO
                .weiTimeSecond = wtSeconds
                .yingYunID = 0
                .yingYunZheng = driverCode
                .zhiGeZheng = driverCode
            End With
            ' The acknowledgement goes out before the event, and the event's own try block stops a
            ' handler error from changing the reply.
            SendTradeACKToDevice(deviceCmd, edp.serialNo, driverCode, VNO, EnumGBExternalDeviceResultQDHX.接收成功, itcp, tid, edp)


            Try
                RaiseEvent recTaxiRunningInfoUpload(Me, recBytes, tri, deviceCmd)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "recTaxiRunningInfoUpload")
            End Try
        Catch ex As Exception
            ' When parsing fails, the device still gets a success reply, with an empty driver code
            ' and empty vehicle number.
            SendTradeACKToDevice(deviceCmd, edp.serialNo, "", "", EnumGBExternalDeviceResultQDHX.接收成功, itcp, tid, edp)
        End Try
    End Sub
    Public Sub SetLoadOnHash(ByVal tid As String, ByVal sm As ClassSendMsg)
        If RunHash Is Nothing Then Exit Sub

        ' A missing key reads as Nothing, which sends it down the Add path. Both paths store a
        ' deep copy, so later changes to sm do not alter the saved state.
        If DirectCast(RunHash.Item(tid), ClassSendMsg) Is Nothing Then
            RunHash.Add(tid, CommonDll.ModulePublic.DeepCopyByReflect(sm, ""))
        Else
            RunHash.Item(tid) = CommonDll.ModulePublic.DeepCopyByReflect(sm, "")
        End If
    End Sub

    Public Sub BatchRecData(ByVal recBytes() As Byte, ByVal tid As String, ByVal pingJia As EnumPingJiaQi, ByVal sm As ClassSendMsg, ByVal itcp As NetLibrary.TITCP)
        Try
            Dim edp As New ClassExternalDevicePacketQDHX
            ' Frames that fail FromBytes, and commands with no case below, are dropped without a
            ' reply.
            If edp.FromBytes(recBytes) = True Then
                Select Case edp.cmd
                    Case EnumGBExternalDeviceCmdQDHX.司机签到

                    Case EnumGBExternalDeviceCmdQDHX.单笔营运数据上报
                        ' The begin snapshot is Nothing when this terminal has never reported
                        ' load-on.
                        Dim beginSm As ClassSendMsg = RunHash.Item(tid)
                        BatchRecYingYunData(edp, beginSm, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmdQDHX.单笔营运数据上报, itcp)
                    Case EnumGBExternalDeviceCmdQDHX.远程调价下发回复
                        Dim i As Integer = 3
                        ' The adjust result is the first byte after the serial number and command.
                        Dim tjr As EnumTiaoJiaResult = edp.data(i)
                        RaiseEvent recTaxiTiaoJiaResult(recBytes, recBytes, edp, tjr, tid, sm, itcp)
                    Case EnumGBExternalDeviceCmdQDHX.计价器状态
                        WriteEntry(String.Format("收到计价器状态,tid:{0},pingJia:{1},recBytes:{2}", tid, pingJia, BitConverter.ToString(recBytes)))
                        ' The layout is a 4-byte BCD driver code at offset 3, a 6-byte vehicle
                        ' number at 7, the manual flag at 13 and the state flag at 14.
                        Dim i As Integer = 3
                        Dim driver_code As String = GetBCDStr(edp.data, 4, i)
                        i += 4

                        Dim vno As String = GetStringFromByteArrayAscii(edp.data, 6, i)
                        i += 6
                        Dim manual_flag As Byte = edp.data(i)
                        i += 1
                        Dim state_flag As Byte = edp.data(i)
                        '0x01：有乘客载重；(0:空载；1:重载)

                        Dim hashSm As ClassSendMsg = RunHash.Item(tid)
                        ' The first status from a terminal always raises recTaxiLoadOn. Later ones
                        ' raise it only when the stored flag differs from bit 0 of the received byte.
                        If hashSm Is Nothing Then
                            ' This sets the flag on the caller's sm object before the copy is
                            ' stored.
                            sm.IsLoadOn = state_flag And &H1
                            RunHash.Add(tid, CommonDll.ModulePublic.DeepCopyByReflect(sm, ""))
                            RaiseEvent recTaxiLoadOn(Me, recBytes, tid)
                        Else
                            If (hashSm.IsLoadOn <> (state_flag And &H1)) Then
                                sm.IsLoadOn = state_flag And &H1
                                If sm.IsLoadOn Then
                                    ' Replacing the snapshot here records the position at the
                                    ' moment the vehicle became loaded. The next single trip
                                    ' report uses it as the start.
                                    RunHash.Item(tid) = CommonDll.ModulePublic.DeepCopyByReflect(sm, "")
                                Else
                                    ' Going empty keeps the stored load-on position for the trip start.
                                    hashSm.IsLoadOn = sm.IsLoadOn
                                End If
                                RaiseEvent recTaxiLoadOn(Me, recBytes, tid)
                            End If
                        End If
                    Case EnumGBExternalDeviceCmdQDHX.单笔补偿营运数据上报
                        ' Compensation reports pass no begin snapshot, and BatchRecYingYunData
                        ' fills no positions for them.
                        BatchRecYingYunData(edp, Nothing, sm, tid, recBytes, pingJia, EnumGBExternalDeviceCmdQDHX.单笔补偿营运数据上报, itcp)
                    Case Else

                End Select
            End If
        Catch ex As Exception
            CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRecData_qdhx" & ex.StackTrace)
        End Try
    End Sub
    Public Function SendTradeACKToDevice(ByVal cmd As EnumGBExternalDeviceCmdQDHX, ByVal recSerialNo As Integer, ByVal recDriverCode As String, ByVal recVno As String, ByVal result As EnumGBExternalDeviceResultQDHX, ByVal itcp As NetLibrary.TITCP, ByVal tid As String, ByVal recEdp As ClassExternalDevicePacketQDHX) As Byte()
        ' The reply body is 14 bytes: serial number 2, command 1, driver code 4, vehicle number 6,
        ' result 1.
        Dim data(13) As Byte
        Dim i As Integer = 0
        Dim bytes() As Byte = ConvertShortToArray(recSerialNo)
        Array.Copy(bytes, 0, data, i, bytes.Length)
        i += 2
        data(i) = cmd
        i += 1

        ' Replacing F digits with 0 lets the driver code be packed as 8 BCD digits into 4 bytes.
        recDriverCode = recDriverCode.Replace("f", "0")
        recDriverCode = recDriverCode.Replace("F", "0")
        bytes = GetBCDArray(recDriverCode, 8, "")
        Array.Copy(bytes, 0, data, i, bytes.Length)
        i += 4

        ' A vehicle number shorter than six characters leaves the remaining bytes at zero.
        bytes = System.Text.Encoding.ASCII.GetBytes(recVno)
        Array.Copy(bytes, 0, data, i, bytes.Length)
        i += 6
        data(i) = result

        Return SendACKToDevice(cmd, data, itcp, tid, recEdp)
    End Function
    Public Function SendACKToDevice(ByVal cmd As EnumGBExternalDeviceCmdQDHX, ByVal data() As Byte, ByVal itcp As NetLibrary.TITCP, ByVal tid As String, ByVal recEdp As ClassExternalDevicePacketQDHX) As Byte()
        Dim edp As New ClassExternalDevicePacketQDHX
        edp.data = data
        edp.cmd = cmd
        ' The frame's serial number comes from the received packet, so the reply pairs with that
        ' request.
        edp.serialNo = recEdp.serialNo
        Dim bytes() As Byte = edp.ToBytes
        RaiseEvent NeedSendToTerminal(data, tid, itcp, bytes)
        Return bytes
    End Function
End Class
End Namespace
