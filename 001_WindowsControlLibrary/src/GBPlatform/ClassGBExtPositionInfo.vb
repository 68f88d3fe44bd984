Imports CommonDll
Imports NetLibrary

Namespace GBPlatform
''' <summary>
''' Position report that holds the fixed location fields inherited from the base class plus the
''' values decoded from the report's extension items. FromBytes fills the properties from a received
''' body. ToBytes writes the fixed header and then the items queued in extInfoList. The two
''' directions do not share data: parsed extension values never reach extInfoList, and queued items
''' are never read back into properties.
''' </summary>
Public Class ClassGBExtPositionInfo
    Inherits ClassGBBasicPositionInfo

    ''' <summary>
    ''' Items queued through Add and AddExtPositionMsg, kept in insertion order. ToBytes appends
    ''' them after the 28-byte header in that same order. Nothing in this class removes entries, so
    ''' each call to ToBytes on the same object emits all items added so far.
    ''' </summary>
    Private extInfoList As New List(Of ClassExtPositionInfoMsg)
    ''' <summary>
    ''' Both SD flags are only ever set to True, by the SD card case of BatchPositionExt. This class
    ''' never clears them, so once set they stay True for the life of the object.
    ''' </summary>
    Private sdCardFullValue As Boolean
    Private sdCardFaultValue As Boolean
    Private sdDescValue As String
    Private accZValue As Double
    Private accYValue As Double
    Private accXValue As Double
    ''' <summary>
    ''' The raw sensor arrays start empty rather than Nothing, so callers can read Length before any
    ''' matching item has been parsed.
    ''' </summary>
    Private vocDataValue As Byte() = New Byte() {}
    Private lightDataValue As Byte() = New Byte() {}
    Private hsDataValue As Byte() = New Byte() {}
    Private ocSensorDataValue As Byte() = New Byte() {}
    Private multiHumidityQtValue As Byte() = New Byte() {}
    Private multiTempValue As Byte() = New Byte() {}
    Private multiHumidityValue As Byte() = New Byte() {}
    Private pm25NanValue As Int16
    Private pm25NvValue As Int16
    Private pm25ThirdValue As Int16
    Private wMeterValue As Decimal
    Private eMeterValue As Decimal
    Private weightValue As Decimal
    Private weightAd2Value As Decimal
    Private weightAd1Value As Decimal
    ''' <summary>
    ''' Holds two formats. The tyre item stores a space-separated list of byte values, while the
    ''' pressure item stores a number divided by 10000 and converted to text.
    ''' </summary>
    Private presureValue As String
    Private voltageValue As Double
    Private pOilValue As Double
    Private oOilValue As Double
    Private hoilValue As Double
    Private womanCounterValue As Integer
    Private manCounterValue As ULong
    Private vmileValue As Double
    Private voilValue As UInt16
    Private vSpeedValue As UInt16
    Private OverSpeedExtendInfoValue As New ClassGBOverSpeedExtInfo
    Private regionRoadAlertValue As New ClassGBRegionRoadAlertExt
    Private roadDriveTimeAlertValue As New ClassGBRoadDriveTimeExt
    Private locInfoValue As New ClassLocInfo
    ''' <summary>
    ''' Kept as a string, yet several extension cases assign numbers to it. VB converts those
    ''' numbers to text when they are stored.
    ''' </summary>
    Private tempValue As String
    Private humidityValue As Decimal
    Private videoAlertValue As New ClassGBVideoAlert
    Private videoLostAlertValue As String
    Private videoMaskAlertValue As String
    Private videoMemoryFaultAlertValue As String
    Private abnormalDriveAlertValue As String
    ''' <summary>
    ''' Each alarm-notification item appends to this list and nothing clears it, so parsing several
    ''' such items adds up all of their codes.
    ''' </summary>
    Private extAlertListValue As New List(Of EnumGBAlarm)

    ''' <summary>
    ''' Reads the 28-byte fixed header in order: alert flags, status, latitude, longitude,
    ''' elevation, speed, angle and a 6-byte BCD time. It then hands the rest of the body to
    ''' BatchPositionExt. The result is False only when the alert word is rejected or the header
    ''' throws. Errors inside the extension parser are swallowed there, so a malformed extension
    ''' area still gives True, with whatever fields were decoded before the error.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte(), ByVal sC As String, ByVal recBytes As Byte(), ByVal srcCmd As EnumGBMsgDefine, ByVal oriData As Byte(), ByVal is24bitLoadOn As Boolean, ByVal gbProtocolType As EnumGbProtocolType) As Boolean
        Try
            Dim index As Integer = 0
            Dim posAlert As New ClassGBPositionAlert
            ' A rejected alert word stops the parse at once. No property, not even SimCard, is set
            ' in that case.
            If posAlert.FromInt(ModulePacket.GetDWordFromByte(body, index)) Then
                Me.AlertFlag = posAlert
            Else
                Return False
            End If
            index += 4
            Dim st As New ClassGBPositionStatus
            ' How the status word is read depends on the caller's 24-bit load flag and protocol
            ' type. The same four bytes can therefore give different status objects under
            ' different settings.
            st.FromLong(ModulePacket.GetDWordFromByte(body, index), is24bitLoadOn, gbProtocolType)

            Me.Status = st
            index += 4

            ' Latitude and longitude are stored as the raw 32-bit words, with no scaling applied
            ' here.
            Me.Lat = ModulePacket.GetDWordFromByte(body, index) '纬度
            index += 4
            Me.Lng = ModulePacket.GetDWordFromByte(body, index) '经度
            index += 4
            Me.Elevation = ModulePacket.GetWordFromByte(body, index)
            index += 2

            Me.Speed = ModulePacket.GetWordFromByte(body, index)
            index += 2
            ' Folds the heading into 0..359, so a raw value of 370 becomes 10.
            Me.Angle = ModulePacket.GetWordFromByte(body, index) Mod 360
            index += 2
            ' The time is six BCD bytes turned into a string. The index then moves by exactly 6,
            ' so the extension items always start at byte 28.
            Me.DateBCD = ModuleDate.GetDateBCDStr(body, 6, index)
            index += 6
            ' Extension parsing runs before SimCard is assigned. SimCard is set even when the
            ' extension area is truncated, because BatchPositionExt never throws to this caller.
            BatchPositionExt(body, index, recBytes, srcCmd, oriData)

            Me.SimCard = sC

            Return True
        Catch ex As Exception
            ' The log entry includes the hex dump of the original frame, so the failing input can
            ' be replayed.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetExtPosition" & BitConverter.ToString(oriData))
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds the wire form as a 28-byte header followed by the serialized extInfoList items. Only
    ''' the queued items are written; parsed extension properties such as VOil or temp are not. Any
    ''' exception is logged and the result is Nothing, so callers must check for it.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            ' Size 28 covers 4+4+4+4 bytes for alert, status, latitude and longitude, 2+2+2 for
            ' elevation, speed and angle, and 6 for the BCD time.
            Dim positionBytes = New Byte(27) {}
            Dim offset As Integer = 0
            ' Each value is converted to a byte array and copied at the running offset. The offset
            ' moves by the field width the header layout expects.
            Dim bytes = ConvertInt32ToArray(Me.AlertFlag.ToInt)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 4

            bytes = ConvertInt32ToArray(Me.Status.GetPositionStatus)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 4

            bytes = ConvertInt32ToArray(Me.Lat)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 4
            bytes = ConvertInt32ToArray(Me.Lng)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 4

            bytes = ConvertShortToArray(Me.Elevation)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 2
            bytes = ConvertShortToArray(Me.Speed)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 2
            bytes = ConvertShortToArray(Me.Angle)
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += 2
            ' Twelve BCD digits pack into 6 bytes. The offset moves by the actual array length,
            ' which lands on 28 when six bytes come back.
            bytes = GetBCDArray(Me.DateBCD, 12, "")
            Array.Copy(bytes, 0, positionBytes, offset, bytes.Length)
            offset += bytes.Length
            ' Each item grows the array by exactly its own length and is copied at the old end.
            ' For example, a 28-byte header plus items of 6 and 10 bytes gives 44 bytes.
            For Each v In extInfoList
                Dim extBytes = v.ToBytes

                Dim l = offset
                ' ReDim Preserve copies the whole array on every item, so the cost grows with the
                ' number of queued items.
                ReDim Preserve positionBytes(positionBytes.Length + extBytes.Length - 1)
                Array.Copy(extBytes, 0, positionBytes, l, extBytes.Length)
                offset += extBytes.Length
            Next

            Return positionBytes
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetPositionFromClass")
        End Try

        Return Nothing
    End Function
 
    ''' <summary>
    ''' Decodes one peripheral record from the F3 block, keyed by device ID. Every numeric field is
    ''' a 4-byte integer read at a running index. Only the weight and oil cases store anything; IDs
    ''' not listed fall to Case Else and are ignored. Errors are logged here and do not reach
    ''' BatchPositionExt, so the loop moves on to the next device.
    ''' </summary>
    Private Sub BatchExtDeviceMsg(ByVal oriData As Byte(), ByVal extDeviceID As EnumExternalDeviceIDF3, ByVal extMsgContent As Byte())
        Try
            Dim index = 0

            Select Case extDeviceID
                ' Each of the four weight channels has the same 20-byte layout: load state, a
                ' skipped word, weight, a second skipped word and the AD reading. The channel ID
                ' is passed on so AddWeightF3 can tell the channels apart.
                Case EnumExternalDeviceIDF3.多路重量传感数据1 To EnumExternalDeviceIDF3.多路重量传感数据4
                    ' The first word is cast straight to the load-state enumeration. A value with
                    ' no matching member is still stored as that number.
                    Dim loadState As CommonDll.EnumLoadOnState = CType(GetInt32FromByteArray(extMsgContent, index), CommonDll.EnumLoadOnState)
                    index += 4
                    ' Read only to move past it; its value is discarded.
                    GetInt32FromByteArray(extMsgContent, index)
                    index += 4
                    ' The weight word is multiplied by 100, so a raw 15 becomes 1500.
                    Dim weight As Decimal = GetInt32FromByteArray(extMsgContent, index) * 100
                    index += 4

                    ' The fourth word is skipped without being read.
                    index += 4

                    Dim weightAd As Decimal = GetInt32FromByteArray(extMsgContent, index)
                    index += 4
                    AddWeightF3(extDeviceID, loadState, weight, weightAd)
                ' Fuel consumption record: volume/100, a skipped word, then two more scaled words.
                ' For example, a raw volume of 12345 gives 123.45.
                Case EnumExternalDeviceIDF3.油耗传感器
                    Dim oilVolume As Decimal = GetInt32FromByteArray(extMsgContent, index) / 100
                    index += 4
                    index += 4

                    Dim p As Decimal = GetInt32FromByteArray(extMsgContent, index) / 100
                    index += 4
                    Dim oilHeight As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    ' VOil is a UInt16, so 123.45 is rounded to 123. A negative volume or one
                    ' above 65535 throws, and the catch below logs it.
                    Me.VOil = oilVolume
           
                ' Fuel level record: eight 4-byte words, the first skipped and the rest scaled by
                ' 10, except the seventh, which is scaled by 1000.
                Case EnumExternalDeviceIDF3.油位传感器

                    GetInt32FromByteArray(extMsgContent, index)
                    index += 4
                    Dim h As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    index += 4
                    Dim f As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    index += 4
                    Dim hMax As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    index += 4
                    Dim fMax As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    index += 4
                    Dim vOilHeight As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    index += 4
                    Dim kv As Decimal = GetInt32FromByteArray(extMsgContent, index) / 1000
                    index += 4
                    Dim sumV As Decimal = GetInt32FromByteArray(extMsgContent, index) / 10
                    ' Only the sixth word, divided by 10, is kept, and it is written to the same
                    ' VOil property as the fuel consumption case. Whichever record is decoded last
                    ' wins.
                    Me.VOil = vOilHeight
                ' Unknown peripheral IDs are skipped silently. The caller has already moved past
                ' their bytes using the length byte.
                Case Else
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchExtDeviceMsg")
        End Try
    End Sub

    ''' <summary>
    ''' Walks a list of extension items of the form ID byte, length byte, body, starting at
    ''' startIndex, until the end of the body. Each recognised ID writes one or more properties;
    ''' unknown IDs are skipped by their length. Any exception, such as an item that claims more
    ''' bytes than remain, ends the whole walk silently and keeps the fields already set.
    ''' </summary>
    Private Sub BatchPositionExt(ByVal body As Byte(), ByVal startIndex As Integer, ByVal recBytes As Byte(), ByVal srcCmd As EnumGBMsgDefine, ByVal oriData As Byte())
        Try
            ' The loop ends only when the index reaches or passes the body length. Every branch
            ' must therefore advance startIndex past its item, or the loop would repeat the same
            ' item.
            While startIndex < body.Length
                Dim extID As EnumGBExtInfoIDEnum = body(startIndex)
                ' A nested block is cut out by its length byte and parsed recursively with the
                ' same rules, as a list of items starting at 0. Its values land on the same
                ' properties as top-level items.
                If extID = EnumGBExtInfoIDEnum.后续扩展 Then
                    startIndex = startIndex + 1
                    Dim len As Byte = body(startIndex)
                    startIndex = startIndex + 1
                    ' The body array is sized from the length byte. Array.Copy throws when fewer
                    ' bytes remain, and that throw ends the parse through the outer catch.
                    Dim extBody(len - 1) As Byte
                    Array.Copy(body, startIndex, extBody, 0, extBody.Length)
                    ' An Exit Sub inside the recursive call ends only the nested block. The outer
                    ' walk then continues after that block.
                    BatchPositionExt(extBody, 0, recBytes, srcCmd, oriData)
                    startIndex = startIndex + extBody.Length
                ElseIf extID = EnumGBExtInfoIDEnum.F3标准外设 Then
                    startIndex = startIndex + 1
                    Dim devCount As Byte = body(startIndex)
                    startIndex = startIndex + 1
                    ' A count of 0 makes the loop run no times, leaving the index just after the
                    ' count byte.
                    For extDevCI = 0 To devCount - 1
                        Dim extDevID As Byte = body(startIndex)
                        startIndex = startIndex + 1
                        Dim len As Byte = body(startIndex)
                        startIndex = startIndex + 1
                        Dim extBody(len - 1) As Byte
                     
                        Array.Copy(body, startIndex, extBody, 0, extBody.Length)
                        startIndex = startIndex + extBody.Length
                        ' Each device body is decoded by BatchExtDeviceMsg, which catches its own
                        ' errors, so one bad device does not stop the others.
                        BatchExtDeviceMsg(body, extDevID, extBody)
                    Next
                Else
                    ' Standard items: the body is copied out first and the index moved past it.
                    ' The Select below then reads only extBody, so a short read inside a case
                    ' cannot shift the position of the next item.
                    startIndex = startIndex + 1
                    Dim len As Integer = body(startIndex)
                    startIndex = startIndex + 1
                    Dim extBody(len - 1) As Byte
                    Array.Copy(body, startIndex, extBody, 0, extBody.Length)
                    startIndex = startIndex + len

                    Select Case extID
                        Case EnumGBExtInfoIDEnum.车表里程
                            ' Odometer value: the raw 32-bit word, with no scaling.
                            vMile = ModulePacket.GetDWordFromByte(extBody, 0)

                        Case EnumGBExtInfoIDEnum.车表油量
                            VOil = ModulePacket.GetWordFromByte(extBody, 0)
                        Case EnumGBExtInfoIDEnum.速度
                            VSpeed = ModulePacket.GetWordFromByte(extBody, 0)
                        Case EnumGBExtInfoIDEnum.百分比油耗
                            POil = ModulePacket.GetWordFromByte(extBody, 0)
                        Case EnumGBExtInfoIDEnum.电量
                            ' The voltage word is in thousandths, so 12600 becomes 12.6.
                            Voltage = ModulePacket.GetWordFromByte(extBody, 0) / 1000
                        Case EnumGBExtInfoIDEnum.百分比电量
                            ' A single byte in tenths, so 85 becomes 8.5, stored in the same
                            ' Voltage property as the word-based reading.
                            Voltage = extBody(0) / 10
                        ' Each byte is one reading and &HFF marks an empty slot. For example,
                        ' bytes 20 FF 21 (hex) give "32 33"; an all-FF body gives an empty string.
                        Case EnumGBExtInfoIDEnum.胎压
                            Dim index = 0
                            Dim ps As New List(Of String)
                            While index < extBody.Length
                                If extBody(index) <> &HFF Then
                                    ps.Add(extBody(index))
                                End If
                                index += 1
                            End While

                            presure = String.Join(" ", ps)

                        ' The top bit is a sign flag, and only the low 7 bits carry the size. For
                        ' example, 8005 hex becomes -5, while 0005 hex stays 5.
                        Case EnumGBExtInfoIDEnum.车厢温度
                            Dim value = ModulePacket.GetShortFromByteArray(extBody, 0)
                            If value >> 15 <> 0 Then
                                temp = 0 - (value And &H7F)
                            Else
                                temp = value
                            End If
                        ' Two 16-bit channels; whichever is larger goes into OOil. For example,
                        ' 300 and 120 store 300.
                        Case EnumGBExtInfoIDEnum.模拟量
                            Dim index = 0
                            Dim o12 As Decimal = ModulePacket.GetShortFromByteArray(extBody, index)
                            index += 2
                            Dim o21 As Decimal = ModulePacket.GetShortFromByteArray(extBody, index)
                            If o12 > o21 Then
                                OOil = o12  '油箱2
                            Else
                                OOil = o21  '油箱1

                            End If

                            index += 2


                        ' Each byte of the body is added to extAlertList as one alarm code, so an
                        ' n-byte body adds n entries.
                        Case EnumGBExtInfoIDEnum.有为报警事件通知附加信息
                            Dim index = 0
                            While index < extBody.Length
                                extAlertList.Add(CType(extBody(index), EnumGBAlarm))
                                index += 1
                            End While
                        ' The first byte picks the target property and scale, and a 16-bit value
                        ' follows. For example, unit 2 with 1234 stores 123.4, rounded to 123 in
                        ' the UInt16 VOil. Unit values above 3 store nothing.
                        Case EnumGBExtInfoIDEnum.有为油量
                            Dim index = 0
                            Dim unit As Byte = extBody(index)
                            index += 1
                            Dim oil = GetWordFromByte(extBody, index)
                            Select Case unit
                                Case 0 '重量升
                                    Me.OOil = oil
                                Case 1 '体积毫升
                                    Me.POil = oil * 10
                                Case 2 '体积升
                                    Me.VOil = oil / 10
                                Case 3 '重量克
                                    Me.POil = oil / 10
                            End Select

                        ' Three 12-bit signed axes, each in a 2-byte slot, decoded by GetAccNum. A
                        ' body shorter than 6 bytes throws and ends the parse.
                        Case EnumGBExtInfoIDEnum.震动传感数据
                            Dim index = 0
                            AccX = GetAccNum(extBody, index)
                            index += 2
                            AccY = GetAccNum(extBody, index)
                            index += 2
                            AccZ = GetAccNum(extBody, index)
                            index += 2
                     
                        ' The three alert-detail cases share one pattern: decode into a new object
                        ' and replace the property only on success. On failure the whole parse
                        ' stops with Exit Sub, so later items, including later ones in this block,
                        ' are not read.
                        Case EnumGBExtInfoIDEnum.超速报警附加信息
                            Dim overSpeedAlert As New ClassGBOverSpeedExtInfo
                            If overSpeedAlert.FromBytes(extBody) Then
                                Me.OverSpeedExtendInfo = overSpeedAlert
                            Else
                                Exit Sub
                            End If
                        Case EnumGBExtInfoIDEnum.进出区域_路线报警附加信息
                            Dim rRA As New ClassGBRegionRoadAlertExt
                            If rRA.FromBytes(extBody) Then
                                Me.RegionRoadAlert = rRA
                            Else
                                Exit Sub
                            End If
                        Case EnumGBExtInfoIDEnum.路段行驶时间不足或过长附加信息
                            Dim driverTime As New ClassGBRoadDriveTimeExt
                            If driverTime.FromBytes(extBody) Then
                                Me.RoadDriveTimeAlert = driverTime
                            Else
                                Exit Sub
                            End If
                        ' Two 16-bit AD channels at offsets 0 and 2.
                        Case EnumGBExtInfoIDEnum.两路AD4Bytes
                            Ad1 = ModulePacket.GetShortFromByteArray(extBody, 0)
                            Ad2 = ModulePacket.GetShortFromByteArray(extBody, 2)
                        ' A 32-bit value divided by 10000, so 125000 becomes 12.5.
                        Case EnumGBExtInfoIDEnum.锐明油量高度
                            hoil = GetInt32FromByteArray(extBody, 0)
                            hoil = hoil / 10000
                        ' The video cases read a 32-bit or 16-bit word and hand it to a decoder.
                        ' The alarm-status case stores an object; the other three store strings.
                        Case EnumGBExtInfoIDEnum.视频相关报警状态
                            Dim videoAlert As New ClassGBVideoAlert
                            videoAlert.FromInt32(GetInt32FromByteArray(extBody, 0))
                            Me.videoAlert = videoAlert
                        Case EnumGBExtInfoIDEnum.视频信号丢失报警状态
                            videoLostAlert = GetVideoSignalLostAlert(GetInt32FromByteArray(extBody, 0))
                        Case EnumGBExtInfoIDEnum.视频信号遮挡报警状态
                            videoMaskAlert = GetVideoSignalMaskAlert(GetInt32FromByteArray(extBody, 0))
                        Case EnumGBExtInfoIDEnum.存储器故障报警状态
                            videoMemoryFaultAlert = GetVideoMemoryFaultAlert(ModulePacket.GetShortFromByteArray(extBody, 0))
                        ' Only bits 0, 1 and 2 of the first 16-bit word produce labels. Labels
                        ' after the first carry a leading space, so a value of 5 (bits 0 and 2)
                        ' gives "疲劳驾驶 抽烟", while 2 gives " 打电话" with a leading space.
                        Case EnumGBExtInfoIDEnum.异常驾驶行为报警状态
                            Dim index = 0
                            Dim abnormalDriveR = ModulePacket.GetShortFromByteArray(extBody, index)
                            index += 2
                            Dim abnormalDriveS = extBody(index)
                            index = 0
                            Dim sb As New System.Text.StringBuilder
                            If ((abnormalDriveR >> index) And 1) = 1 Then
                                sb.AppendFormat("疲劳驾驶")
                            End If
                            index += 1
                            If ((abnormalDriveR >> index) And 1) = 1 Then
                                sb.AppendFormat(" 打电话")
                            End If
                            index += 1
                            If ((abnormalDriveR >> index) And 1) = 1 Then
                                sb.AppendFormat(" 抽烟")
                            End If
                            ' The property is overwritten even when no bit is set, which clears a
                            ' label stored by an earlier item.
                            abnormalDriveAlert = IIf(sb.ToString.Length > 0, sb.ToString, "")
                        ' A signed 16-bit value in tenths, so 253 becomes 25.3.
                        Case EnumGBExtInfoIDEnum.exlive温度
                            temp = ModulePacket.GetShortFromByteArray(extBody, 0) / 10
                        ' Maps the state byte to the load state: 0 and 2 give 熄火, 1 gives 空车, and
                        ' 3 gives 重车. Any other byte leaves loadStatus unchanged.
                        Case EnumGBExtInfoIDEnum.exlive正反转
                            Select Case extBody(0)
                                Case 0 '停止
                                    loadStatus = EnumLoadOnState.熄火
                                Case 1 '正传
                                    loadStatus = EnumLoadOnState.空车
                                Case 2 '反转
                                    loadStatus = EnumLoadOnState.熄火
                                Case 3 '启动中
                                    loadStatus = EnumLoadOnState.重车
                            End Select
                        Case EnumGBExtInfoIDEnum.exlive模拟油量
                            OOil = ModulePacket.GetShortFromByteArray(extBody, 0)

                        ' The pressure, percentage-weight and temperature cases divide a raw
                        ' 32-bit word. For example, 50000 / 10000 gives 5 for presure.
                        Case EnumGBExtInfoIDEnum.压力信息
                            presure = ModulePacket.GetDWordFromByte(extBody, 0) / 10000
                        Case EnumGBExtInfoIDEnum.百分比重量信息
                            weight = ModulePacket.GetDWordFromByte(extBody, 0) / 10000
                        Case EnumGBExtInfoIDEnum.重量信息吨
                            ' Whole-ton weight: a 16-bit value with no scaling, overwriting any
                            ' weight stored by the percentage item.
                            weight = CType(ModulePacket.GetShortFromByteArray(extBody, 0), Decimal)
                        Case EnumGBExtInfoIDEnum.温度传感器数据
                            temp = ModulePacket.GetDWordFromByte(extBody, 0) / 10
                        Case EnumGBExtInfoIDEnum.电表
                            eMeter = GetInt32FromByteArray(extBody, 0) / 100
                        Case EnumGBExtInfoIDEnum.水表
                            wMeter = GetInt32FromByteArray(extBody, 0) / 100
                        ' Byte layout: load state, then one raw byte into AccX, two bytes through
                        ' GetTempNum into AccY and AccZ, and a fifth byte, also through
                        ' GetTempNum, into temp. The acceleration properties hold these values
                        ' rather than vibration data here.
                        Case EnumGBExtInfoIDEnum.空调信息扩展
                            Dim index As Integer = 0
                            Me.loadStatus = CType(extBody(index), EnumLoadOnState)
                            index = index + 1
                            AccX = extBody(index)
                            index = index + 1
                            AccY = NetLibrary.ModulePublicFunction.GetTempNum(extBody(index))
                            index = index + 1
                            AccZ = NetLibrary.ModulePublicFunction.GetTempNum(extBody(index))
                            index = index + 1
                            temp = CType(NetLibrary.ModulePublicFunction.GetTempNum(extBody(index)), Integer)

                        ' Two counters read at offsets 0 and 4 with GetULongFromByteB. The second
                        ' is stored in an Integer, so a value above Integer.MaxValue throws and
                        ' ends the parse.
                        Case EnumGBExtInfoIDEnum.人流量
                            Dim index As Integer = 0
                            Me.manCounter = ModulePacket.GetULongFromByteB(extBody, index)
                            index += 4
                            Me.womanCounter = ModulePacket.GetULongFromByteB(extBody, index)
               
                        ' MCC is 2 BCD bytes and the operator is 1 byte. LAC and cell ID each
                        ' follow as a length byte plus ASCII hex text. A bad field is swallowed by
                        ' the inner Try and leaves the earlier LocInfo untouched.
                        Case EnumGBExtInfoIDEnum.基站信息
                            Try
                                Dim newLocInfo As New ClassLocInfo
                                newLocInfo.CurrentTime = Now
                                With newLocInfo
                                    Dim index As Integer = 0
                                    .MCC = ModuleBCD.ConvertBcdToUInt(extBody, index, 2)
                                    index += 2
                                    .mnc = CType(extBody(index), EnumChinaTelcom)
                                    index += 1
                                    Dim subLength As Integer = extBody(index)
                                    index += 1
                                    ' The ASCII text is read as hexadecimal, so subLength 4 with
                                    ' text "1A2B" gives 6699.
                                    .ILocSub = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(extBody, index, subLength), 16)
                                    index += subLength

                                    Dim cellLength As Integer = extBody(index)
                                    index += 1
                                    .ILocCell = Convert.ToInt32(System.Text.Encoding.ASCII.GetString(extBody, index, cellLength), 16)
                                End With
                                ' The new object replaces LocInfo only after every field parsed,
                                ' so a failure never leaves a half-filled location.
                                Me.LocInfo = newLocInfo
                            Catch ex As Exception

                            End Try
                        Case EnumGBExtInfoIDEnum.PM25
                            Dim index As Integer = 0
                            pm25Nan = CType(ModulePacket.GetShortFromByteArray(extBody, index), Int16)
                            index += 2
                            pm25Nv = CType(ModulePacket.GetShortFromByteArray(extBody, index), Int16)
                            index += 2
                            pm25Third = CType(ModulePacket.GetShortFromByteArray(extBody, index), Int16)
                        Case EnumGBExtInfoIDEnum.湿度传感器数据
                            humidity = ModulePacket.GetDWordFromByte(extBody, 0) / 10
                        ' Only the status byte at offset 2 is inspected. Bits 0–1 give the SD1
                        ' state, bit 4 its full flag and bit 6 its lock label; bits 2–3, 5 and 7
                        ' do the same for SD2.
                        Case EnumGBExtInfoIDEnum.有为DVRSD卡检测
                            Dim sdList As New List(Of String)
                            sdList.Add("SD1")
                            ' For example, e = 15 hex gives "SD1 正常 满 SD2 正常" and sets sdCardFull.
                            Dim index = 2
                            Dim e = extBody(index)
                            ' For SD1, states 2 and 3 set sdCardFault, but state 0 only adds a
                            ' label.
                            If ((e >> 0) And 3) = 0 Then
                                sdList.Add("不存在")
                            End If
                            If ((e >> 0) And 3) = 1 Then
                                sdList.Add("正常")
                            End If
                            If ((e >> 0) And 3) = 2 Then
                                sdCardFault = True
                                sdList.Add("异常")
                            End If
                            If ((e >> 0) And 3) = 3 Then
                                sdCardFault = True
                                sdList.Add("录制")
                            End If
                            If ((e >> 4) And 1) <> 0 Then
                                sdCardFull = True
                                sdList.Add("满")
                            End If
                            If ((e >> 6) And 1) <> 0 Then
                                sdList.Add("开锁")
                            End If


                            sdList.Add("SD2")
                            ' For SD2, states 0, 2 and 3 all set sdCardFault.
                            If ((e >> 2) And 3) = 0 Then
                                sdCardFault = True
                                sdList.Add("不存在")
                            End If
                            If ((e >> 2) And 3) = 1 Then
                                sdList.Add("正常")

                            End If
                            If ((e >> 2) And 3) = 2 Then
                                sdCardFault = True
                                sdList.Add("异常")

                            End If
                            If ((e >> 2) And 3) = 3 Then
                                sdCardFault = True
                                sdList.Add("录制")
                            End If
                            If ((e >> 5) And 1) <> 0 Then
                                sdCardFull = True
                                sdList.Add("满")
                            End If
                            If ((e >> 7) And 1) <> 0 Then

                                sdList.Add("开锁")

                            End If
                            ' The description is rebuilt from scratch for each item, unlike the
                            ' two flags, which carry over.
                            sdDesc = String.Join(" ", sdList)
                        ' These I/O status bits are consumed by length but not stored.
                        Case EnumGBExtInfoIDEnum.IO状态位
                            
                        ' A count byte, then 8-byte records: 2 bytes MCC, 1 byte operator, 2 bytes
                        ' LAC, 2 bytes cell and 1 byte skipped. Each record overwrites the same
                        ' fields, so only the last record is kept. A count of 0 still replaces
                        ' LocInfo with an object that carries only the current time.
                        Case EnumGBExtInfoIDEnum.基站信息1
                            Try
                                Dim newLocInfo As New ClassLocInfo
                                With newLocInfo
                                    .CurrentTime = Now
                                    Dim index As Integer = 0
                                    Dim b = extBody(index)
                                    index += 1
                                    For i = 0 To b - 1
                                        .MCC = ModulePacket.GetShortFromByteArray(extBody, index)
                                        index += 2
                                        .mnc = CType(extBody(index), EnumChinaTelcom)
                                        index += 1
                                        .ILocSub = ModulePacket.GetShortFromByteArray(extBody, index)
                                        index += 2
                                        .ILocCell = ModulePacket.GetShortFromByteArray(extBody, index)
                                        index += 2
                                        index += 1
                                    Next
                                End With
                                Me.LocInfo = newLocInfo
                            Catch ex As Exception
                                ' The log entry includes this item, the received bytes and the
                                ' original frame in hex, to trace which device sent the bad
                                ' record.
                                ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("BatchPositionExt_locinfo,extBody:{0},recBytes:{1},oriData:{2}", BitConverter.ToString(extBody), BitConverter.ToString(recBytes), BitConverter.ToString(oriData)))
                            End Try
                        ' The body must start with the marker byte 230, followed by a length byte.
                        ' Only length 2 is decoded: a 16-bit value in hundredths, so 1234 becomes
                        ' 12.34.
                        Case EnumGBExtInfoIDEnum.neiDnl电量扩展
                            Dim index = 0
                            Dim eb = extBody(index)
                            index += 1
                            ' A different marker leaves the Select at once and stores nothing. The
                            ' outer walk continues with the next item.
                            If eb <> 230 Then
                                Exit Select
                            End If
                            Dim contentLength As Byte = extBody(index)
                            index += 1
                            Select Case contentLength
                                Case 2
                                    Dim v = ModulePacket.GetShortFromByteArray(extBody, index)
                                    index += 2

                                    Me.Voltage = v / 100
                            End Select
                        ' Same marker check as the voltage case. Length 10 holds a count followed
                        ' by the same 8-byte records as 基站信息1, with the last record kept; length
                        ' 11 and any other length store nothing.
                        Case EnumGBExtInfoIDEnum.neiDnl基站扩展
                            Dim index = 0
                            Dim eb = extBody(index)
                            index += 1
                            If eb <> 230 Then
                                Exit Select
                            End If
                            Dim contentLength As Byte = extBody(index)
                            index += 1
                            Select Case contentLength
                                Case 11
                                Case 10
                                    Try
                                        Dim newLocInfo As New ClassLocInfo()
                                        With newLocInfo
                                            .CurrentTime = Now

                                            Dim bs = extBody(index)
                                            index += 1
                                            ' The loop is bounded by the count byte inside the
                                            ' body, not by contentLength. A count larger than the
                                            ' body holds throws, and the inner catch logs it.
                                            For ci = 0 To bs - 1
                                                .MCC = ModulePacket.GetShortFromByteArray(extBody, index)
                                                index += 2
                                                .mnc = CType(extBody(index), EnumChinaTelcom)
                                                index += 1
                                                .ILocSub = ModulePacket.GetShortFromByteArray(extBody, index)
                                                index += 2
                                                .ILocCell = ModulePacket.GetShortFromByteArray(extBody, index)
                                                index += 2

                                                index += 1
                                            Next
                                        End With
                                        Me.LocInfo = newLocInfo
                                    Catch ex As Exception
                                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "neiDnl扩展" & BitConverter.ToString(extBody))
                                    End Try

                            End Select

                        ' These sensor cases keep the body exactly as received. Each property
                        ' refers to the extBody array created for that item, not a copy.
                        Case EnumGBExtInfoIDEnum.氨气传感器数据
                            Me.vocData = extBody
                        Case EnumGBExtInfoIDEnum.灯光
                            Me.lightData = extBody
                        Case EnumGBExtInfoIDEnum.硫化氢传感数据
                            Me.hsData = extBody
                        Case EnumGBExtInfoIDEnum.开关量传感器数据
                            Me.ocSensorData = extBody
                        Case EnumGBExtInfoIDEnum.多路地面湿度传感器数据
                            Me.multiHumidityQt = extBody
                        Case EnumGBExtInfoIDEnum.多路温度传感器数据
                            Me.multiTemp = extBody
                        Case EnumGBExtInfoIDEnum.多路湿度传感器数据
                            Me.multiHumidity = extBody
                        ' The first 4 bytes are skipped, and the rest is read as a decimal string
                        ' multiplied by 10, so "12.5" becomes 125. Empty or non-numeric text
                        ' stores 0.
                        Case EnumGBExtInfoIDEnum.BSJ油量
                     
                            Dim index = 0
                            index += 4
                            Dim oilStr As String = ModuleString.GetStringFromByteArray(extBody, extBody.Length - index, index)
                            If oilStr.Length > 0 And IsNumeric(oilStr) Then
                                Me.POil = CDbl(oilStr) * 10
                            Else
                                Me.POil = 0
                            End If

                        ' This signal-status item is consumed by length with nothing stored.
                        ' Unlisted IDs behave the same way.
                        Case EnumGBExtInfoIDEnum.扩展车辆信号状态位
                    End Select
                End If
                 
            End While

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Decodes a 12-bit two's-complement reading to a value in the range -8 to just under 8. The
    ''' low 12 bits are kept and bit 11 marks a negative value, which becomes its 4096-complement.
    ''' For example, 0FFF hex gives -1/2048*8 = -0.00390625, 0800 hex gives -8, and 07FF hex gives
    ''' 7.99609375.
    ''' </summary>
    Private Function GetAccNum(ByVal extBody As Byte(), ByVal i As Integer) As Double
        Dim a As Integer = ModulePacket.GetShortFromByteArray(extBody, i)
        ' Masking to 12 bits discards the upper four bits of the 16-bit slot, whatever they hold.
        a = a And &HFFF
        If IIf((a >> 11 And 1) = 0, 1, -1) < 0 Then
            Dim b As Short
            b = 4096 - a
            a = CShort(-b)
        End If
        ' Dividing by 2048 maps the 12-bit range to -1..1, and the factor of 8 scales it to -8..8.
        Return a / 2048 * 8
    End Function

    ''' <summary>
    ''' Queues one extension item built from an ID, a length and an integer value. How the value
    ''' becomes bytes is decided by ClassExtPositionInfoMsg.
    ''' </summary>
    Public Sub Add(ByVal msgId As EnumGBExtInfoIDEnum, ByVal len As Integer, ByVal msg As Integer)
        Try
            Dim msgItem As New ClassExtPositionInfoMsg(msgId, len, msg)
            extInfoList.Add(msgItem)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "add1")
        End Try

    End Sub

    ''' <summary>
    ''' Appends an already built item. Any exception is logged and the item is skipped without
    ''' telling the caller.
    ''' </summary>
    Public Sub Add(ByVal ei As ClassExtPositionInfoMsg)
        Try
            extInfoList.Add(ei)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "add2")
        End Try

    End Sub

    ''' <summary>
    ''' The three AddExtPositionMsg overloads wrap alert details as queued items. The ID is set from
    ''' the argument type and the length is taken from the serialized body. Calling more than one
    ''' overload adds more than one item, in call order.
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal overSpeedAlert As ClassGBOverSpeedExtInfo)
        Try
            Dim gpi As New ClassExtPositionInfoMsg

            gpi.ExtInfoID = EnumGBExtInfoIDEnum.超速报警附加信息

            gpi.ExtInfoBody = overSpeedAlert.ToBytes
            ' The length always matches the body actually produced, so ToBytes never has to
            ' recompute it.
            gpi.ExtInfoLength = gpi.ExtInfoBody.Length
            Add(gpi)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg")
        End Try

    End Sub

    ''' <summary>
    ''' Queued under the region/route alert ID. A null argument throws on ToBytes, and the catch
    ''' logs it with nothing queued.
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal rRA As ClassGBRegionRoadAlertExt)
        Try
            Dim gpi As New ClassExtPositionInfoMsg
            gpi.ExtInfoID = EnumGBExtInfoIDEnum.进出区域_路线报警附加信息
            gpi.ExtInfoBody = rRA.ToBytes
            gpi.ExtInfoLength = gpi.ExtInfoBody.Length

            Add(gpi)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg1")
        End Try

    End Sub

    ''' <summary>
    ''' Queued under the road-section drive-time ID, with the same error handling as the other
    ''' overloads.
    ''' </summary>
    Public Sub AddExtPositionMsg(ByVal driverTime As ClassGBRoadDriveTimeExt)
        Try
            Dim gpi As New ClassExtPositionInfoMsg

            gpi.ExtInfoID = EnumGBExtInfoIDEnum.路段行驶时间不足或过长附加信息
            gpi.ExtInfoBody = driverTime.ToBytes
            gpi.ExtInfoLength = gpi.ExtInfoBody.Length
            Add(gpi)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "AddExtPositionMsg2")
        End Try

    End Sub

    ''' <summary>
    ''' Set only by the SD card item; see the note on the backing field.
    ''' </summary>
    Public Property sdCardFull As Boolean
        Get
            Return sdCardFullValue
        End Get
        Set(value As Boolean)
            sdCardFullValue = value
        End Set
    End Property

    Public Property sdCardFault As Boolean
        Get
            Return sdCardFaultValue
        End Get
        Set(value As Boolean)
            sdCardFaultValue = value
        End Set
    End Property

    Public Property sdDesc As String
        Get
            Return sdDescValue
        End Get
        Set(value As String)
            sdDescValue = value
        End Set
    End Property

    '加速度
    Public Property AccZ As Double
        Get
            Return accZValue
        End Get
        Set(value As Double)
            accZValue = value
        End Set
    End Property

    Public Property AccY As Double
        Get
            Return accYValue
        End Get
        Set(value As Double)
            accYValue = value
        End Set
    End Property

    Public Property AccX As Double
        Get
            Return accXValue
        End Get
        Set(value As Double)
            accXValue = value
        End Set
    End Property

    '异味
    Public Property vocData As Byte()
        Get
            Return vocDataValue
        End Get
        Set(value As Byte())
            vocDataValue = value
        End Set
    End Property

    '灯光状态
    Public Property lightData As Byte()
        Get
            Return lightDataValue
        End Get
        Set(value As Byte())
            lightDataValue = value
        End Set
    End Property

    '硫化氢传感数据
    Public Property hsData As Byte()
        Get
            Return hsDataValue
        End Get
        Set(value As Byte())
            hsDataValue = value
        End Set
    End Property

    '开关量
    Public Property ocSensorData As Byte()
        Get
            Return ocSensorDataValue
        End Get
        Set(value As Byte())
            ocSensorDataValue = value
        End Set
    End Property

    Public Property multiHumidityQt As Byte()
        Get
            Return multiHumidityQtValue
        End Get
        Set(value As Byte())
            multiHumidityQtValue = value
        End Set
    End Property

    Public Property multiTemp As Byte()
        Get
            Return multiTempValue
        End Get
        Set(value As Byte())
            multiTempValue = value
        End Set
    End Property

    Public Property multiHumidity As Byte()
        Get
            Return multiHumidityValue
        End Get
        Set(value As Byte())
            multiHumidityValue = value
        End Set
    End Property

    Public Property pm25Nan As Int16
        Get
            Return pm25NanValue
        End Get
        Set(value As Int16)
            pm25NanValue = value
        End Set
    End Property

    Public Property pm25Nv As Int16
        Get
            Return pm25NvValue
        End Get
        Set(value As Int16)
            pm25NvValue = value
        End Set
    End Property

    Public Property pm25Third As Int16
        Get
            Return pm25ThirdValue
        End Get
        Set(value As Int16)
            pm25ThirdValue = value
        End Set
    End Property

    Public Property wMeter As Decimal
        Get
            Return wMeterValue
        End Get
        Set(value As Decimal)
            wMeterValue = value
        End Set
    End Property

    Public Property eMeter As Decimal
        Get
            Return eMeterValue
        End Get
        Set(value As Decimal)
            eMeterValue = value
        End Set
    End Property

    Public Property weight As Decimal
        Get
            Return weightValue
        End Get
        Set(value As Decimal)
            weightValue = value
        End Set
    End Property

    Public Property Ad2 As Decimal
        Get
            Return weightAd2Value
        End Get
        Set(value As Decimal)
            weightAd2Value = value
        End Set
    End Property

    Public Property Ad1 As Decimal
        Get
            Return weightAd1Value
        End Get
        Set(value As Decimal)
            weightAd1Value = value
        End Set
    End Property

    Public Property presure As String
        Get
            Return presureValue
        End Get
        Set(value As String)
            presureValue = value
        End Set
    End Property

    Public Property Voltage As Double
        Get
            Return voltageValue
        End Get
        Set(value As Double)
            voltageValue = value
        End Set
    End Property

    Public Property POil As Double
        Get
            Return pOilValue
        End Get
        Set(value As Double)
            pOilValue = value
        End Set
    End Property

    Public Property OOil As Double
        Get
            Return oOilValue
        End Get
        Set(value As Double)
            oOilValue = value
        End Set
    End Property

    Public Property hoil As Double
        Get
            Return hoilValue
        End Get
        Set(value As Double)
            hoilValue = value
        End Set
    End Property

    Public Property womanCounter As Integer
        Get
            Return womanCounterValue
        End Get
        Set(value As Integer)
            womanCounterValue = value
        End Set
    End Property

    Public Property manCounter As ULong
        Get
            Return manCounterValue
        End Get
        Set(value As ULong)
            manCounterValue = value
        End Set
    End Property

    Public Property vMile As Double
        Get
            Return vmileValue
        End Get
        Set(value As Double)
            vmileValue = value
        End Set
    End Property

    ''' <summary>
    ''' UInt16 target: Decimal or Double values assigned by the parsers are rounded to a whole
    ''' number, and values outside 0..65535 throw OverflowException.
    ''' </summary>
    Public Property VOil As UInt16
        Get
            Return voilValue
        End Get
        Set(value As UInt16)
            voilValue = value
        End Set
    End Property

    Public Property VSpeed As UInt16
        Get
            Return vSpeedValue
        End Get
        Set(value As UInt16)
            vSpeedValue = value
        End Set
    End Property

    Public Property OverSpeedExtendInfo As ClassGBOverSpeedExtInfo
        Get
            Return OverSpeedExtendInfoValue
        End Get
        Set(value As ClassGBOverSpeedExtInfo)
            OverSpeedExtendInfoValue = value
        End Set
    End Property

    Public Property RegionRoadAlert As ClassGBRegionRoadAlertExt
        Get
            Return regionRoadAlertValue
        End Get
        Set(value As ClassGBRegionRoadAlertExt)
            regionRoadAlertValue = value
        End Set
    End Property

    Public Property RoadDriveTimeAlert As ClassGBRoadDriveTimeExt
        Get
            Return roadDriveTimeAlertValue
        End Get
        Set(value As ClassGBRoadDriveTimeExt)
            roadDriveTimeAlertValue = value
        End Set
    End Property

    ''' <summary>
    ''' Replaced as a whole by the cell-tower cases, and only after a full record has been decoded.
    ''' </summary>
    Public Property LocInfo As ClassLocInfo
        Get
            Return locInfoValue
        End Get
        Set(value As ClassLocInfo)
            locInfoValue = value
        End Set
    End Property

    ''' <summary>
    ''' Text property fed by several temperature cases. Whichever item is parsed last decides its
    ''' value.
    ''' </summary>
    Public Property temp As String
        Get
            Return tempValue
        End Get
        Set(value As String)
            tempValue = value
        End Set
    End Property

    Public Property humidity As Decimal
        Get
            Return humidityValue
        End Get
        Set(value As Decimal)
            humidityValue = value
        End Set
    End Property

    Public Property videoAlert As ClassGBVideoAlert
        Get
            Return videoAlertValue
        End Get
        Set(value As ClassGBVideoAlert)
            videoAlertValue = value
        End Set
    End Property

    Public Property videoLostAlert As String
        Get
            Return videoLostAlertValue
        End Get
        Set(value As String)
            videoLostAlertValue = value
        End Set
    End Property

    Public Property videoMaskAlert As String
        Get
            Return videoMaskAlertValue
        End Get
        Set(value As String)
            videoMaskAlertValue = value
        End Set
    End Property

    Public Property videoMemoryFaultAlert As String
        Get
            Return videoMemoryFaultAlertValue
        End Get
        Set(value As String)
            videoMemoryFaultAlertValue = value
        End Set
    End Property

    Public Property abnormalDriveAlert As String
        Get
            Return abnormalDriveAlertValue
        End Get
        Set(value As String)
            abnormalDriveAlertValue = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the live list. Callers that add to or clear it change the object's own alarm state.
    ''' </summary>
    Public Property extAlertList As List(Of EnumGBAlarm)
        Get
            Return extAlertListValue
        End Get
        Set(value As List(Of EnumGBAlarm))
            extAlertListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Comma-joined summary of the header and the main extension values, in the fixed order written
    ''' here. Any nested object that is Nothing would throw on its ToString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return AlertFlag.ToString & "," & Angle & "," & DateBCD & "," & Elevation & "," & Lat & "," & Lng & "," & SimCard & _
            "," & Speed & "," & Status.ToString & "," & OverSpeedExtendInfo.ToString & "," & RegionRoadAlert.ToString & "," & RoadDriveTimeAlert.ToString & _
            "," & RoadDriveTimeAlert.ToString & "," & vMile & "," & VOil & "," & VSpeed & "," & POil & "," & Voltage & "," & presure & "," & weight & "," & AccX & "," & AccY & "," & AccZ & "," & OOil & "," & hoil
    End Function

    ''' <summary>
    ''' Sets the text properties and three of the byte arrays to empty values, so consumers such as
    ''' ToString see empty strings instead of Nothing for the video, driving and SD fields.
    ''' </summary>
    Public Sub New()
        videoLostAlert = ""
        videoMaskAlert = ""
        abnormalDriveAlert = ""
        videoMemoryFaultAlert = ""
        hsData = New Byte() {}
        vocData = New Byte() {}
        ocSensorData = New Byte() {}
        sdDesc = ""
    End Sub
End Class
End Namespace
