Imports NetLibrary
Imports CommonDll
Imports System.IO
Imports System.Text
Imports WindowsControlLibrary.GaoDe

Namespace Voice
    ''' <summary>
    ''' Server-side handler for the taxi-call UDP protocol. Raw datagrams enter through BatchRec.
    ''' The splitter then raises RecEntirePacket once per complete frame, and
    ''' packetManager_RecEntirePacket decodes the common header and dispatches on the command byte.
    ''' The commands cover position, multimedia, call, grab, pickup, trip-end, cancel, rating and
    ''' relay. No socket is touched here: every outgoing frame is built by Escape and handed to the
    ''' host through NeedSendToTerminal with the target address. Call state is held per company in
    ''' companyManager, terminal addresses in tm, and frames still awaiting a reply in sendCmdList.
    ''' </summary>
    Public Class ClassTaxiNetCallServer
        ''' <summary>
        ''' Fixed identifier returned by platFormImei; nothing in this class changes it after
        ''' construction.
        ''' </summary>
        Private platFormImeiValue As String = "999999999999"

        Public ReadOnly Property platFormImei() As String
            Get
                platFormImei = platFormImeiValue
            End Get
        End Property

        Private tempGroupManager As ClassTempGroupManager = New ClassTempGroupManager()
        ''' <summary>
        ''' Used only by the temp-group change handler, to list the vehicles that belong to the
        ''' group ID carried in the packet.
        ''' </summary>
        Private tempGroupIngManager As ClassTempGroupingManager = New ClassTempGroupingManager

        ''' <summary>
        ''' Receives one running record per finished trip in the trip-end handler. BatchPingJia
        ''' later updates the matching record with the passenger's rating.
        ''' </summary>
        Private taxiRunningInfoManager As ClassTaxiRunningInfoManager = New ClassTaxiRunningInfoManager
        ''' <summary>
        ''' Fee settings looked up by the vehicle's terminal ID when a driver ends a trip; without
        ''' them the trip is billed at 0.
        ''' </summary>
        Private taxiFeeSetManager As ClassTaxiFeeSetManager = New ClassTaxiFeeSetManager
        ''' <summary>
        ''' Source of the stored position fixes between a call's start and end times, from which the
        ''' billed distance is computed.
        ''' </summary>
        Private planetManager As ClassPlanetDataManager = New ClassPlanetDataManager(10)
        ''' <summary>
        ''' Store for the per-trip route record written on a thread-pool thread by
        ''' BatchWriteHistoryData.
        ''' </summary>
        Private historyRoadInfoManager As ClassHistoryRoadInfoManager = New ClassHistoryRoadInfoManager
        ''' <summary>
        ''' Two-byte frame start marker. Escape copies it to offset 0 of every outgoing frame, and
        ''' the splitter receives the same array, so incoming and outgoing frames share one marker.
        ''' </summary>
        Private headBytes() As Byte = {125, 125}
        ''' <summary>
        ''' Two-byte frame end marker written as the last two bytes by Escape. Together with the
        ''' single byte before it, it forms the 3-byte trailer that body-length calculations
        ''' subtract, as in Length - i - 3.
        ''' </summary>
        Private endBytes() As Byte = {126, 126}
        ''' <summary>
        ''' Vehicle cache, queried by terminal ID for every incoming packet and by plate number at
        ''' trip end and rating.
        ''' </summary>
        Private vehicleInfoManager As ClassVehicleInfoManager = New ClassVehicleInfoManager

        ''' <summary>
        ''' Splitter that reassembles frames between headBytes and endBytes. Its RecEntirePacket and
        ''' RecEntirePacketLog events are handled by the two packetManager_ handlers in this class.
        ''' </summary>
        Dim WithEvents packetManager As ClassBatchEntirePacket = New ClassBatchEntirePacket(Me.headBytes, Me.endBytes)
        ''' <summary>
        ''' File under the application base directory used by SaveCmdHash and ReadCmdHash to persist
        ''' sendCmdList across restarts.
        ''' </summary>
        Dim cmdHashFile As String = AppDomain.CurrentDomain.BaseDirectory & "\udpCmd.mem"

        ''' <summary>
        ''' Set from the constructor; only gates the extra log lines written around the
        ''' driver-address lookup in the grab handler.
        ''' </summary>
        Dim writeLog As Boolean
        ''' <summary>
        ''' Blacklist keyed by phone number. BatchCallMsgAdd refuses any call whose callPhone has an
        ''' entry here, returning -3.
        ''' </summary>
        Private blackPhoneHash As New ClassHashtableHelper(Of ClassTaxiCallPhoneBlack)()

        ''' <summary>
        ''' Re-queries the vehicle for a terminal ID and discards the result. It differs from the
        ''' per-packet lookup only by passing True as the third argument, so its effect is whatever
        ''' that lookup does to the cache.
        ''' </summary>
        Public Sub ReinitVehicle(ByVal tid As String)
            vehicleInfoManager.GetVehicleInfoByTid(tid, _databaseStr, True, False, -1)
        End Sub

        ''' <summary>
        ''' Replaces the whole blacklist with clones of the given entries, keyed by tel. A Nothing
        ''' list leaves the current blacklist untouched, while an empty list clears it.
        ''' </summary>
        Public Sub SetBlackPhoneList(ByVal bpl As List(Of ClassTaxiCallPhoneBlack))
            If bpl IsNot Nothing Then
                blackPhoneHash.Clear()
                For Each bp As ClassTaxiCallPhoneBlack In bpl
                    blackPhoneHash.Add(bp.tel, bp.Clone, 0)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Default instance that SetZipCodeManager may replace. The grab handler uses it to shorten
        ''' the driver's reverse-geocoded address before raising RecDriverAckOrder.
        ''' </summary>
        Private zipCodeManager As New ClassZipCodeManager
        ''' <summary>
        ''' Has no default. It must be supplied through SettaxiCompanyInfoManager or
        ''' SetZipCodeManager before any call or grab packet arrives, since those paths dereference
        ''' it without a check.
        ''' </summary>
        Private taxiCompanyInfoManager As ClassTaxiCompanyInfoManager
        Private taxiCallMsgManager As New ClassTaxiCallMsgManager
        ''' <summary>
        ''' Has no default. It must be supplied before any packet that looks up a driver arrives,
        ''' including position uploads from Android devices.
        ''' </summary>
        Private taxiCallUserManager As ClassTaxiCallUserinfoManager
        ''' <summary>
        ''' The Object parameter is converted on assignment, so a value that is not a
        ''' ClassTaxiCompanyInfoManager throws InvalidCastException here rather than later.
        ''' </summary>
        Public Sub SettaxiCompanyInfoManager(_taxiCompanyInfoManager As Object)
            Me.taxiCompanyInfoManager = _taxiCompanyInfoManager
        End Sub

        ''' <summary>
        ''' Supplies the address compactor, company-info lookup and driver lookup in one call; the
        ''' host can use this instead of the two single setters.
        ''' </summary>
        Public Sub SetZipCodeManager(ByVal _zipCodeManager As ClassZipCodeManager, ByVal _taxiCompanyInfoManager As ClassTaxiCompanyInfoManager,
                                     ByVal _taxiCallUserManager As ClassTaxiCallUserinfoManager)
            Me.zipCodeManager = _zipCodeManager
            Me.taxiCompanyInfoManager = _taxiCompanyInfoManager
            Me.taxiCallUserManager = _taxiCallUserManager
        End Sub

        Public Sub SettaxiCallUserManager(ByVal _taxiCallUserManager As ClassTaxiCallUserinfoManager)
            Me.taxiCallUserManager = _taxiCallUserManager
        End Sub

        ''' <summary>
        ''' Passed unchanged as the database argument to every manager lookup, insert and update in
        ''' this class.
        ''' </summary>
        Private _databaseStr As String = ""
        ''' <summary>
        ''' Selects the fee formula in the trip-end handler. 普通用户 uses start price plus per-distance
        ''' price; 七台河用户 uses the tiered rules; any other value bills 0.
        ''' </summary>
        Private _userLocationNum As EnumUserLocationNum = EnumUserLocationNum.普通用户
        ''' <summary>
        ''' Key passed to the GaoDe reverse-address lookup made when a driver wins a grab.
        ''' </summary>
        Private _gaoDeKey As String = ""
        Private _serialNo As Integer = 0
        ''' <summary>
        ''' Guards _serialNo so concurrent senders never read a half-updated counter or the same
        ''' wrap point twice.
        ''' </summary>
        Private ReadOnly _serialNoLock As New Object
        ''' <summary>
        ''' Passed to GetPlanetDataByVehicleSn to choose how stored positions are read for trip
        ''' distance.
        ''' </summary>
        Private _tableStoreType As EnumTableStoreType
        ''' <summary>
        ''' Only stores settings; the company-info and driver managers must still be supplied
        ''' through the setters before packets are processed.
        ''' </summary>
        Public Sub New(ByVal writeFile As Boolean, ByVal dbStr As String, ByVal gaoDeKey As String, ByVal userLocationNum As EnumUserLocationNum, ByVal tableStoreType As EnumTableStoreType)
            writeLog = writeFile
            _databaseStr = dbStr
            _userLocationNum = userLocationNum
            _gaoDeKey = gaoDeKey
            _tableStoreType = tableStoreType
        End Sub

        ''' <summary>
        ''' Returns the next outgoing frame serial under the lock. Starting from 0, the first call
        ''' returns 1; at 65530 the next call returns 65531, and the call after that resets to 0.
        ''' The sequence therefore cycles 1..65531 then 0 and stays inside UInt16.
        ''' </summary>
        Public Function GetSerialNo() As UInt16
            SyncLock _serialNoLock
                If _serialNo > 65530 Then
                    _serialNo = 0
                Else
                    Threading.Interlocked.Add(_serialNo, 1)
                End If
                GetSerialNo = _serialNo
            End SyncLock
        End Function

        ''' <summary>
        ''' Entry point for raw datagram bytes. The packet handler casts the event sender to
        ''' UdpClientStateObject, so the state object passed here is what gives replies their remote
        ''' IP and port. Splitter exceptions are logged with the bytes in hex and not rethrown.
        ''' </summary>
        Public Sub BatchRec(ByVal recBytes() As Byte, ByVal ar As UdpClientStateObject)
            Try
                packetManager.BatchEntirePacket(recBytes, ar)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchRec:" & BitConverter.ToString(recBytes))
            End Try
        End Sub

        ''' <summary>
        ''' Raised for 数据转发 packets. It carries the destination string, the inner payload, and
        ''' transEntireData: everything from the transfer-type byte up to the 3-byte trailer.
        ''' SendTransData can forward that last part unchanged.
        ''' </summary>
        Public Event RecDataTrans(ByVal sender As Object, ByVal dataTransType As EnumDataTransType,
                                  ByVal dstObj As String, ByVal transData() As Byte, ByVal transEntireData() As Byte,
                                  ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
        ''' <summary>
        ''' Raised for client replies to server-initiated commands. ackSerialNo is the serial the
        ''' client echoes, which is the key RemoveCmdBySerialNo expects for clearing the stored
        ''' frame.
        ''' </summary>
        Public Event RecClientAck(ByVal sender As Object, ByVal cmd As EnumAppUdpCmd, ByVal ackSerialNo As UInt16,
                                  ByVal recAUB As ClassAppCommBasic)

        ''' <summary>
        ''' Same as RecClientAck but for the driver's receipt of a new call; aucm is the company's
        ''' call message for the echoed callIndex and is Nothing if that call is no longer held.
        ''' </summary>
        Public Event RecClientRecMsgAck(ByVal sender As Object, ByVal cmd As EnumAppUdpCmd, ByVal ackSerialNo As UInt16,
                                  ByVal recAUB As ClassAppCommBasic, ByVal aucm As ClassAndroidUdpClientCallMsg)

        Public Event RecTempGroupChangeEvent(ByVal sender As Object, ByVal tempGroupID As Integer, ByVal tempGroupName As String, ByVal oprState As EnumDatabaseOprState, ByVal oprMan As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal oriTid As String)
        Public Event RecMultimedia(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal recAUB As ClassAppCommBasic)
        Public Event RecMultimediaGroup(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal groupStr As String, ByVal recAUB As ClassAppCommBasic, ByVal srcObjId As String)
        Public Event RecMultimediaUser(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal multiFlag As String, ByVal mt As EnumMultiMediaType, ByVal groupStr As String, ByVal recAUB As ClassAppCommBasic, ByVal srcObjId As String)
        ''' <summary>
        ''' For plain uploads dstObj is empty and dstType is 无. For group or user uploads it carries
        ''' the group name or target terminal with 转发给分组 or 转发给用户. vehicleSn is -1 when the terminal
        ''' has no vehicle record.
        ''' </summary>
        Public Event RecPosition(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal recAUB As ClassAppCommBasic, ByVal dstObj As String, ByVal dstType As EnumDataTransType, ByVal vehicleSN As Integer)
        ''' <summary>
        ''' result and callIndex report the outcome of BatchCallMsgAdd: the new call index with
        ''' success, or -2 with 当地无服务 or 失败_已禁用.
        ''' </summary>
        Public Event RecTaxiCallMsg(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal callMsg As ClassTaxiCallMsg, ByVal callInfoBytes() As Byte, ByVal result As EnumTaxiCallAckResult, ByVal callIndex As Integer, ByVal deviceType As EnumAccessDeviceType, ByVal isNeedInsert As Boolean)
        Public Event RecDriverAckOrder(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal callIndex As UInt16, ByVal result As EnumTaxiCallAckResult, ByVal ackVno As String, ByVal auccm As ClassAndroidUdpClientCallMsg, ByVal deviceType As EnumAccessDeviceType, ByVal driverAddr As String, ByVal driverInfo As ClassTaxiCallUserinfo, ByVal taxiCompanyInfo As ClassTaxiCompanyInfo)
        ''' <summary>
        ''' Raised before a grab is granted, only for calls whose callSrc is CS客户端; a handler that
        ''' sets isAckedByOther to True makes this grab fail with 失败_订单已被抢.
        ''' </summary>
        Public Event RecDriverAckOrderBef(ByVal sender As Object, ByVal pos As ClassSendMsg, ByVal callIndex As UInt16, ByVal result As EnumTaxiCallAckResult, ByVal auccm As ClassAndroidUdpClientCallMsg, ByVal deviceType As EnumAccessDeviceType, ByVal driverInfo As ClassTaxiCallUserinfo, ByVal taxiCompanyInfo As ClassTaxiCompanyInfo, ByRef isAckedByOther As Boolean)

        ''' <summary>
        ''' Raised by the driver-cancel handler for every outcome, including unknown driver or
        ''' company, with the result the driver was sent.
        ''' </summary>
        Public Event RecDriverCancelOrder(ByVal sender As Object, ByVal callIndex As UInt16, ByVal cancelReason As EnumCancelReason, ByVal companyId As String, ByVal auucm As ClassAndroidUdpClientCallMsg, ByVal result As EnumTaxiCallAckResult, ByVal deviceType As EnumAccessDeviceType)
        ''' <summary>
        ''' Raised by BatchUserCancel whenever no exception occurs, with success as the result even
        ''' when no call matched.
        ''' </summary>
        Public Event RecPassengerCancelOrder(ByVal sender As Object, ByVal callIndex As UInt16, ByVal cancelReason As EnumCancelReason, ByVal companyId As String, ByVal auucm As ClassAndroidUdpClientCallMsg, ByVal result As EnumTaxiCallAckResult, ByVal deviceType As EnumAccessDeviceType)
        '记录已发出的命令，如果在规定时间内不应答，就要重发
        Private sendCmdList As New ClassHashtableHelper(Of Hashtable)
        ''' <summary>
        ''' Login registry that maps a terminal ID to its last IP and port; all tid-addressed sends
        ''' resolve their destination here.
        ''' </summary>
        Dim tm As New ClassTerminalLoginInfoManager(10)
        Public Function GetTm() As ClassTerminalLoginInfoManager
            Return tm
        End Function
        ''' <summary>
        ''' Holds per-company call and driver-position state; its NeedSendTimeOutEvent is handled
        ''' below to tell the passenger a call timed out.
        ''' </summary>
        Public WithEvents companyManager As New ClassAndroidUdpCompanyManager
        ''' <summary>
        ''' Raised for every outgoing frame. Most senders pass the frame as both sender and
        ''' sendBytes. The resend at the end of the packet handler passes the stored entry value,
        ''' the frame saved by SendCommandToTer, for both.
        ''' </summary>
        Public Event NeedSendToTerminal(ByVal sender As Object, ByVal ip As String, ByVal port As Integer, ByVal sendBytes() As Byte)

        Public Sub SaveCompanyHash()
            Me.companyManager.SaveHash()
        End Sub

        Public Sub ReadCompanyHash()
            Me.companyManager.ReadHash()
        End Sub
        ''' <summary>
        ''' Builds a report whose first line is the count from tm, followed by one line per
        ''' logged-in terminal ID, each ending with a comma.
        ''' </summary>
        Public Function GetLoginTerminalList() As String
            Dim sb As New StringBuilder
            sb.AppendLine("共计:" & tm.GetTerminalCount)
            For Each ti As ClassTerminalLoginInfo In tm.GetTerminalList
                sb.AppendLine(String.Format("{0},", ti.terminalID))
            Next
            Return sb.ToString
        End Function
        ''' <summary>
        ''' Reads the fixed 24-byte position block at i and leaves i just past it, because i is
        ''' ByRef. The block holds a 7-byte BCD date, 4-byte BCD longitude and latitude scaled by
        ''' 100000, 2-byte BCD speed scaled by 10, a 2-byte altitude, a validity byte, a 2-byte
        ''' angle, a load byte and a voltage byte scaled by 100. For example, BCD digits 12345678
        ''' become 123.45678. On any exception it logs and returns Nothing.
        ''' </summary>
        Public Function BatchPosition(ByRef i As Integer, ByVal tidIMEI As String, ByVal entirePacket() As Byte, ByVal ip As String,
                                      ByVal port As Integer) As ClassSendMsg
            Try
                Dim sm As New ClassSendMsg
                With sm
                    .MyTerminalID = tidIMEI
                    .SystemTime = Now
                    .MyRecDate = GetDateFromBCDStr(entirePacket, i)
                    i = i + 7
                    '定位数据
                    .MyRecLongtitude = GetBCDStr(entirePacket, 4, i) / 100000
                    i = i + 4
                    .MyRecLatitude = GetBCDStr(entirePacket, 4, i) / 100000
                    i = i + 4
                    ' Speed digits are tenths, so BCD 0456 becomes 45.6.
                    .MyRecSpeed = GetBCDStr(entirePacket, 2, i) / 10
                    i = i + 2
                    '海拔
                    .altitude = GetShortFromByteArray(entirePacket, i)
                    i = i + 2
                    '是否有有效的gps信息
                    .IsValideGpsInfo = entirePacket(i)
                    i = i + 1
                    '角度
                    Dim recAngel As Int16 = GetShortFromByteArray(entirePacket, i)
                    ' A negative signed angle is stored as 0 so downstream code only sees
                    ' non-negative headings.
                    If recAngel < 0 Then
                        .MyRecAngel = 0
                    Else
                        .MyRecAngel = recAngel
                    End If
                    i = i + 2
                    '重车空车
                    .IsLoadOn = entirePacket(i)
                    ' The sender's current address is stored on the message so later replies can
                    ' target it.
                    .MyRemoteHostIP = ip
                    .MyRemotePort = port

                    '电压
                    i = i + 1
                    ' Voltage arrives as one byte in hundredths; 230 becomes 2.3, and the largest
                    ' possible value is 2.55.
                    .voltage = entirePacket(i) / 100
                    i = i + 1
                    ' Marks the message as an interval position report with no sequence, the same
                    ' for every packet type that embeds this block.
                    .MySendInfoSeq = 0
                    .MyProtocolNo = AckInfo.RecIntervalPosition
                End With
                ' This is the only call in this class that refreshes tm, so every packet with a
                ' position block re-registers the terminal's IP and port. That registration is
                ' what SendCommandToTer, SendCallMsgToDriver and SendCommandToTerDirect later rely
                ' on to reach it.
                Me.tm.UpDateVehicle(tidIMEI, ip, port, Nothing, sm.IsValideGpsInfo, EnumTerminalLoginMode.Gps定位, sm.MyRecLongtitude, sm.MyRecLatitude, sm.MyRecAngel, sm.MyRecSpeed, "")
                Return sm
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPosition")
            End Try
            BatchPosition = Nothing
        End Function

        ''' <summary>
        ''' Re-queries the driver record for a phone with True as the third argument, in contrast to
        ''' the per-packet lookups, and discards the result.
        ''' </summary>
        Public Sub UpdateTaxiCallUserDriverInfo(ByVal phone As String)
            taxiCallUserManager.GetDriverInfoByPhone(phone, _databaseStr, True)
        End Sub

        ''' <summary>
        ''' Drops the cached driver record for a phone so the next lookup goes back to its source.
        ''' </summary>
        Public Sub RemoveTaxiCallUserDriverInfo(ByVal phone As String)
            taxiCallUserManager.RemovePhone(phone)
        End Sub

        '所有客户端最先调用的方法
        Private Sub packetManager_RecEntirePacket(ByVal sender As Object, ByVal entirePacket() As Byte) Handles packetManager.RecEntirePacket
            ' Handles one complete frame. The header read below mirrors Escape: head marker,
            ' 2-byte serial, command, user type, device type, terminal-ID length, ASCII terminal
            ' ID, 2-byte body length. For an 11-byte terminal ID the body starts at offset 21.
            ' Each Select branch then parses its own body from i. A Return inside a branch leaves
            ' the handler, so the pending-command resend at the end does not run for that packet.
            Try
                ' The splitter reports the UDP state object as sender, which is where the reply
                ' address comes from.
                Dim u As UdpClientStateObject = sender
                Dim ip As String = u.RemoteIp
                Dim port As Integer = u.RemotePort
                ' Skips the two head-marker bytes.
                Dim i As Integer = 2
                ' The client's serial, echoed in every reply so the client can match it to its
                ' request.
                Dim serialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                i = i + 2
                Dim cmd As EnumAppUdpCmd = entirePacket(i)
                i = i + 1
                Dim cuserType As EnumClientUserType = entirePacket(i)
                i = i + 1
                Dim deviceType As EnumAccessDeviceType = entirePacket(i)
                i = i + 1
                ' A one-byte length limits terminal IDs to 255 ASCII bytes.
                Dim tidImeiLen As [Byte] = entirePacket(i)
                i = i + 1
                Dim tidImei As String = Encoding.ASCII.GetString(entirePacket, i, tidImeiLen)
                i = i + tidImeiLen
                Dim vehicleSn As Integer = -1
                ' Looked up for every packet, whatever the command, so position events can carry
                ' the vehicle number; vehicleSn stays -1 if the terminal has no vehicle.
                Dim v As ClassVehicleInfo = Me.vehicleInfoManager.GetVehicleInfoByTid(tidImei, _databaseStr, False, False, -1)
                If v IsNot Nothing Then
                    vehicleSn = v.vehiclesn
                End If
                '包的长度
                Dim packetLen As UInt16 = GetShortFromByteArray(entirePacket, i)
                ' The declared body length is only skipped; each branch parses its own fields and
                ' lengths.
                i = i + 2
                ConvertShortToArray(serialNo)
                ' Header snapshot passed to the events so handlers have the sender's address,
                ' type, serial and raw bytes without re-parsing.
                Dim recAUB As New ClassAppCommBasic
                recAUB.cmd = cmd
                recAUB.cuserType = cuserType
                recAUB.deviceType = deviceType
                recAUB.ip = ip
                recAUB.port = port
                recAUB.recBytes = entirePacket
                recAUB.serialNo = serialNo
                recAUB.tidImei = tidImei

                Select Case cmd
                    Case EnumAppUdpCmd.上传定位信息
                        ' Plain position upload: the body is just the 24-byte position block.
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        ' A block that failed to parse ends handling with no reply to the
                        ' terminal.
                        If sm Is Nothing Then
                            Return
                        End If
                        If v IsNot Nothing Then
                            sm.vehicleSn = v.vehiclesn
                            sm.Vno = v.VehicleNO
                        End If

                        ' Raised before the device-type checks, so positions from disabled or
                        ' unregistered drivers still reach RecPosition handlers.
                        RaiseEvent RecPosition(sender, sm, recAUB, "", EnumDataTransType.无, vehicleSn)
                        Select Case deviceType
                            ' For Android devices the driver must be enabled and approved; only
                            ' then is the company's live driver-position table updated. Otherwise
                            ' the branch returns before the reply is sent.
                            Case EnumAccessDeviceType.Android手机, EnumAccessDeviceType.Android_LNG设备
                                Dim driver As ClassTaxiCallUserinfo = taxiCallUserManager.GetDriverInfoByPhone(tidImei, _databaseStr, False)
                                If driver IsNot Nothing Then
                                    If driver.isEnable = False OrElse driver.reviewStatus <> EnumReviewStatus.审核通过 Then
                                        ClassMyLog.WriteEntry($"{tidImei}已被禁用或未审核")
                                        Return
                                    Else
                                        companyManager.GetAndroidUdpComany(driver.companyID).DriversPositionUpdate(sm)
                                    End If
                                Else
                                    ClassMyLog.WriteEntry(String.Format("{0},tid:{1}上传数据，但无对应注册信息", deviceType, tidImei))
                                End If
                            Case EnumAccessDeviceType.微信

                            Case Else
                                ClassMyLog.WriteEntry(String.Format("{0},tid:{1}上传数据，没有处理", deviceType, tidImei))
                        End Select

                        ' Replies with the echoed serial and a success result once the position
                        ' has been handled.
                        SendCommandAckToTer(EnumAppUdpCmd.上传定位信息应答, ip, port, tidImei, deviceType, cuserType,
                                            EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    ' Group position upload: the position block is followed by a length-prefixed
                    ' group name. The reply is sent before the name is parsed.
                    Case EnumAppUdpCmd.上传定位信息到分组
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到分组应答, ip, port, tidImei, deviceType, cuserType,
                                            EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                        '组名
                        Dim nameLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim groupStr As String = GetStringFromByteArray(entirePacket, nameLen, i)

                        RaiseEvent RecPosition(sender, sm, recAUB, groupStr, EnumDataTransType.转发给分组, vehicleSn)
                    ' User position upload: the position block is followed by a length-prefixed
                    ' target terminal ID; the reply is sent after RecPosition.
                    Case EnumAppUdpCmd.上传定位信息到用户
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        Dim nameLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim dstTid As String = GetStringFromByteArray(entirePacket, nameLen, i)
                        RaiseEvent RecPosition(sender, sm, recAUB, dstTid, EnumDataTransType.转发给用户, vehicleSn)
                        SendCommandAckToTer(EnumAppUdpCmd.上传定位信息到用户应答, ip, port, tidImei, deviceType, cuserType,
                                           EnumTaxiCallAckResult.已应答_成功确认, serialNo)

                    ' Multimedia upload: the position block, a media-type byte and a
                    ' length-prefixed path. No reply is sent from this branch.
                    Case EnumAppUdpCmd.上传多媒体信息
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        Dim mediaType As EnumMultiMediaType = entirePacket(i)
                        i = i + 1
                        Dim nameLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim multimediaDir As String = GetStringFromByteArray(entirePacket, nameLen, i)
                        RaiseEvent RecMultimedia(Me, sm, multimediaDir, mediaType, recAUB)
                    ' Group multimedia: the position block, media type, length-prefixed path, then
                    ' a length-prefixed group name. The reply echoes the path so the client can
                    ' match it.
                    Case EnumAppUdpCmd.上传多媒体信息到分组
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        Dim mediaType As EnumMultiMediaType = entirePacket(i)
                        i = i + 1
                        Dim nameLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim multimediaDir As String = GetStringFromByteArray(entirePacket, nameLen, i)
                        i = i + nameLen

                        Dim groupLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim groupStr As String = GetStringFromByteArray(entirePacket, groupLen, i)

                        RaiseEvent RecMultimediaGroup(Me, sm, multimediaDir, mediaType, groupStr, recAUB, tidImei)
                        SendCommandMultiMediaAckToTer(EnumAppUdpCmd.上传多媒体信息到分组应答, ip, port, tidImei, deviceType, cuserType, EnumTaxiCallAckResult.已应答_成功确认, serialNo, multimediaDir)
                    ' User multimedia: like the group variant with a target terminal ID instead of
                    ' a group name, but this branch sends no reply.
                    Case EnumAppUdpCmd.上传多媒体信息到用户
                        Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                        Dim mediaType As EnumMultiMediaType = entirePacket(i)
                        i = i + 1
                        Dim nameLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim multimediaDir As String = GetStringFromByteArray(entirePacket, nameLen, i)
                        i = i + nameLen

                        Dim dstTidLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim dstTid As String = GetStringFromByteArray(entirePacket, dstTidLen, i)
                        RaiseEvent RecMultimediaUser(Me, sm, multimediaDir, mediaType, dstTid, recAUB, tidImei)
                    ' A heartbeat gets only a success reply; the body is not read.
                    Case EnumAppUdpCmd.心跳
                        SendCommandAckToTer(EnumAppUdpCmd.心跳应答, ip, port, tidImei, deviceType, cuserType,
                                            EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    ' Client replies to server-sent commands; the body starts with the serial of
                    ' the server frame being acknowledged.
                    Case EnumAppUdpCmd.转发多媒体信息到用户应答, EnumAppUdpCmd.转发多媒体信息到分组应答, EnumAppUdpCmd.下发短消息应答,
                        EnumAppUdpCmd.通知司机抢单结果应答
                        Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                        RaiseEvent RecClientAck(Me, cmd, ackSerialNo, recAUB)
                    ' Passenger call; BatchUserCall parses the body from the current offset and
                    ' sends the reply itself.
                    Case EnumAppUdpCmd.乘客叫车
                        BatchUserCall(tidImei, entirePacket, ip, port, i, serialNo, deviceType, cuserType)
                    Case EnumAppUdpCmd.司机抢单
                        ' Driver grab. The driver must be registered, enabled and approved, the
                        ' company must be loaded, and the call must still be held. The grab is
                        ' granted only if the call's stored result is still 0. The winner gets the
                        ' passenger details, the passenger is told who won, the other drivers are
                        ' told the call is taken, and the driver's address is looked up. Every
                        ' outcome that reaches the end removes this driver from the call's sent-to
                        ' list.
                        Try
                            Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                            ' The call index follows the 24-byte position block.
                            Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                            Dim dri As ClassTaxiCallUserinfo = Me.taxiCallUserManager.GetDriverInfoByPhone(sm.MyTerminalID,
                                                                                                           _databaseStr, False)
                            ' An unregistered driver gets 失败_未找到司机信息 and the event is raised with
                            ' a Nothing company.
                            If dri Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("收到司机抢单，但没有找到司机的注册信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3}",
                                                  sm.MyTerminalID, callIndex, deviceType, cuserType))
                                Dim ackBytes As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_未找到司机信息, callIndex, serialNo, "", 0, 0, "")
                                SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, ip, port, tidImei, deviceType, cuserType,
                                                    ackBytes, serialNo)
                                RaiseEvent RecDriverAckOrder(Me, sm, callIndex, EnumTaxiCallAckResult.失败_未找到司机信息, "", Nothing, deviceType, "", dri, Nothing)
                                Exit Select
                            Else
                                ' A disabled or unapproved driver gets no reply at all; the branch
                                ' returns.
                                If dri.isEnable = False OrElse dri.reviewStatus <> EnumReviewStatus.审核通过 Then
                                    ClassMyLog.WriteEntry(String.Format("{0}已被禁用或未审核1", tidImei))
                                    Return
                                End If
                            End If
                            ' Company settings come from the company-info manager, while gsInfo
                            ' below is the live call state held by companyManager; both are keyed
                            ' by the driver's companyID.
                            Dim taxiCompanyInfo As ClassTaxiCompanyInfo = Me.taxiCompanyInfoManager.GetCompanyInfoByCompanyID(dri.companyID,
                                                                                                                       _databaseStr)
                            Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(dri.companyID)
                            If gsInfo Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("收到司机抢单，但没有找到对应的企业信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                                  sm.MyTerminalID, callIndex, deviceType, cuserType, dri.ToString))
                                Dim ackBytes As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_未找到企业信息, callIndex, serialNo, "", 0, 0, "")
                                SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, ip, port, tidImei, deviceType, cuserType,
                                                    ackBytes, serialNo)
                                RaiseEvent RecDriverAckOrder(Me, sm, callIndex, EnumTaxiCallAckResult.失败_未找到企业信息, "", Nothing, deviceType, "", dri, taxiCompanyInfo)
                                Exit Select
                            End If
                            ' A call the company no longer holds, by index, is reported to the
                            ' driver as 失败_订单已失效.
                            Dim ach As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)

                            If ach Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("收到司机抢单，失败_订单已失效，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                                                    sm.MyTerminalID, callIndex, deviceType, cuserType, dri.ToString))

                                Dim ackBytes As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.失败_订单已失效, callIndex, serialNo, "", 0, 0, "")
                                SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, ip, port, tidImei, deviceType, cuserType,
                                                    ackBytes, serialNo)
                                RaiseEvent RecDriverAckOrder(Me, sm, callIndex, EnumTaxiCallAckResult.失败_订单已失效, "", Nothing, deviceType, "", dri, taxiCompanyInfo)
                                Exit Select
                            End If
                            Dim oriResult As EnumTaxiCallAckResult = ach.isAcked
                            ' Records the last command applied to the call; the order-status query
                            ' reports this value.
                            ach.netCallState = cmd
                            ' Only calls placed from the CS client go through the veto event, so
                            ' another system can claim the call first.
                            If ach.callSrc = EnumAccessDeviceType.CS客户端 Then
                                Dim isAckedByOther As Boolean = False
                                RaiseEvent RecDriverAckOrderBef(Me, sm, callIndex, EnumTaxiCallAckResult.已应答_成功确认, ach, deviceType, dri, taxiCompanyInfo, isAckedByOther)
                                If isAckedByOther = True Then
                                    oriResult = EnumTaxiCallAckResult.失败_订单已被抢
                                End If
                            End If
                            If oriResult = 0 Then
                                ' The call is marked before any reply goes out, so a grab from
                                ' another driver handled afterwards no longer sees 0.
                                ach.SetAcked(EnumTaxiCallAckResult.已应答_成功确认)
                                Dim ackBytes As Byte() = GetQiangDanDriverAckBytes(EnumTaxiCallAckResult.已应答_成功确认, callIndex,
                                                                                   serialNo, ach.passengerTid, ach.depLng,
                                                                                   ach.depLat, ach.callPhone)
                                SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, ip, port, tidImei, deviceType, cuserType,
                                                    ackBytes, serialNo)

                                ' The vehicle is re-read to get the plate; without a vehicle
                                ' record the terminal ID stands in as the plate sent to the
                                ' passenger.
                                v = Me.vehicleInfoManager.GetVehicleInfoByTid(tidImei, _databaseStr, False, False, -1)
                                Dim ackVno As String = tidImei
                                If v IsNot Nothing Then
                                    ackVno = v.VehicleNO
                                End If
                                ' The same result body goes to the passenger and to the other
                                ' drivers: call index, plate, the driver's terminal ID as both tid
                                ' and phone, and the driver's position.
                                Dim qdAck As Byte() = GetCallResultACKBytes(callIndex, ackVno, sm.MyTerminalID, sm.MyTerminalID, sm)
                                ' ackVno and ackTid are what the trip-end handler, passenger
                                ' cancel, rating and order-status query later use to find the
                                ' winning vehicle and driver.
                                ach.ackVno = ackVno
                                ach.ackTid = tidImei
                                ' The passenger is addressed by passengerTid and reached only if
                                ' tm knows that terminal.
                                SendCommandToTer(EnumAppUdpCmd.通知乘客抢单结果, qdAck, ach.passengerTid, deviceType, cuserType)
                                ' Taken before RemoveSendCallInfoToDriver at the end of this
                                ' branch, so the list still includes every driver who was sent the
                                ' call.
                                Dim otherTidList = ach.GetTidListSendCalInfoToDriver(callIndex)

                                GetQiangDanAckToOther(callIndex, EnumTaxiCallAckResult.失败_订单已被抢)
                                ' With the company's display option on, every driver in the
                                ' company's position list except the winner is told. Otherwise
                                ' only the drivers this call was sent to are told, one log line
                                ' each.
                                If taxiCompanyInfo.isEnableDisplayAccept Then
                                    For Each sminfo1 As ClassSendMsg In gsInfo.GetCompanyPositionList
                                        If sminfo1.MyTerminalID <> tidImei Then
                                            SendCommandToTer(EnumAppUdpCmd.通知司机抢单结果, qdAck, sminfo1.MyTerminalID, deviceType, cuserType)
                                        End If
                                    Next
                                Else
                                    For Each tid As String In otherTidList
                                        SendCommandToTer(EnumAppUdpCmd.通知司机抢单结果, qdAck, tid, deviceType, cuserType)
                                        ClassMyLog.WriteEntry(String.Format("订单{0}已由{1}抢单", callIndex, ackVno))
                                    Next
                                End If
                                ' From here on a second grab fails with this result, and
                                ' BatchUserCancel treats the call as taken and notifies the driver
                                ' in ackTid.
                                ach.isAcked = EnumTaxiCallAckResult.失败_正在接乘客途中
                                '去查地址
                                Dim addrString As String = ""
                                ' The reverse-address lookup is synchronous and runs on the
                                ' packet-handling thread before RecDriverAckOrder is raised.
                                Dim gd As New ClassGetGaoDeAddrSync()
                                Dim gaoDeResult As GaoDeAddrResult = gd.GetAddr(_gaoDeKey, sm.MyRecLongtitude, sm.MyRecLatitude, 0)
                                If writeLog Then
                                    ClassMyLog.WriteEntry(String.Format("去查地址准备发送短信到{0},lng:{1},lat:{2}",
                                                                        ach.callPhone, sm.MyRecLongtitude,
                                                                        sm.MyRecLatitude))
                                End If
                                Try
                                    ' Only a result whose info is "ok", ignoring case, is used;
                                    ' any other reply leaves the address empty.
                                    If Not gaoDeResult Is Nothing AndAlso Not gaoDeResult.info Is Nothing AndAlso
                                        gaoDeResult.info.ToLower = "ok" Then
                                        If Not gaoDeResult.regeocode Is Nothing Then
                                            Dim regeocode As GaoDeAddrRegeoCode = gaoDeResult.regeocode

                                            ' The address is set only when a roads array is
                                            ' present: the formatted address, plus the first road
                                            ' when there is one.
                                            If Not regeocode.roads Is Nothing Then
                                                addrString = regeocode.formatted_address
                                                If regeocode.roads.Length > 0 Then
                                                    addrString = addrString & " " & regeocode.roads(0).ToString
                                                End If
                                            End If
                                            If addrString Is Nothing Then
                                                addrString = ""
                                            End If
                                            If writeLog Then
                                                ClassMyLog.WriteEntry(String.Format("地址{1}查询到，准备发送短信到{0},lng:{2},lat:{3}",
                                                                                    ach.callPhone, addrString,
                                                                                    sm.MyRecLongtitude, sm.MyRecLatitude))
                                            End If
                                            regeocode = Nothing
                                        End If
                                    End If
                                Catch ex As Exception
                                    ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                                              "司机抢单1:" & ex.StackTrace &
                                                              BitConverter.ToString(entirePacket))
                                End Try
                                If addrString Is Nothing Then
                                    addrString = ""
                                End If
                                ' Converts ASCII commas and semicolons to full-width forms, so the
                                ' address passed on contains neither ASCII separator.
                                addrString = addrString.Replace(",", "，").Replace(";", "；")
                                ' Shortens the address through the zip-code manager before it is
                                ' handed to event handlers.
                                addrString = zipCodeManager.CompactAddrXian(addrString)
                                RaiseEvent RecDriverAckOrder(Me, sm, callIndex, EnumTaxiCallAckResult.已应答_成功确认, ackVno, ach, deviceType, addrString, dri, taxiCompanyInfo)
                            Else
                                ' A losing grab gets the stored result, for example 失败_正在接乘客途中 or
                                ' 失败_订单已被抢, with empty passenger fields.
                                Dim ackBytes As Byte() = GetQiangDanDriverAckBytes(oriResult, callIndex, serialNo, "", 0, 0, "")
                                SendCommandAckToTer(EnumAppUdpCmd.司机抢单应答, ip, port, tidImei, deviceType, cuserType,
                                                    ackBytes, serialNo)
                            End If
                            ' Reached by winners and losers alike, so the driver is dropped from
                            ' the call's sent-to list whichever way the grab ended.
                            ach.RemoveSendCallInfoToDriver(tidImei, callIndex)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                                      "司机抢单:" & ex.StackTrace & BitConverter.ToString(entirePacket))
                        End Try
                    ' Pickup confirmation: the position block refreshes tm, then the call index
                    ' follows it.
                    Case EnumAppUdpCmd.司机确认接到乘客
                        BatchPosition(i, tidImei, entirePacket, ip, port)
                        Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                        Try
                            Dim dri As ClassTaxiCallUserinfo = Me.taxiCallUserManager.GetDriverInfoByPhone(tidImei,
                                                                                                           _databaseStr, False)
                            If Not dri Is Nothing Then
                                If dri.isEnable = False OrElse dri.reviewStatus <> EnumReviewStatus.审核通过 Then
                                    ClassMyLog.WriteEntry(String.Format("{0}已被禁用或未审核2", tidImei))
                                    Return
                                End If
                                Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(dri.companyID)
                                ' Stamps the trip start; the trip-end handler uses this start time
                                ' as the lower bound of the position query that gives the billed
                                ' distance.
                                gsInfo.SetStartDate(Now, callIndex)
                                Dim auucm As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)
                                auucm.netCallState = cmd
                            Else
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的注册信息,cmd:{1}", tidImei, cmd))
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "司机确认接到乘客:" & ex.StackTrace)
                        End Try
                        ' The reply goes out even when the driver is unknown or an exception was
                        ' logged, with the echoed serial and the call index.
                        SendCommandAckToTer(EnumAppUdpCmd.司机确认接到乘客应答, ip, port, tidImei, deviceType, cuserType,
                                            GetPassengerOnCarAckBytes(callIndex, serialNo), serialNo)
                    ' Trip end: the position block, a 2-byte call index and a pay-mode byte. Any
                    ' lookup that fails replies with distance 0 and fee 0 and stops. Otherwise the
                    ' distance is computed from stored positions and priced, the driver gets the
                    ' result, a running record is inserted, the passenger is told to pay, and the
                    ' route record is written in the background.
                    Case EnumAppUdpCmd.司机确认订单结束
                        Try
                            Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                            Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                            i = i + 2
                            Dim payMode As EnumTaxiPayMode = entirePacket(i)

                            Dim dri As ClassTaxiCallUserinfo = Me.taxiCallUserManager.GetDriverInfoByPhone(tidImei,
                                                                                                           _databaseStr, False)
                            If dri Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的注册信息,cmd:{1},callIndex:{2}, payMode:{3}", tidImei, cmd, callIndex, payMode))
                                SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetDDOverAckBytes(callIndex, serialNo, 0, 0), serialNo)
                                Exit Select
                            Else
                                If dri.isEnable = False OrElse dri.reviewStatus <> EnumReviewStatus.审核通过 Then
                                    ClassMyLog.WriteEntry(String.Format("{0}已被禁用或未审核3", tidImei))
                                    Return
                                End If
                            End If
                            Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(dri.companyID)
                            If gsInfo Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的企业信息,cmd:{1},companyID:{2},callIndex:{3}, payMode:{4}", tidImei, cmd, dri.companyID, callIndex, payMode))
                                SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetDDOverAckBytes(callIndex, serialNo, 0, 0), serialNo)
                                Exit Select
                            End If
                            Dim auucm As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)
                            If auucm Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的叫车信息,cmd:{1},companyID:{2},callIndex:{3}, payMode:{4}", tidImei, cmd, dri.companyID, callIndex, payMode))
                                SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetDDOverAckBytes(callIndex, serialNo, 0, 0), serialNo)
                                Exit Select
                            End If
                            ' Marks the call finished before any further step, so later grabs fail
                            ' with 失败_订单已结束.
                            auucm.isAcked = EnumTaxiCallAckResult.失败_订单已结束
                            auucm.netCallState = cmd
                            ' The end time must be set before auucm.endTime is read for the
                            ' position query and the records below.
                            gsInfo.SetEndDate(Now, callIndex)

                            ' The vehicle is found by the plate stored at grab time, not by the
                            ' sender's terminal ID.
                            v = Me.vehicleInfoManager.GetVehicleInfoByVno(auucm.ackVno, _databaseStr, True, False, -1)
                            If v Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的auccm ackvno信息,cmd:{1},companyID:{2},ackVno:{3},callIndex:{4}, payMode:{5}", tidImei, cmd, dri.companyID, auucm.ackVno, callIndex, payMode))
                                SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                        GetDDOverAckBytes(callIndex, serialNo, 0, 0), serialNo)
                                Exit Select
                            End If

                            ' Positions of that vehicle between the pickup and end stamps; the
                            ' distance is computed from this list and the same list is reused for
                            ' the route record.
                            Dim smList As List(Of ClassSendMsg) =
                              planetManager.GetPlanetDataByVehicleSn(v.vehiclesn, _databaseStr, auucm.startTime,
                                                                     auucm.endTime, "", False, True, False, _tableStoreType)
                            If smList Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的ackvno定位信息,cmd:{1},companyID:{2},ackVno:{3},callIndex:{4}, payMode:{5}", tidImei, cmd, dri.companyID, v.VehicleNO, callIndex, payMode))
                                SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                        GetDDOverAckBytes(callIndex, serialNo, 0, 0), serialNo)
                                Exit Select
                            End If
                            Dim distance As Decimal = GetDistanceFromSmList(smList)
                            Dim fee As Decimal = 0
                            ' Fee settings are keyed by the vehicle's terminal ID, so a trip
                            ' billed to a vehicle with no settings stays at fee 0.
                            Dim tfs As ClassTaxiFeeSetReport = Me.taxiFeeSetManager.GetClassByTid(Me._databaseStr,
                                                                                                  v.TerminalID)
                            If Not tfs Is Nothing Then
                                Dim tf As ClassTaxiFeeSet = tfs.ToTaxiFeeSet
                                If Not tf Is Nothing Then

                                    ' Night start and end are read as the first two and last two
                                    ' characters of the stored time, so both "2300" and "23:00"
                                    ' give 23 hours 0 minutes.
                                    Dim nightStartHour As Integer = Left(tf.nightStartTime, 2)
                                    Dim nightStartMin As Integer = Right(tf.nightStartTime, 2)
                                    Dim nightStartDate As New Date(Now.Year, Now.Month, Now.Day, nightStartHour,
                                                                   nightStartMin, 0)
                                    Dim nightEndHour As Integer = Left(tf.nightEndTime, 2)
                                    Dim nightEndMin As Integer = Right(tf.nightEndTime, 2)
                                    Dim nightEndDate As Date = New Date(Now.Year, Now.Month, Now.Day, nightEndHour,
                                                                        nightEndMin,
                                                                        0)
                                    ' Places today's times into one overnight window. With
                                    ' 23:00–05:00: at 02:00 the window becomes yesterday 23:00 to
                                    ' today 05:00, which is night. At 14:00 it becomes today 23:00
                                    ' to tomorrow 05:00, which is day. At 23:30 it is the same
                                    ' window, which is night.
                                    If Now < nightEndDate Then
                                        nightStartDate = DateAdd(DateInterval.Day, -1, nightStartDate)
                                    Else
                                        nightEndDate = DateAdd(DateInterval.Day, 1, nightEndDate)
                                    End If
                                    ' Only the distance beyond the start distance is charged per
                                    ' unit; 5 with a start distance of 3 gives 2, and 2.5 gives 0.
                                    Dim distanceOn As Decimal = IIf(distance > tf.startDistance,
                                                                  distance - tf.startDistance, 0)
                                    Select Case Me._userLocationNum
                                        Case EnumUserLocationNum.普通用户
                                            ' Night fee is the night unit price times the extra
                                            ' distance, plus the night start price and the
                                            ' passenger's tip.
                                            If Now > nightStartDate And Now < nightEndDate Then
                                                fee = tf.nightPrice * distanceOn + tf.nightStartPrice + auucm.xiaoFei
                                                With tf
                                                    Dim logStr As String =
                                                        $"distance:{distance}, nightPrice:{.nightPrice}, startDistance:{ .startDistance}, nightStartPrice:{.nightStartPrice}, xiaoFei:{auucm.xiaoFei},nightStartTime:{.nightStartTime}, nightEndTime:{.nightEndTime},fee:{fee}"
                                                    ClassMyLog.WriteEntry(logStr)
                                                End With

                                            Else

                                                ' Day fee example: start price 8, unit price 2,
                                                ' extra distance 2 and tip 0 give 8 + 4 + 0 = 12.
                                                fee = tf.dayStartPrice + tf.dayPrice * distanceOn + auucm.xiaoFei

                                                With tf
                                                    Dim logStr As String =
                                                        $"distance:{distance}, dayPrice:{.dayPrice}, startDistance:{ .startDistance}, dayStartPrice:{.dayStartPrice}, xiaoFei:{auucm.xiaoFei},fee:{fee}"
                                                    ClassMyLog.WriteEntry(logStr)
                                                End With
                                            End If
                                        ' This rule adds 0.3 to both the measured and the extra
                                        ' distance, adds a fixed 1, and picks a tier by the stored
                                        ' dayGBPrice. distancePrice is used only in the log line.
                                        Case EnumUserLocationNum.七台河用户
                                            distance += 0.3
                                            distanceOn += 0.3
                                            Dim distancePrice As Decimal = 0
                                            Dim startPrice As Decimal = 0
                                            Dim xiaoshi As Decimal = 1
                                            If Now > nightStartDate And Now < nightEndDate Then
                                                startPrice = tf.nightStartPrice
                                                distancePrice = tf.nightPrice

                                            Else
                                                startPrice = tf.dayStartPrice
                                                distancePrice = tf.dayPrice

                                            End If
                                            Dim dgb As Decimal = tf.dayGBPrice
                                            ' Tier 1.6, all in tf.distance units. Trace with start
                                            ' price 5, start distance 2 and tf.distance 0.5: a
                                            ' measured 3.7 becomes 4.0, which is below 4.5, with
                                            ' extra distance 2.0, so the fee is 5 + Round(4) + 1 =
                                            ' 10. Below 3 the fee gets a further 1.
                                            If dgb = 1.6D Then
                                                Dim xx As Decimal = distance
                                                If xx < tf.startDistance Then
                                                    fee = startPrice + xiaoshi
                                                ElseIf xx < 3 Then
                                                    fee = startPrice + Math.Round(distanceOn / tf.distance) + xiaoshi + 1
                                                ElseIf xx < 4.5D Then
                                                    fee = startPrice + Math.Round(distanceOn / tf.distance) + xiaoshi
                                                Else
                                                    ' Beyond 4.5, with measured 6.2 becoming 6.5: 5 + 1
                                                    ' + 2.5/0.5 = 11, plus (2.0*10)\5 = 4, plus
                                                    ' Int(2.0)\2 = 1, giving 16. The \ operator is
                                                    ' integer division.
                                                    fee = startPrice + xiaoshi + (4.5 - tf.startDistance) / tf.distance
                                                    fee = fee + ((distance - 4.5) * 10) \ (tf.distance * 10)
                                                    fee = fee + Int(distance - 4.5) \ 2
                                                End If
                                            ElseIf dgb = 1.7D Then
                                                ' Tier 1.7 uses 3.5 as its single boundary and has
                                                ' no extra 1 below it; any other dayGBPrice leaves
                                                ' the fee at 0.
                                                Dim xx As Decimal = distance
                                                If xx < tf.startDistance Then
                                                    fee = startPrice + xiaoshi
                                                ElseIf xx < 3.5D Then
                                                    fee = startPrice + Math.Round(distanceOn / tf.distance) + xiaoshi
                                                Else
                                                    fee = startPrice + xiaoshi + (3.5 - tf.startDistance) / tf.distance
                                                    fee = fee + ((distance - 3.5) * 10) \ (tf.distance * 10)
                                                    fee = fee + Int(distance - 3.5) \ 2
                                                End If
                                            End If

                                            With tf
                                                Dim logStr As String =
                                                    $"distance:{distance}, price:{distancePrice}, startDistance:{ .startDistance}, startPrice:{startPrice}, xiaoFei:{auucm.xiaoFei},nightStartTime:{.nightStartTime}, nightEndTime:{.nightEndTime},fee:{fee}"
                                                ClassMyLog.WriteEntry(logStr)
                                            End With
                                        Case Else
                                    End Select

                                Else
                                    ClassMyLog.WriteEntry(String.Format(
                                        "{0}未找到对应的信息,tfs is nothing,cmd:{1},companyID:{2},ackVno:{3}",
                                        tidImei, cmd, dri.companyID, v.TerminalID))
                                End If
                            Else
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的taxiFeeSetReport信息,cmd:{1},companyID:{2},ackVno:{3}",
                                                                    tidImei, cmd, dri.companyID, v.TerminalID))
                            End If
                            ' A zero or negative fee is reported and stored as 0.
                            If fee <= 0 Then
                                fee = 0
                            End If
                            ' The driver gets the billed distance and fee encoded by the 10-byte
                            ' GetDDOverAckBytes overload, distance and fee in hundredths.
                            SendCommandAckToTer(EnumAppUdpCmd.司机确认订单结束应答, ip, port, tidImei, deviceType, cuserType,
                                                GetDDOverAckBytes(callIndex, serialNo, distance, fee), serialNo)
                            ' The running record combines the call's addresses, times and
                            ' coordinates with the computed distance and fee. dianZhaoID holds the
                            ' call index and yingYunID the vehicle serial. BatchPingJia later
                            ' finds this record again by those values.
                            Dim ri As New ClassTaxiRunningInfo
                            ri.beginDate = auucm.startTime
                            ri.endAddr = auucm.destAddr
                            ri.endDate = auucm.endTime
                            ri.endLat = auucm.destLat
                            ri.endLng = auucm.destLng
                            ri.startAddr = auucm.depAddr
                            ri.startLat = auucm.depLat
                            ri.startLng = auucm.depLng
                            ri.vehicleNo = auucm.ackVno
                            ri.countDistance = distance
                            ri.createDate = Now
                            ri.currentCarNumber = 0
                            ri.extendFei = 0
                            ri.loadOffDistance = 0
                            ri.terminalID = tidImei
                            ri.tradeFei = fee
                            ri.tradeType = payMode
                            ri.weiTimeSecond = 0
                            ri.yingYunZheng = dri.companyID
                            ri.dianZhaoID = callIndex
                            ri.yingYunID = v.vehiclesn
                            ri.zhiGeZheng = auucm.callPhone
                            ri.endAddr = auucm.destAddr
                            ri.payResult = EnumTaxiPayResult.未知
                            ri.driverName = auucm.ackVno
                            ri.passengerName = ""
                            ri.passengerPhone = auucm.callPhone
                            ri.startAddr = auucm.depAddr
                            ri.payDate = Now
                            ri.payFee = fee
                            taxiRunningInfoManager.Insert(Me._databaseStr, ri)
                            ' The passenger is addressed by passengerTid with the long trip-end
                            ' body, and the frame is kept in sendCmdList until acknowledged.
                            SendCommandToTer(EnumAppUdpCmd.通知乘客订单结束并提示付款,
                                             GetDDOverAckBytes(callIndex, distance, fee, auucm.callPhone, v.vehiclesn,
                                                               auucm.startTime, auucm.endTime, auucm.ackVno,
                                                               dri.companyID), auucm.passengerTid, deviceType,
                                             cuserType)
                            ' Route storage is moved to a thread-pool thread. The array order must
                            ' match the unpacking in BatchWriteHistoryDataThread: company, index,
                            ' call, fee, positions, distance.
                            If Not auucm Is Nothing Then
                                Dim o As Object() = New Object() {auucm.companyID, callIndex, auucm, fee, smList, distance}
                                Threading.ThreadPool.QueueUserWorkItem(AddressOf BatchWriteHistoryDataThread, o)
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "司机确认订单结束" & ex.StackTrace)
                        End Try
                    ' Order-status query. The body holds a length-prefixed terminal ID, a
                    ' length-prefixed company ID, then a type byte naming what that terminal ID
                    ' is.
                    Case EnumAppUdpCmd.查询订单状态
                        Dim pTidLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim pTid As String = GetStringFromByteArray(entirePacket, pTidLen, i)
                        i = i + pTidLen
                        Dim companyIDLen As Byte = entirePacket(i)
                        i = i + 1
                        Dim companyID As String = GetStringFromByteArray(entirePacket, companyIDLen, i)
                        i = i + companyIDLen
                        Dim ret As Byte() = New Byte() {}
                        Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(companyID)
                        If gsInfo Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("查询订单状态 {0}未找到对应的企业信息,cmd:{1},companyID:{2},pTid:{3}", tidImei, cmd, companyID, pTid))
                            ret = GetQueryDDAckBytes(serialNo, 0, EnumAppUdpCmd.错误或为空的命令, 0, 0, 0, 0, 0, 0, 0, 0)
                            SendCommandAckToTer(EnumAppUdpCmd.查询订单状态应答, ip, port, tidImei, deviceType, cuserType, ret, serialNo)
                            Exit Select
                        End If
                        ' Type 1 looks up the call by the driver's terminal ID and type 2 by the
                        ' passenger's.
                        Dim tidtype As Byte = entirePacket(i)
                        Dim auucm As ClassAndroidUdpClientCallMsg = New ClassAndroidUdpClientCallMsg
                        Select Case tidtype
                            Case 1
                                auucm = gsInfo.GetCallInfoByDriverTid(pTid)
                            Case 2
                                auucm = gsInfo.GetCallInfoByPassengerTid(pTid)
                            Case Else
                        End Select

                        If auucm Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("查询订单状态 {0}找到对应的企业信息，但没有找到订单,cmd:{1},companyID:{2},pTid:{3}", tidImei, cmd, companyID, pTid))
                            ret = GetQueryDDAckBytes(serialNo, 0, EnumAppUdpCmd.错误或为空的命令, 0, 0, 0, 0, 0, 0, 0, 0)
                            SendCommandAckToTer(EnumAppUdpCmd.查询订单状态应答, ip, port, tidImei, deviceType, cuserType, ret, serialNo)
                            Exit Select
                        End If
                        ClassMyLog.WriteEntry(String.Format("查询订单状态 {0}找到对应的企业信息,找到订单号:{4},cmd:{1},companyID:{2},pTid:{3}", tidImei, cmd, companyID, pTid, auucm.callID))
                        ' Reports the call's current netCallState, which is the last command
                        ' applied to it, with its coordinates, phone, winning driver and plate.
                        ret = GetQueryDDAckBytes(serialNo, auucm.callID, auucm.netCallState, auucm.passengerTid, auucm.depLng, auucm.depLat, auucm.destLng, auucm.destLat, auucm.callPhone, auucm.ackTid, auucm.ackVno)
                        SendCommandAckToTer(EnumAppUdpCmd.查询订单状态应答, ip, port, tidImei, deviceType, cuserType, ret, serialNo)

                    ' Further client replies to server-sent frames; like the group above, only the
                    ' acknowledged serial is read and passed on.
                    Case EnumAppUdpCmd.通知乘客抢单结果应答, EnumAppUdpCmd.通知乘客订单结束并提示付款应答, EnumAppUdpCmd.转发数据转发应答,
                        EnumAppUdpCmd.通知订单已取消应答, EnumAppUdpCmd.下发乘客语音叫车信息应答, EnumAppUdpCmd.临时分组变化通知应答
                        Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                        RaiseEvent RecClientAck(Me, cmd, ackSerialNo, recAUB)
                    ' Driver's receipt of a new call: the body holds the acknowledged serial and
                    ' then the call index, used to attach the call message to the event.
                    Case EnumAppUdpCmd.通知司机有乘客叫车应答

                        Dim ackSerialNo As UInt16 = GetShortFromByteArray(entirePacket, i)
                        i = i + 2
                        Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                        Try
                            Dim dri As ClassTaxiCallUserinfo = Me.taxiCallUserManager.GetDriverInfoByPhone(tidImei, _databaseStr, False)
                            If Not dri Is Nothing Then
                                If dri.isEnable = False OrElse dri.reviewStatus <> EnumReviewStatus.审核通过 Then
                                    ClassMyLog.WriteEntry(String.Format("{0}已被禁用或未审核4", tidImei))
                                    Return
                                End If
                                Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(dri.companyID)
                                If Not gsInfo Is Nothing Then
                                    Dim auucm As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)
                                    RaiseEvent RecClientRecMsgAck(Me, cmd, ackSerialNo, recAUB, auucm)
                                Else
                                    ClassMyLog.WriteEntry(String.Format("{0}未找到对应的企业信息,cmd:{1}", tidImei, cmd))
                                End If
                            Else
                                ClassMyLog.WriteEntry(String.Format("{0}未找到对应的注册信息,cmd:{1}", tidImei, cmd))
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "司机确认接到乘客:" & ex.StackTrace)
                        End Try

                    ' Temp-group change: operation byte, length-prefixed operator name, 4-byte
                    ' group ID and length-prefixed group name. Each other member's terminal is
                    ' notified, the event is raised, and the sender gets a reply.
                    Case EnumAppUdpCmd.临时分组变化
                        Dim tempGroupOperateState As EnumDatabaseOprState = entirePacket(i)
                        i = i + 1
                        Dim tempGroupManNameLen As Integer = entirePacket(i)
                        i = i + 1
                        Dim tempGroupManName As String = GetStringFromByteArray(entirePacket, tempGroupManNameLen, i)
                        i = i + tempGroupManNameLen
                        Dim tempGroupID As Integer = GetInt32FromByteArray(entirePacket, i)
                        i = i + 4
                        tempGroupManNameLen = entirePacket(i)
                        i = i + 1
                        Dim tempGroupName As String = GetStringFromByteArray(entirePacket, tempGroupManNameLen, i)
                        ' Members come from the database by group ID; a Nothing list skips
                        ' notification but still raises the event and replies.
                        Dim vl As List(Of ClassVehicleInfo) = tempGroupIngManager.GetVehicleListByGroupID(_databaseStr, tempGroupID)
                        If Not vl Is Nothing Then
                            For Each v1 As ClassVehicleInfo In vl
                                ' The sender and members not known to tm are skipped; the others
                                ' are addressed directly at their recorded IP and port.
                                If v1.TerminalID <> tidImei Then
                                    Dim ti = tm.IsContainsTerminal(v1.TerminalID)
                                    If Not ti Is Nothing Then
                                        SendTempGroupChangeToTer(ti.tIP, ti.tPort, v1.TerminalID, deviceType, cuserType,
                                               tempGroupManName, tempGroupID, tempGroupName, tempGroupOperateState)
                                    End If
                                End If
                            Next
                        End If

                        RaiseEvent RecTempGroupChangeEvent(entirePacket, tempGroupID, tempGroupName, tempGroupOperateState,
                                                           tempGroupManName, deviceType, cuserType, tidImei)
                        SendCommandAckToTer(EnumAppUdpCmd.临时分组变化通知应答, ip, port, tidImei, deviceType, cuserType,
                            EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                    ' Rating: 2-byte call index, rating byte, length-prefixed text and
                    ' length-prefixed company ID; BatchPingJia matches the call and sends the
                    ' reply.
                    Case EnumAppUdpCmd.用户评价
                        Try
                            Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                            i = i + 2
                            Dim pingJia As EnumPingJiaQi = entirePacket(i)
                            i = i + 1
                            Dim pingJiaLen As Byte = entirePacket(i)
                            i = i + 1
                            Dim pinjiaContent As String = GetStringFromByteArray(entirePacket, pingJiaLen, i)
                            i = i + pingJiaLen
                            Dim companyIDlen As Byte = entirePacket(i)
                            i = i + 1
                            Dim companyID As String = GetStringFromByteArray(entirePacket, companyIDlen, i)
                            BatchPingJia(callIndex, pingJia, pinjiaContent, companyID, tidImei, ip, port, serialNo, deviceType, cuserType)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "用户评价:" & ex.StackTrace)
                        End Try


                    ' Driver cancels a call: 2-byte call index then a reason byte. Unknown driver,
                    ' company or call each get a failure reply followed by a success reply under
                    ' the same serial.
                    Case EnumAppUdpCmd.司机取消叫车
                        Try
                            Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                            i = i + 2
                            Dim cancelReason As EnumCancelReason = entirePacket(i)
                            Dim dri As ClassTaxiCallUserinfo = Me.taxiCallUserManager.GetDriverInfoByPhone(tidImei,
                                                                                                           _databaseStr, False)
                            If dri Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format(
                                    "司机取消叫车，但没有找到司机的注册信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3}",
                                    tidImei, callIndex, deviceType, cuserType))
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType,
                                                    cuserType, GetNormalAckBytes(serialNo,
                                                                                 EnumTaxiCallAckResult.失败_未找到司机信息),
                                                    serialNo)
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetNormalAckBytes(serialNo,
                                                                      EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                                RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, "", Nothing,
                                    EnumTaxiCallAckResult.失败_未找到司机信息, deviceType)
                                Exit Select
                            Else
                                ' A disabled or unapproved driver gets no reply; the branch
                                ' returns.
                                If dri.isEnable = False OrElse dri.reviewStatus <> EnumReviewStatus.审核通过 Then
                                    ClassMyLog.WriteEntry(String.Format("{0}已被禁用或未审核5", tidImei))
                                    Return
                                End If
                            End If
                            Dim gsInfo As ClassAndroidUdpCompany = companyManager.GetAndroidUdpComany(dri.companyID)
                            If gsInfo Is Nothing Then
                                ClassMyLog.WriteEntry(String.Format(
                                    "司机取消叫车，但没有找到对应的企业信息，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                    tidImei, callIndex, deviceType, cuserType, dri.ToString))
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType,
                                                    cuserType, GetNormalAckBytes(serialNo,
                                                                                 EnumTaxiCallAckResult.失败_未找到企业信息),
                                                    serialNo)
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetNormalAckBytes(serialNo,
                                                                      EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                                RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, dri.companyID, Nothing,
                                    EnumTaxiCallAckResult.失败_未找到企业信息, deviceType)
                                Exit Select
                            End If
                            ' When the call is held, the passenger is addressed by the call's
                            ' phone, which is the passenger's terminal ID as set in BatchUserCall.
                            Dim ach As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)
                            If Not ach Is Nothing Then
                                '发送通知订单已取消给乘客
                                SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(serialNo,
                                            cancelReason), ach.callPhone, deviceType, cuserType)
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType,
                                                    cuserType, GetNormalAckBytes(serialNo,
                                                                                 EnumTaxiCallAckResult.已应答_成功确认),
                                                    serialNo)
                                ' The call's state is set after both frames are built and sent, so
                                ' the passenger notice and the driver's reply go out first.
                                ach.SetAcked(EnumTaxiCallAckResult.司机取消订单)
                                RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, dri.companyID, ach,
                                                                EnumTaxiCallAckResult.已应答_成功确认, deviceType)
                            Else
                                ClassMyLog.WriteEntry(String.Format(
                                    "司机取消叫车，但没有找到订单，tid:{0},callIndex:{1},deviceType:{2}, cuserType:{3},ClassTaxiCallUserinfo:{4}",
                                    tidImei, callIndex, deviceType, cuserType, dri.ToString))
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType,
                                                    cuserType, GetNormalAckBytes(serialNo,
                                                                                 EnumTaxiCallAckResult.失败_未找到订单),
                                                    serialNo)
                                SendCommandAckToTer(EnumAppUdpCmd.司机取消叫车应答, ip, port, tidImei, deviceType, cuserType,
                                                    GetNormalAckBytes(serialNo,
                                                                      EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                                RaiseEvent RecDriverCancelOrder(Me, callIndex, cancelReason, dri.companyID, ach,
                                                                EnumTaxiCallAckResult.失败_未找到订单, deviceType)
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "司机取消叫车:" & ex.StackTrace)
                        End Try

                    ' Passenger cancel: 2-byte call index, reason byte, length-prefixed company
                    ' ID; any exception replies 系统服务失败 then success.
                    Case EnumAppUdpCmd.乘客取消叫车
                        Try
                            Dim callIndex As UInt16 = GetShortFromByteArray(entirePacket, i)
                            i = i + 2
                            Dim cancelReason As EnumCancelReason = entirePacket(i)
                            i = i + 1
                            Dim companyIDlen As Byte = entirePacket(i)
                            i = i + 1
                            Dim companyID As String = GetStringFromByteArray(entirePacket, companyIDlen, i)
                            BatchUserCancel(tidImei, callIndex, cancelReason, companyID, ip, port, deviceType, cuserType,
                                            serialNo, cmd)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "乘客取消叫车:" & ex.StackTrace)
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType,
                                            GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.系统服务失败), serialNo)
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType,
                                GetNormalAckBytes(serialNo,
                                                  EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                        End Try
                    ' Relay packet: type byte, length-prefixed ASCII destination, 2-byte payload
                    ' length and payload; the server only forwards it through RecDataTrans and
                    ' replies success.
                    Case EnumAppUdpCmd.数据转发
                        Try
                            ' Copies the body up to the 3-byte trailer. With a 40-byte frame and
                            ' the body at offset 21, that is 40 - 21 - 3 = 16 bytes.
                            Dim transEntireData(entirePacket.Length - i - 3 - 1) As Byte
                            Array.Copy(entirePacket, i, transEntireData, 0, transEntireData.Length)
                            Dim dataTransType As EnumDataTransType = entirePacket(i)
                            i = i + 1
                            Dim dstObjLen As Byte = entirePacket(i)
                            i = i + 1
                            Dim dstObj As String = GetStringFromByteArrayAscii(entirePacket, dstObjLen, i)
                            i = i + dstObjLen
                            Dim transDataLen As UInt16 = GetShortFromByteArray(entirePacket, i)
                            i = i + 2
                            ' A declared payload length larger than what remains makes Array.Copy
                            ' throw; the branch catches it and sends no reply.
                            Dim transData(transDataLen - 1) As Byte
                            Array.Copy(entirePacket, i, transData, 0, transDataLen)
                            RaiseEvent RecDataTrans(Me, dataTransType, dstObj, transData, transEntireData, deviceType, cuserType)
                            SendCommandAckToTer(EnumAppUdpCmd.数据转发应答, ip, port, tidImei, deviceType, cuserType,
                                                EnumTaxiCallAckResult.已应答_成功确认, serialNo)
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "数据转发:" & ex.StackTrace)
                        End Try
                End Select
                ' Any packet from a terminal with stored frames triggers a resend to the address
                ' it just used; this runs after every branch that did not return.
                If Me.sendCmdList.isContainsKey(tidImei) Then
                    For Each de As DictionaryEntry In Me.sendCmdList.GetValue(tidImei)
                        ' Only one stored frame is resent per incoming packet. Hashtable
                        ' enumeration order is unspecified, so which one is not fixed.
                        RaiseEvent NeedSendToTerminal(de.Value, ip, port, de.Value)
                        Exit For
                    Next
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical,
                                          "packetManager_RecEntirePacket:" & BitConverter.ToString(entirePacket))
            End Try
        End Sub
        '用户评价
        Public Function BatchPingJia(ByVal callIndex As UInt16, ByVal pingJia As EnumPingJiaQi, ByVal pingJiaContent As String, ByVal companyID As String,
                                      ByVal tidImei As String, ByVal ip As String, ByVal port As Integer, ByVal serialNo As UInt16, ByVal deviceType As EnumAccessDeviceType,
                                      ByVal cuserType As EnumClientUserType) As String
            ' Rates a finished trip. The company must be loaded, the call must be held and placed
            ' from this same phone, and the plate must map to a vehicle. It then updates the
            ' running record and replies. The return value is the result's enum name with "_"
            ' turned into a space, for example "失败_订单已失效" becomes "失败 订单已失效". On an exception it
            ' returns "".
            Try
                ClassMyLog.WriteEntry(String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pingJiaContent, companyID, tidImei))
                Dim gsInfo As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(companyID)
                If Not gsInfo Is Nothing Then
                    Dim pinJiaCallHash As ClassAndroidUdpClientCallMsg = gsInfo.GetCallHash(callIndex)
                    ' Only the phone that placed the call can rate it; any other sender is
                    ' answered 失败_订单已失效.
                    If Not pinJiaCallHash Is Nothing AndAlso pinJiaCallHash.callPhone = tidImei Then
                        Dim v As ClassVehicleInfo = Me.vehicleInfoManager.GetVehicleInfoByVno(pinJiaCallHash.ackVno, Me._databaseStr, True, False, -1)
                        If Not v Is Nothing Then
                            ' The running record is matched by call index, phone, company and
                            ' vehicle serial within the window from the call date to one minute
                            ' after the trip end; no updated row gives 失败_更新失败.
                            If Me.taxiRunningInfoManager.Update(Me._databaseStr, callIndex, pinJiaCallHash.callPhone, pinJiaCallHash.callDate, DateAdd(DateInterval.Minute, 1, pinJiaCallHash.endTime), companyID, v.vehiclesn, pingJia) > 0 Then
                                SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                                Return System.Enum.GetName(GetType(EnumTaxiCallAckResult), EnumTaxiCallAckResult.已应答_成功确认).Replace("_", " ")
                            Else
                                SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.失败_更新失败), serialNo)
                                ClassMyLog.WriteEntry("用户评价 失败_更新失败" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pingJiaContent, companyID, tidImei))
                                Return System.Enum.GetName(GetType(EnumTaxiCallAckResult), EnumTaxiCallAckResult.失败_更新失败).Replace("_", " ")
                            End If

                        Else
                            SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.失败_未找到对应车辆), serialNo)
                            ClassMyLog.WriteEntry("用户评价 失败_未找到对应车辆" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4},ackVno:{5}", callIndex, pingJia, pingJiaContent, companyID, tidImei, pinJiaCallHash.ackVno))
                            Return System.Enum.GetName(GetType(EnumTaxiCallAckResult), EnumTaxiCallAckResult.失败_未找到对应车辆).Replace("_", " ")
                        End If

                    Else
                        SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.失败_订单已失效), serialNo)
                        ClassMyLog.WriteEntry("用户评价 失败_订单已失效" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pingJiaContent, companyID, tidImei))
                        Return System.Enum.GetName(GetType(EnumTaxiCallAckResult), EnumTaxiCallAckResult.失败_订单已失效).Replace("_", " ")
                    End If
                Else
                    SendCommandAckToTer(EnumAppUdpCmd.用户评价应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.失败_未找到企业信息), serialNo)
                    ClassMyLog.WriteEntry("用户评价 失败_未找到企业信息" & String.Format("callIndex:{0}, pingJia:{1}, pingJiaContent:{2}, companyID:{3},tidImei:{4}", callIndex, pingJia, pingJiaContent, companyID, tidImei))
                    Return System.Enum.GetName(GetType(EnumTaxiCallAckResult), EnumTaxiCallAckResult.失败_未找到企业信息).Replace("_", " ")
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchPingJia")
            End Try
            Return ""
        End Function


        ''' <summary>
        ''' Returns the company's held call for the index, or Nothing when the company or call is
        ''' unknown or the lookup throws.
        ''' </summary>
        Public Function GetOrderAckStatus(ByVal companyID As String, ByVal callIndex As UInt16) As ClassAndroidUdpClientCallMsg
            Try
                Dim gsInfo As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(companyID)
                If Not gsInfo Is Nothing Then
                    Return gsInfo.GetCallHash(callIndex)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetOrderAckStatus" & ex.StackTrace)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Cancels a passenger's call according to its stored result. A taken call notifies the
        ''' winning driver. An untaken call (未知_失败) notifies every driver it was sent to. Any other
        ''' state just reports that state. Each path sends a second success reply under the same
        ''' serial and raises RecPassengerCancelOrder. Returns 0, or -1 after an exception.
        ''' </summary>
        Public Function BatchUserCancel(ByVal tidImei As String, ByVal callIndex As UInt16,
                                        ByVal cancelReason As EnumCancelReason, ByVal companyID As String, ByVal ip As String,
                                        ByVal port As Integer, ByVal deviceType As EnumAccessDeviceType, ByVal cuserType As EnumClientUserType, ByVal serialNo As UInt16, ByVal cmd As EnumAppUdpCmd) As Integer
            Try
                ' If no company is loaded under companyID this chained call throws, and the catch
                ' block replies 系统服务失败.
                Dim auucm As ClassAndroidUdpClientCallMsg = Me.companyManager.GetAndroidUdpComany(companyID).GetCallHash(callIndex)
                If Not auucm Is Nothing Then
                    auucm.netCallState = cmd
                    Select Case auucm.isAcked
                        ' The call has a winner, so the driver in ackTid is told before the call
                        ' is marked cancelled by the user.
                        Case EnumTaxiCallAckResult.已应答_成功确认, EnumTaxiCallAckResult.失败_正在接乘客途中
                            SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(callIndex, EnumTaxiCallAckResult.用户取消订单), auucm.ackTid, deviceType, cuserType)
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                            auucm.SetAcked(EnumTaxiCallAckResult.用户取消订单)
                        ' No winner yet, so every driver in the call's sent-to list is told the
                        ' call was cancelled.
                        Case EnumTaxiCallAckResult.未知_失败
                            '发送取消给所有已收到过该订单的司机
                            Dim tidList = auucm.GetTidListSendCalInfoToDriver(callIndex)
                            For Each drtid As String In tidList
                                SendCommandToTer(EnumAppUdpCmd.通知订单已取消, GetNormalAckBytes(callIndex, EnumTaxiCallAckResult.用户取消订单), drtid, deviceType, cuserType)
                            Next
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                            auucm.SetAcked(EnumTaxiCallAckResult.用户取消订单)
                        Case Else
                            ' Finished or already-cancelled calls are not changed; the passenger
                            ' is just sent the stored result.
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, auucm.isAcked), serialNo)
                            SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                    End Select


                Else
                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.失败_未找到订单), serialNo)
                    SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
                End If
                ' Raised with auucm possibly Nothing when no call matched.
                RaiseEvent RecPassengerCancelOrder(Me, callIndex, cancelReason, companyID, auucm, EnumTaxiCallAckResult.已应答_成功确认, deviceType)
                Return 0
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "乘客取消叫车:" & ex.StackTrace)
                SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.系统服务失败), serialNo)
                SendCommandAckToTer(EnumAppUdpCmd.乘客取消叫车应答, ip, port, tidImei, deviceType, cuserType, GetNormalAckBytes(serialNo, EnumTaxiCallAckResult.已应答_成功确认), serialNo)
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' Parses a passenger call body, whose i is a copy of the caller's offset, and hands it to
        ''' BatchCallMsgAdd with both reply and insert enabled. The departure point is taken from
        ''' the embedded position fix after DeCorrectLngLat with the 百度 mode, not from the departure
        ''' coordinates in the body. Returns BatchCallMsgAdd's result, or -1 after replying 系统服务失败
        ''' on an exception.
        ''' </summary>
        Public Function BatchUserCall(ByVal tidImei As String, ByVal entirePacket() As Byte, ByVal ip As String, ByVal port As Integer, ByVal i As Integer, ByVal serialNo As UInt16, ByVal deviceType As EnumAccessDeviceType, ByVal cuserType As EnumClientUserType) As Integer
            Try
                Dim tcm As New ClassTaxiCallMsg
                Dim sm As ClassSendMsg = BatchPosition(i, tidImei, entirePacket, ip, port)
                NetLibrary.Mapx.ModuleMapx.DeCorrectLngLat(NetLibrary.Mapx.EnumIsGoogleMap.百度, sm.MyRecLongtitude, sm.MyRecLatitude)
                ' Keeps a copy of the body after the position block for forwarding to drivers,
                ' ending 6 bytes before the frame end.
                Dim callInfoBytes(entirePacket.Length - i - 3 - 3 - 1) As Byte
                Array.Copy(entirePacket, i, callInfoBytes, 0, callInfoBytes.Length)
                With tcm
                    '出发点
                    .depLng = sm.MyRecLongtitude
                    ' The 8 bytes of departure coordinates in the body are skipped, since the
                    ' position fix above is used instead.
                    i = i + 4
                    .depLat = sm.MyRecLatitude
                    i = i + 4
                    Dim addrLen As Byte = entirePacket(i)
                    i = i + 1
                    .depAddr = GetStringFromByteArray(entirePacket, addrLen, i)
                    i = i + addrLen
                    '目的地
                    .destLng = GetBCDStr(entirePacket, 4, i) / 100000
                    ' Destination coordinates use the same 4-byte BCD scaling by 100000 as the
                    ' position block.
                    i = i + 4
                    .destLat = GetBCDStr(entirePacket, 4, i) / 100000
                    i = i + 4
                    addrLen = entirePacket(i)
                    i = i + 1
                    .destAddr = GetStringFromByteArray(entirePacket, addrLen, i)
                    i = i + addrLen
                    ' Passenger count and call type are single bytes.
                    .personCount = entirePacket(i)
                    i = i + 1
                    .callType = entirePacket(i)
                    i = i + 1
                    ' A 7-byte BCD booking date follows, in the same format as the position date.
                    .yuYueDate = GetDateFromBCDStr(entirePacket, i)
                    i = i + 7
                    ' The tip byte is added to the fee on trip end for 普通用户, so tips are whole
                    ' units from 0 to 255.
                    .xiaoFei = entirePacket(i)
                    i = i + 1
                    ' Navigation distance is 3 BCD bytes in hundredths, so 001234 becomes 12.34.
                    .navDistance = GetBCDStr(entirePacket, 3, i) / 100
                    .callPhone = tidImei
                    i = i + 3
                    addrLen = entirePacket(i)
                    i = i + 1
                    .callLng = sm.MyRecLongtitude
                    .callLat = sm.MyRecLatitude
                    .callSrc = deviceType
                    ' Removes the trailing company-ID length byte and company ID plus one more
                    ' byte from the forwarded copy, so drivers receive only the call details.
                    Dim callInfoBytesm(callInfoBytes.Length - addrLen - 1 - 1) As Byte
                    Array.Copy(callInfoBytes, 0, callInfoBytesm, 0, callInfoBytesm.Length)
                    callInfoBytes = callInfoBytesm
                    Dim companyId As String = GetStringFromByteArray(entirePacket, addrLen, i)
                    .companyID = companyId
                    ' Returns the new call index on success, or -1, -2 or -3 as BatchCallMsgAdd
                    ' reports.
                    Return BatchCallMsgAdd(tcm, companyId, ip, port, tidImei, sm, serialNo, deviceType, cuserType, callInfoBytes, True, True, New List(Of String))
                End With
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "packetManager_ recEntirePacket" & ex.StackTrace)
                SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, tidImei, deviceType, cuserType, EnumTaxiCallAckResult.系统服务失败, serialNo, "", 0)
            End Try
            Return -1
        End Function



        ''' <summary>
        ''' Registers a call and dispatches it. Blacklisted phones return -3. A company missing from
        ''' the company-info manager returns -2, and one not loaded in companyManager returns -1.
        ''' Otherwise the call gets the company's next index, is stored, is sent to the chosen
        ''' drivers, and the index is returned. tidList, when non-empty, replaces the nearby-driver
        ''' search. isNeedSendToTerminal controls the reply to the caller, and isNeedInsert is only
        ''' passed through RecTaxiCallMsg.
        ''' </summary>
        Public Function BatchCallMsgAdd(ByVal tcm As ClassTaxiCallMsg, ByVal companyId As String, ByVal ip As String,
                                        ByVal port As Integer, ByVal tidImei As String, ByVal sm As ClassSendMsg,
                                        ByVal serialNo As UInt16, ByVal deviceType As EnumAccessDeviceType, ByVal cuserType As EnumClientUserType,
                                        ByVal callInfoBytes() As Byte, ByVal isNeedSendToTerminal As Boolean, ByVal isNeedInsert As Boolean, ByVal tidList As List(Of String)) As Integer
            Try
                Dim sendCId As String = tcm.callPhone
                ' No blacklist entry for the phone means the call is allowed.
                If blackPhoneHash.GetValue(sendCId) Is Nothing Then
                    ClassMyLog.WriteEntry(String.Format("判断{0}不是禁用叫车电话,companyID:{1}", sendCId, tcm.companyID))
                    Dim tcic As ClassTaxiCompanyInfo = taxiCompanyInfoManager.GetClassByCompanyID(Me._databaseStr, companyId)

                    If tcic Is Nothing Then
                        ClassMyLog.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编3,depLng:{1}, depLat:{2}, phoneNum:{3}",
                                                            tcm.depAddr, tcm.depLng, tcm.depLat, sendCId))
                        ' Records the failure against the call message's sn with -2 and the
                        ' departure address.
                        Me.taxiCallMsgManager.Update(_databaseStr, -2, tcm.sn, tcm.depAddr)
                        If isNeedSendToTerminal Then

                            SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, tidImei, deviceType,
                                                       cuserType,
                                                       EnumTaxiCallAckResult.当地无服务, serialNo, "当地没有开通此服务",
                                                       0)
                        End If
                        RaiseEvent RecTaxiCallMsg(Me, sm, tcm, callInfoBytes, EnumTaxiCallAckResult.当地无服务, -2,
                                                  deviceType,
                                                  isNeedInsert)
                        Return -2
                    Else
                        Dim tgsInfo As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(tcm.companyID)
                        If tgsInfo Is Nothing Then
                            ClassMyLog.WriteEntry(String.Format("没有找到对应的企业信息,{0}", ClassJSONHelper.JsSerializeShared(Of ClassTaxiCallMsg)(tcm)))
                            Return -1
                        End If
                        ' The index is drawn from the company's own sequence, so call indexes are
                        ' only unique within one company.
                        Dim callIndex As UInt16 = tgsInfo.GetNextCallIndex

                        tcm.companyID = tcic.companyID
                        tcm.callID = callIndex
                        ClassMyLog.WriteEntry(
                            String.Format(
                                "找到对应的企业信息，depAddr:{0}, depLng:{1}, depLat:{2}, phoneNum:{3},callIndex:{4},smLng:{5},smLat:{6},companyID:{7}",
                                tcm.depAddr, tcm.depLng, tcm.depLat, sendCId, callIndex, sm.MyRecLongtitude,
                                sm.MyRecLatitude, tcm.companyID))

                        ' The call must be stored before drivers are notified, otherwise a fast
                        ' grab would find no call and get 失败_订单已失效.
                        tgsInfo.AddCallHash(callIndex, tcm, tidImei)
                        RaiseEvent RecTaxiCallMsg(Me, sm, tcm, callInfoBytes, EnumTaxiCallAckResult.已应答_成功确认,
                                                  callIndex,
                                                  deviceType, isNeedInsert)
                        '先计算距离,计算打到司机Tid list
                        Dim tidListSendTo As New List(Of String)
                        ClassMyLog.WriteEntry(String.Format("收到的tidlist信息长度{0}", tidList.Count))
                        ' A caller-supplied list is used as is, with no approval or enable check.
                        If tidList.Count > 0 Then
                            tidListSendTo = tidList
                        Else
                            Dim lng = CType(tcm.depLng, Decimal)
                            Dim lat = CType(tcm.depLat, Decimal)
                            ' Finds the nearest drivers by growing the search radius. The list is
                            ' then sorted nearest first and kept only for drivers who are
                            ' approved, enabled and whose vehicle is enabled.
                            Dim smList As List(Of ClassSendMsg) = GetNearBy(tcm.companyID, lng, lat)
                            Dim sb As New StringBuilder
                            For Each sm2 As ClassSendMsg In smList
                                sb.Append(String.Format("tid:{0},lng:{1},lat:{2}", sm2.MyTerminalID, sm2.MyRecLongtitude,
                                                        sm2.MyRecLatitude))
                            Next
                            ClassMyLog.WriteEntry(String.Format("定位终端数量12：{0},sb:{1},slng:{2},slat:{3}", smList.Count, sb.ToString, lng, lat))

                            ' Sorting by Distance means drivers are notified and recorded nearest
                            ' first.
                            smList.Sort(Function(sm1 As ClassSendMsg, sm3 As ClassSendMsg) sm1.Distance.CompareTo(sm3.Distance))
                            For Each sd As ClassSendMsg In smList

                                Dim tcui As ClassTaxiCallUserinfo =
                                        Me.taxiCallUserManager.GetDriverInfoByPhone(sd.MyTerminalID, _databaseStr, False)
                                If Not tcui Is Nothing AndAlso tcui.reviewStatus = EnumReviewStatus.审核通过 AndAlso
                                       tcui.isEnable Then
                                    Dim v As ClassVehicleInfo =
                                            Me.vehicleInfoManager.GetVehicleInfoByTid(sd.MyTerminalID, _databaseStr,
                                                                                      False, False, -1)
                                    If Not v Is Nothing Then
                                        If v.VehicleEnableState Then
                                            tidListSendTo.Add(sd.MyTerminalID)
                                            ClassMyLog.WriteEntry($"{sd.MyTerminalID}审核通过,tidlist:{tidListSendTo.Count}")
                                        Else
                                            ClassMyLog.WriteEntry(String.Format("{0}已被管理员禁用,tidlist:{1}", sd.MyTerminalID,
                                                                                tidListSendTo.Count))
                                        End If
                                    Else
                                        ClassMyLog.WriteEntry($"{sd.MyTerminalID}没有记录,tidlist:{tidListSendTo.Count}")
                                    End If

                                Else
                                    ClassMyLog.WriteEntry($"{sd.MyTerminalID}审核未通过,tidlist:{tidListSendTo.Count}")
                                End If
                            Next
                        End If

                        ' Only terminals known to tm are actually sent the call; the sent-to list
                        ' saved next still includes every chosen driver.
                        SendCallMsgToDriver(tidListSendTo, tcm, callInfoBytes, callIndex)
                        ' The saved list is what grab, cancel and the other-driver notification
                        ' use to know who received this call.
                        tgsInfo.GetCallHash(callIndex).SaveDriverListSendedTo(callIndex, tidListSendTo)
                        If isNeedSendToTerminal Then
                            SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, tidImei, deviceType,
                                                       cuserType,
                                                       EnumTaxiCallAckResult.已应答_成功确认, serialNo, "", callIndex)
                        End If
                        ' The passenger reply carries the new index so later cancel, rating and
                        ' status requests can name the call.
                        Return callIndex
                    End If
                Else
                    ClassMyLog.WriteEntry(String.Format("判断{0}是禁用叫车电话", sendCId))
                    If isNeedSendToTerminal Then
                        SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, ip, port, tidImei, deviceType, cuserType,
                                                   EnumTaxiCallAckResult.失败_已禁用, serialNo, "叫车电话已禁止", 0)
                    End If
                    RaiseEvent RecTaxiCallMsg(Me, sm, tcm, callInfoBytes, EnumTaxiCallAckResult.失败_已禁用, -2,
                                              deviceType,
                                              isNeedInsert)
                    Return -3
                End If

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchCallMsgAdd" & ex.StackTrace)
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Asks the company for drivers within a radius starting at 0.2 and growing by 0.1 until at
        ''' least one is found or the radius reaches 5. For example, an empty result at 0.2 and 0.3
        ''' and a hit at 0.4 return the 0.4 list. If none is found, the last, empty list is
        ''' returned.
        ''' </summary>
        Public Function GetNearBy(ByVal companyID As String, ByVal lng As Double, ByVal lat As Double) As List(Of ClassSendMsg)
            Dim gs As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(companyID)
            Dim smList As New List(Of ClassSendMsg)
            Dim maxValue As Integer = 5
            Dim iStart As Double = 0.2
            While iStart < maxValue
                smList = gs.GetSmListByDistance(lng, lat, iStart)
                If smList.Count > 0 Then
                    Exit While
                End If
                iStart = iStart + 0.1
            End While
            Return smList
        End Function
        ''' <summary>
        ''' Single search at the given radius, with no widening.
        ''' </summary>
        Public Function GetNearByOnly(ByVal companyID As String, ByVal lng As Double, ByVal lat As Double,
                                      ByVal minDistance As Decimal) As List(Of ClassSendMsg)

            Dim gs As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(companyID)
            Dim smList As New List(Of ClassSendMsg)
            smList = gs.GetSmListByDistance(lng, lat, minDistance)
            Return smList
        End Function
        ''' <summary>
        ''' Passes the bounds and step through to the company's own ranged search.
        ''' </summary>
        Public Function GetNearByOnly(ByVal companyID As String, ByVal lng As Double, ByVal lat As Double, ByVal minDistance As Decimal, ByVal maxDistance As Decimal, ByVal interval As Integer) As List(Of ClassSendMsg)
            Dim gs As ClassAndroidUdpCompany = Me.companyManager.GetAndroidUdpComany(companyID)
            Dim smList As New List(Of ClassSendMsg)
            smList = gs.GetSmListByDistance(lng, lat, minDistance, maxDistance, interval)
            Return smList
        End Function

        ''' <summary>
        ''' Thread-pool entry point; unpacks the array built by the trip-end handler in its fixed
        ''' order and writes the route record.
        ''' </summary>
        Public Sub BatchWriteHistoryDataThread(ByVal o As Object)
            Dim companyID As String = o(0)
            Dim callIndex As UInt16 = o(1)
            Dim auucm As ClassAndroidUdpClientCallMsg = o(2)
            Dim fee As Decimal = o(3)
            Dim smList As List(Of ClassSendMsg) = o(4)
            Dim distance As Decimal = o(5)
            BatchWriteHistoryData(companyID, callIndex, auucm, fee, smList, distance)
        End Sub



        ''' <summary>
        ''' Writes one route record per trip unless one already exists for the same call index,
        ''' phone and plate. The positions are filtered by angle, longitude, latitude and the K
        ''' filter, then packed 8 bytes per point. For example, 3 surviving points give a 24-byte
        ''' roadPoints array. A Nothing list stores an empty array.
        ''' </summary>
        Public Sub BatchWriteHistoryData(ByVal companyID As String, ByVal callIndex As UInt16, ByVal auccm As ClassAndroidUdpClientCallMsg,
                                         ByVal fee As Decimal, ByVal smList As List(Of ClassSendMsg),
                                         ByVal distance As Decimal)
            Try
                If auccm Is Nothing Then
                    ClassMyLog.WriteEntry(String.Format("auccm is nothing companyID:{0}, callIndex:{1}, fee:{2}, smList.Count:{3}, distance:{4}",
                                                        companyID, callIndex, fee, smList.Count, distance))
                    Return
                End If
                If Me.historyRoadInfoManager Is Nothing Then
                    ClassMyLog.WriteEntry("historyRoadInfoManager is nothing")
                    Return
                End If
                Dim hr As ClassHistoryRoadInfo =
                      Me.historyRoadInfoManager.GetClassByRoadNameTidVehicleno(Me._databaseStr, callIndex.ToString,
                                                                               auccm.callPhone, auccm.ackVno)
                If hr Is Nothing Then
                    hr = New ClassHistoryRoadInfo
                    Dim roadPoints1() As Byte = {}
                    If Not smList Is Nothing Then
                        smList = FilterByAngle(smList)
                        smList = FilterByLng(smList)
                        smList = FilterByLat(smList)
                        smList = FilterByK(smList)
                        For Each sm As ClassSendMsg In smList
                            ' Each point is longitude then latitude, each as 4 bytes from
                            ' ConvertSingleToArrayL.
                            Dim roadPoints(7) As Byte
                            Dim roadPoint1() As Byte = ConvertSingleToArrayL(sm.MyRecLongtitude)
                            Array.Copy(roadPoint1, 0, roadPoints, 0, roadPoint1.Length)
                            roadPoint1 = ConvertSingleToArrayL(sm.MyRecLatitude)
                            Array.Copy(roadPoint1, 0, roadPoints, 4, roadPoint1.Length)
                            Dim tlen1 As Integer = roadPoints1.Length
                            ' ReDim Preserve allocates a larger array and copies the old bytes, so
                            ' the buffer grows by 8 bytes per point.
                            ReDim Preserve roadPoints1(roadPoints1.Length + roadPoints.Length - 1)
                            Array.Copy(roadPoints, 0, roadPoints1, tlen1, roadPoints.Length)
                        Next
                        ClassMyLog.WriteEntry("smlist isnot nothing")
                    End If
                    With hr
                        .createDate = Now
                        .departure = auccm.depAddr
                        .destination = auccm.destAddr
                        .distance = distance
                        ' Duration in whole seconds between the pickup and end stamps.
                        .duration = DateDiff(DateInterval.Second, auccm.startTime, auccm.endTime)
                        .endDate = auccm.endTime
                        ' The name combines company, call index and phone, for example
                        ' companyID-12-phone.
                        .roadName = auccm.companyID & "-" & callIndex & "-" & auccm.callPhone
                        .roadPoints = roadPoints1
                        .startDate = auccm.startTime
                        .terminalid = auccm.ackTid
                        .vehicleno = auccm.ackVno
                        .send_Company = auccm.companyID
                        .distanceInPrice = CType(auccm.navDistance, Double)
                        .set_Price = fee
                        .goods_name = auccm.callPhone
                        .goods_description = auccm.passengerTid
                        .details = $"{auccm.depLng},{auccm.depLat},{auccm.destLng},{auccm.destLat}"
                        .category_type = callIndex
                        .isBest = 0
                        ClassMyLog.WriteEntry("写入历史线路数据" & hr.ToString)
                    End With
                    Me.historyRoadInfoManager.Insert(Me._databaseStr, hr)
                Else
                    ClassMyLog.WriteEntry(String.Format("历史线路数据已存在,callIndex:{0},callPhone:{1},companyid:{2}", callIndex, auccm.callPhone, companyID))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchWriteHistoryData" & ex.StackTrace)
            End Try
        End Sub
        ''' <summary>
        ''' 4-byte pickup reply body: the echoed serial, then the call index.
        ''' </summary>
        Public Function GetPassengerOnCarAckBytes(ByVal callINdex As UInt16,
                                                  ByVal ackSerialNo As UInt16) As Byte()
            Dim passengerOnCarBytes(3) As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
            System.Array.Copy(tempBytes, 0, passengerOnCarBytes, i, tempBytes.Length)
            i = i + tempBytes.Length

            tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callINdex)
            System.Array.Copy(tempBytes, 0, passengerOnCarBytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            Return passengerOnCarBytes
        End Function
        ''' <summary>
        ''' 10-byte trip-end reply for the driver: echoed serial, call index, then distance and fee
        ''' each in hundredths as 6 BCD digits in 3 bytes. Distance 12.34 becomes 1234, and values
        ''' from 10000 up do not fit 6 digits.
        ''' </summary>
        Public Function GetDDOverAckBytes(ByVal callINdex As UInt16, ByVal ackSerialNo As UInt16,
                                          ByVal distance As Decimal, ByVal fee As Decimal) As Byte()
            Dim ackBytes(9) As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
            System.Array.Copy(tempBytes, 0, ackBytes, i, tempBytes.Length)
            i = i + tempBytes.Length

            tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callINdex)
            System.Array.Copy(tempBytes, 0, ackBytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = ModuleBCD.GetBCDArray(Int(distance * 100), 6, "GetDDOverAckBytes")
            System.Array.Copy(tempBytes, 0, ackBytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = ModuleBCD.GetBCDArray(Int(fee * 100), 6, "GetDDOverAckBytes1")
            System.Array.Copy(tempBytes, 0, ackBytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            Return ackBytes
        End Function
        '07.	查看订单状态-0xA0
        '应答体“状态”和应答体“订单ID”如果与请求体相同，则表示“订单未完成”。
        '如果不同为“订单完成”，这时根据“订单ID”获取PidTel。
        Public Function GetQueryDDAckBytes(ByVal serialNo As UInt16, ByVal callID As UInt16, ByVal orderStatus As EnumAppUdpCmd, ByVal passengerTid As String, ByVal departLng As Decimal, ByVal departLat As Decimal,
                                       ByVal dstLng As Decimal, ByVal dstLat As Decimal, ByVal passengerPhone As String, ByVal driverPhone As String, ByVal vno As String) As Byte()
            ' Body layout: serial, call ID, status byte, length-prefixed passenger terminal ID,
            ' four 4-byte BCD coordinates scaled by 100000, then length-prefixed passenger phone,
            ' plate and driver phone. The leading 6 in the size is 2+2+1+1. A string over 255
            ' bytes fails the length-byte conversion, which is caught and returns Nothing.
            Try
                Dim passengerTidBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(passengerTid)
                Dim passengerPhoneBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(passengerPhone)
                Dim vnoBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(vno)
                Dim driverPhoneBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(driverPhone)
                Dim bytes(6 + passengerTidBytes.Length + 4 + 4 + 4 + 4 + 1 + passengerPhoneBytes.Length + 1 + vnoBytes.Length + 1 + driverPhoneBytes.Length - 1) As Byte
                Dim i As Integer = 0
                Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(serialNo)
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length
                tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callID)
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length
                bytes(i) = orderStatus
                i = i + 1
                bytes(i) = passengerTidBytes.Length
                i = i + 1
                System.Array.Copy(passengerTidBytes, 0, bytes, i, passengerTidBytes.Length)
                i = i + passengerTidBytes.Length
                ' Int truncates, so 123.456789 is encoded as 12345678 in 8 BCD digits.
                tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(departLng * 100000.0), 8, "GetQueryDDAckBytes")
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length
                tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(departLat * 100000.0), 8, "GetQueryDDAckBytes")
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length
                tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(dstLng * 100000.0), 8, "GetQueryDDAckBytes")
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length
                tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(dstLat * 100000.0), 8, "GetQueryDDAckBytes")
                System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
                i = i + tempBytes.Length

                bytes(i) = passengerPhoneBytes.Length
                i = i + 1
                System.Array.Copy(passengerPhoneBytes, 0, bytes, i, passengerPhoneBytes.Length)
                i = i + passengerPhoneBytes.Length

                bytes(i) = vnoBytes.Length
                i = i + 1
                System.Array.Copy(vnoBytes, 0, bytes, i, vnoBytes.Length)
                i = i + vnoBytes.Length


                bytes(i) = driverPhoneBytes.Length
                i = i + 1
                System.Array.Copy(driverPhoneBytes, 0, bytes, i, driverPhoneBytes.Length)
                i = i + driverPhoneBytes.Length



                Return bytes
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetQueryDDAckBytes")
            End Try
            Return Nothing
        End Function
        '结束叫车应答
        Public Function GetDDOverAckBytes(ByVal callINdex As UInt16, ByVal distance As Decimal, ByVal fee As Decimal,
                                          ByVal passengerPhone As String, ByVal yingYunID As Integer,
                                          ByVal startTime As Date, ByVal endTime As Date, ByVal ackVno As String,
                                          ByVal yingYunZheng As String) As Byte()
            ' Trip-end notice for the passenger: call index, distance and fee in hundredths (3 BCD
            ' bytes each), length-prefixed phone, 4-byte vehicle serial, full-year BCD start and
            ' end dates, then length-prefixed plate and length-prefixed operator ID. The 9 in the
            ' size is 2+3+3+1 for the fixed fields before the phone.
            Dim passgengerPhoneBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(passengerPhone)
            Dim yingYunIDBytes As Byte() = CommonDll.ModulePublic.ConvertInt32ToArray(yingYunID)
            Dim ackVNoBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(ackVno)
            Dim startDateBytes As Byte() = NetLibrary.ModuleDate.ConvertDateToBcdFullYear(startTime)
            Dim endDateBytes As Byte() = NetLibrary.ModuleDate.ConvertDateToBcdFullYear(endTime)
            '营运证号
            Dim yingYunZhengBytes As Byte() = ModuleString.ConvertStringToArray(yingYunZheng)
            Dim bytes(9 + passgengerPhoneBytes.Length + yingYunIDBytes.Length + startDateBytes.Length +
                      endDateBytes.Length + 1 + ackVNoBytes.Length + 1 + yingYunZhengBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(callINdex)
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = ModuleBCD.GetBCDArray(Int(distance * 100), 6, "GetDDOverAckBytes")
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = ModuleBCD.GetBCDArray(Int(fee * 100), 6, "GetDDOverAckBytes1")
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length

            bytes(i) = passgengerPhoneBytes.Length
            i = i + 1
            System.Array.Copy(passgengerPhoneBytes, 0, bytes, i, passgengerPhoneBytes.Length)
            i = i + passgengerPhoneBytes.Length
            System.Array.Copy(yingYunIDBytes, 0, bytes, i, yingYunIDBytes.Length)
            i = i + yingYunIDBytes.Length
            System.Array.Copy(startDateBytes, 0, bytes, i, startDateBytes.Length)
            i = i + startDateBytes.Length
            System.Array.Copy(endDateBytes, 0, bytes, i, endDateBytes.Length)
            i = i + endDateBytes.Length
            'vno
            bytes(i) = ackVNoBytes.Length
            i = i + 1
            System.Array.Copy(ackVNoBytes, 0, bytes, i, ackVNoBytes.Length)
            i = i + ackVNoBytes.Length
            '长度一个字节 
            bytes(i) = yingYunZhengBytes.Length
            i = i + 1
            System.Array.Copy(yingYunZhengBytes, 0, bytes, i, yingYunZhengBytes.Length)
            i = i + yingYunZhengBytes.Length
            Return bytes
        End Function


        ''' <summary>
        ''' 3-byte reply body: 2-byte serial and a one-byte result.
        ''' </summary>
        Public Function GetNormalAckBytes(ByVal serialNO As UInt16, ByVal ackResult As EnumTaxiCallAckResult) As Byte()
            Dim bytes(2) As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(serialNO)
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = ackResult
            Return bytes
        End Function
        ''' <summary>
        ''' 3-byte body with the call index and a result.
        ''' </summary>
        Public Function GetQiangDanAckToOther(ByVal callINdex As UInt16,
                                              ByVal ackResult As EnumTaxiCallAckResult) As Byte()
            Dim bytes(2) As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(callINdex)
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = ackResult
            Return bytes
        End Function

        ''' <summary>
        ''' Grab reply body: echoed serial, result, call index, length-prefixed passenger terminal
        ''' ID, departure longitude and latitude as 4-byte BCD scaled by 100000, then the
        ''' length-prefixed passenger phone. Failure replies pass empty strings and zero
        ''' coordinates, giving a 16-byte body.
        ''' </summary>
        Public Function GetQiangDanDriverAckBytes(ByVal qdResult As EnumTaxiCallAckResult,
                                                  ByVal callIndex As UInt16, ByVal akcSerialNo As UInt16,
                                                  ByVal passengerTid As String, ByVal passengerDepartLng As Decimal,
                                                  ByVal passengerDepartLat As Decimal,
                                                  ByVal passengerPhone As String) As Byte()
            ' These two strings are ASCII-encoded here, unlike the other builders, which use
            ' ConvertStringToArray.
            Dim passengerTidBytes As Byte() = Encoding.ASCII.GetBytes(passengerTid)
            Dim passengerPhoneBytes As Byte() = Encoding.ASCII.GetBytes(passengerPhone)
            Dim i As Integer = 0
            Dim bytes((6 + passengerTidBytes.Length) + 4 + 4 + 1 + passengerPhoneBytes.Length - 1) As Byte
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(akcSerialNo)
            Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = qdResult
            i = i + 1
            tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
            Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = passengerTidBytes.Length
            i = i + 1
            Array.Copy(passengerTidBytes, 0, bytes, i, passengerTidBytes.Length)
            i = i + passengerTidBytes.Length
            tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(passengerDepartLng * 100000.0), 8, "GetQiangDanDriverAckBytes")
            Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(passengerDepartLat * 100000.0), 8, "GetQiangDanDriverAckBytes1")
            Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            '乘客电话
            bytes(i) = passengerPhoneBytes.Length
            i = i + 1
            Array.Copy(passengerPhoneBytes, 0, bytes, i, passengerPhoneBytes.Length)
            Return bytes
        End Function

        ''' <summary>
        ''' Grab-result body for the passenger and other drivers: call index, length-prefixed plate,
        ''' length-prefixed driver terminal ID, the driver's longitude and latitude as 4-byte BCD
        ''' scaled by 100000, then the length-prefixed driver phone.
        ''' </summary>
        Public Function GetCallResultACKBytes(ByVal callIndex As UInt16, ByVal ackVno As String,
                                              ByVal driverTid As String, ByVal driverPhone As String,
                                              ByVal driverSm As ClassSendMsg) As Byte()
            Dim ackVnoBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(ackVno)
            Dim driverTidBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(driverTid)
            Dim driverPhoneBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(driverPhone)
            Dim bytes(3 + ackVnoBytes.Length + 1 + driverTidBytes.Length + 4 + 4 + 1 + driverPhoneBytes.Length - 1) _
                As Byte
            Dim i As Integer = 0
            Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = ackVnoBytes.Length
            i = i + 1
            System.Array.Copy(ackVnoBytes, 0, bytes, i, ackVnoBytes.Length)
            i = i + ackVnoBytes.Length
            bytes(i) = driverTidBytes.Length
            i = i + 1
            System.Array.Copy(driverTidBytes, 0, bytes, i, driverTidBytes.Length)
            i = i + driverTidBytes.Length
            tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(CType(driverSm.MyRecLongtitude, Double) * 100000), 8, "")
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            tempBytes = NetLibrary.ModuleBCD.GetBCDArray(Int(CType(driverSm.MyRecLatitude, Double) * 100000), 8, "")
            System.Array.Copy(tempBytes, 0, bytes, i, tempBytes.Length)
            i = i + tempBytes.Length
            bytes(i) = driverPhoneBytes.Length
            i = i + 1
            System.Array.Copy(driverPhoneBytes, 0, bytes, i, driverPhoneBytes.Length)
            Return bytes
        End Function


        '发送透明传输方法到手机
        Public Sub SendTransData(ByVal tid As String, ByVal deviceType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal transEntireData() As Byte)
            ' Forwards a relay body, the transEntireData from RecDataTrans, to a terminal under
            ' 转发数据转发; it is kept for resend until acknowledged.
            Try
                SendCommandToTer(EnumAppUdpCmd.转发数据转发, transEntireData, tid, deviceType, userType)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTransdata")
            End Try
        End Sub


        ''' <summary>
        ''' Appends the 2-byte call index to the forwarded call body and sends it under 通知司机有乘客叫车 to
        ''' each driver known to tm. This command is excluded from sendCmdList, so it is not resent.
        ''' The send uses the call's source device type.
        ''' </summary>
        Public Sub SendCallMsgToDriver(ByVal tidList As List(Of String), ByVal tcm As ClassTaxiCallMsg,
                                       ByVal callInfoBytes() As Byte, ByVal callIndex As UInt16)
            Try

                '再发送callinfo给所有司机
                Dim callIndexBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
                ' ReDim Preserve makes a new, longer array for this parameter, so the caller's
                ' array is not lengthened.
                Dim i As Integer = callInfoBytes.Length
                ReDim Preserve callInfoBytes(callInfoBytes.Length + 2 - 1)
                Array.Copy(callIndexBytes, 0, callInfoBytes, i, callIndexBytes.Length)
                Dim sb As New StringBuilder
                For Each tid As String In tidList
                    Dim v As ClassTerminalLoginInfo = Me.tm.IsContainsTerminal(tid)
                    If Not v Is Nothing Then
                        SendCommandToTer(EnumAppUdpCmd.通知司机有乘客叫车, callInfoBytes, tid, tcm.callSrc,
                                         EnumClientUserType.汇联出租车)
                        sb.Append("," & tid)
                    End If
                Next
                ClassMyLog.WriteEntry(String.Format("给司机发送信息{0}, callindex:{1},tcm:{2}", sb.ToString, callIndex,
                                                    ClassJSONHelper.JsSerializeShared(Of ClassTaxiCallMsg)(tcm)))
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCallMsgToDriver")
            End Try
        End Sub

        ''' <summary>
        ''' Body of a 2-byte length followed by the converted text.
        ''' </summary>
        Public Function GetSendMsgBytes(ByVal content As String) As Byte()
            Dim contentBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(content)
            Dim bytes(2 + contentBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim lenBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(contentBytes.Length)
            System.Array.Copy(lenBytes, 0, bytes, i, lenBytes.Length)
            i = i + lenBytes.Length
            System.Array.Copy(contentBytes, 0, bytes, i, contentBytes.Length)
            Return bytes
        End Function
        ''' <summary>
        ''' Three fields, each a 2-byte length followed by text: phone, departure address,
        ''' destination address.
        ''' </summary>
        Public Function GetPassengerVoiceCallMsgBytes(ByVal phone As String, ByVal depAddr As String, ByVal destAddr As String) As Byte()
            Dim depBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(depAddr)
            Dim destBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(destAddr)
            Dim phoneBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(phone)
            Dim bytes(2 + phoneBytes.Length + 2 + depBytes.Length + 2 + destBytes.Length - 1) As Byte
            Dim i As Integer = 0
            Dim lenBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(phoneBytes.Length)
            System.Array.Copy(lenBytes, 0, bytes, i, lenBytes.Length)
            i = i + lenBytes.Length
            System.Array.Copy(phoneBytes, 0, bytes, i, phoneBytes.Length)
            i = i + phoneBytes.Length
            lenBytes = NetLibrary.ModulePacket.ConvertShortToArray(depBytes.Length)
            System.Array.Copy(lenBytes, 0, bytes, i, lenBytes.Length)
            i = i + lenBytes.Length
            System.Array.Copy(depBytes, 0, bytes, i, depBytes.Length)
            i = i + depBytes.Length
            lenBytes = NetLibrary.ModulePacket.ConvertShortToArray(destBytes.Length)
            System.Array.Copy(lenBytes, 0, bytes, i, lenBytes.Length)
            i = i + lenBytes.Length
            System.Array.Copy(destBytes, 0, bytes, i, destBytes.Length)
            i = i + destBytes.Length
            Return bytes
        End Function

        ''' <summary>
        ''' Sends a command to a terminal by ID. It builds the frame, stores it in sendCmdList under
        ''' the terminal and the frame's serial, and raises NeedSendToTerminal if tm knows the
        ''' terminal. A terminal not yet logged in still has the frame stored, and it goes out with
        ''' the next packet that terminal sends.
        ''' </summary>
        Public Sub SendCommandToTer(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String,
                                    ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
            Try
                Dim sendSerialNo As UInt16
                Dim escapeBytes As Byte() = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                ' New-call notices are not stored, so they are never resent through the
                ' pending-command path.
                If cmd <> EnumAppUdpCmd.通知司机有乘客叫车 Then
                    If Me.sendCmdList.isContainsKey(tid) Then
                        With Me.sendCmdList.GetValue(tid)
                            If Not .ContainsKey(sendSerialNo) Then
                                .Add(sendSerialNo, escapeBytes)
                            End If
                        End With
                    Else
                        ' A synchronized table is used because it can be read by the packet
                        ' handler and written by senders on other threads.
                        Dim ht As Hashtable = Hashtable.Synchronized(New Hashtable)
                        ht.Add(sendSerialNo, escapeBytes)
                        Me.sendCmdList.Add(tid, ht, 0)
                    End If
                End If

                Dim v As ClassTerminalLoginInfo = Me.tm.IsContainsTerminal(tid)
                If Not v Is Nothing Then
                    RaiseEvent NeedSendToTerminal(escapeBytes, v.tIP, v.tPort, escapeBytes)
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTer")
            End Try
        End Sub

        ''' <summary>
        ''' Writes the whole pending-command table to udpCmd.mem, replacing any earlier file.
        ''' </summary>
        Public Sub SaveCmdHash()
            SaveMemFileFromHashtable(Me.cmdHashFile, Me.sendCmdList, "SaveCmdHash", FileMode.Create)
        End Sub


        ''' <summary>
        ''' Loads the table back; a failed or empty read keeps the current table.
        ''' </summary>
        Public Sub ReadCmdHash()
            Dim ht As ClassHashtableHelper(Of Hashtable) = ReadMemFile2Hashtable(Of ClassHashtableHelper(Of Hashtable))(Me.cmdHashFile)
            If Not ht Is Nothing Then
                Me.sendCmdList = ht
            End If
        End Sub
        ''' <summary>
        ''' Clears one stored frame once the terminal has acknowledged that serial; an unknown
        ''' terminal or serial is ignored.
        ''' </summary>
        Public Sub RemoveCmdBySerialNo(ByVal tid As String, ByVal ackSerialNo As UInt16)
            Dim ht As Hashtable = Me.sendCmdList.GetValue(tid)
            If Not ht Is Nothing AndAlso ht.ContainsKey(ackSerialNo) Then
                ht.Remove(ackSerialNo)
            End If
        End Sub

        ''' <summary>
        ''' Builds an outgoing frame: head marker, new serial from GetSerialNo, command, user type,
        ''' device type, terminal-ID length and ASCII ID, 2-byte content length, content, then one
        ''' byte not set here and the end marker. The total is 13 + ID length + content length. The
        ''' serial is returned through sendSerialNo for bookkeeping.
        ''' </summary>
        Public Function Escape(ByVal tid As String, ByVal content() As Byte,
                               ByVal cmd As EnumAppUdpCmd, ByVal deviceType As EnumAccessDeviceType,
                               ByVal userType As EnumClientUserType, ByRef sendSerialNo As UInt16) As Byte()
            Dim tidBytes As Byte() = Encoding.ASCII.GetBytes(tid)
            Dim bytes(5 + tidBytes.Length + 2 + 1 + 2 + content.Length + 1 + 2 - 1) As Byte
            Dim i As Integer = 0
            Dim tempByteArray() As Byte = {}
            '消息头
            Array.Copy(headBytes, 0, bytes, i, headBytes.Length)
            i = i + headBytes.Length
            '序号
            sendSerialNo = GetSerialNo()
            tempByteArray = NetLibrary.ModulePacket.ConvertShortToArray(sendSerialNo)
            System.Array.Copy(tempByteArray, 0, bytes, i, tempByteArray.Length)
            i = i + tempByteArray.Length
            '行动
            bytes(i) = cmd
            i = i + 1
            '客户端类型
            bytes(i) = userType
            i = i + 1
            '设备类型
            bytes(i) = deviceType
            i = i + 1
            '终端tid长度
            bytes(i) = tidBytes.Length
            i = i + 1
            '终端tid
            System.Array.Copy(tidBytes, 0, bytes, i, tidBytes.Length)
            i = i + tidBytes.Length
            '信息长度
            tempByteArray = NetLibrary.ModulePacket.ConvertShortToArray(content.Length)
            System.Array.Copy(tempByteArray, 0, bytes, i, tempByteArray.Length)
            i = i + tempByteArray.Length
            '信息内容
            System.Array.Copy(content, 0, bytes, i, content.Length)
            i = i + content.Length
            i = i + 1
            System.Array.Copy(endBytes, 0, bytes, i, endBytes.Length)
            Return bytes
        End Function
        ''' <summary>
        ''' Multimedia reply body: echoed serial, result, length-prefixed path; sent straight to the
        ''' given address, not stored for resend.
        ''' </summary>
        Public Sub SendCommandMultiMediaAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String,
                              ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal multiMediaDir As String)
            Try
                Dim contentBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(multiMediaDir)
                Dim content(4 + contentBytes.Length - 1) As Byte
                Dim i As Integer = 0
                Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = result
                i = i + 1
                content(i) = contentBytes.Length
                i = i + 1
                System.Array.Copy(contentBytes, 0, content, i, contentBytes.Length)
                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandMultiMediaAckToTer")
            End Try
        End Sub
        ''' <summary>
        ''' Call reply body: echoed serial, result, call index, length-prefixed reason; sent to the
        ''' given address and not stored.
        ''' </summary>
        Public Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String,
                              ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)
            Try

                Dim contentBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(failReason)
                Dim content(6 + contentBytes.Length - 1) As Byte
                Dim i As Integer = 0
                Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = result
                i = i + 1
                tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = contentBytes.Length
                i = i + 1
                System.Array.Copy(contentBytes, 0, content, i, contentBytes.Length)

                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
            End Try

        End Sub


        Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String,
                                       ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal content() As Byte, ByVal ackSerialNo As UInt16)
            Try
                ' Nothing is sent when the address is empty.
                If ip.Length = 0 Then
                    Return
                End If
                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
            End Try
        End Sub

        ''' <summary>
        ''' Temp-group notice body: operation byte, length-prefixed operator name, 4-byte group ID,
        ''' length-prefixed group name. The leading 2 in the size covers the operation byte and the
        ''' name length.
        ''' </summary>
        Public Sub SendTempGroupChangeToTer(ByVal ip As String, ByVal port As Integer, ByVal tid As String,
                                    ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal oprMan As String, ByVal tempGroupId As Integer, ByVal tempGroupName As String, ByVal oprState As EnumDatabaseOprState)
            Try

                Dim oprManBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(oprMan)
                Dim contentBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(tempGroupName)
                Dim content(2 + oprManBytes.Length + 4 + 1 + contentBytes.Length - 1) As Byte
                Dim i As Integer = 0
                content(i) = oprState
                i = i + 1

                content(i) = oprManBytes.Length
                i = i + 1
                System.Array.Copy(oprManBytes, 0, content, i, oprManBytes.Length)
                i = i + oprManBytes.Length
                Dim tempBytes As Byte() = CommonDll.ModulePublic.ConvertInt32ToArray(tempGroupId)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length

                content(i) = contentBytes.Length
                i = i + 1
                System.Array.Copy(contentBytes, 0, content, i, contentBytes.Length)
                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, EnumAppUdpCmd.临时分组变化通知, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTempGroupChangeToTer")
            End Try
        End Sub


        ''' <summary>
        ''' Short reply with a 3-byte body, echoed serial plus result, sent to the given address and
        ''' not stored for resend.
        ''' </summary>
        Public Sub SendCommandAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal ip As String, ByVal port As Integer, ByVal tid As String,
                                       ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType, ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16)
            Try

                Dim content(2) As Byte
                Dim i As Integer = 0
                Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = CType(result, Byte)
                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandAckToTer")
            End Try

        End Sub
        ''' <summary>
        ''' Sends once to the address tm holds; if the terminal is not logged in nothing is sent or
        ''' stored.
        ''' </summary>
        Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
            Try
                Dim tli As ClassTerminalLoginInfo = tm.IsContainsTerminal(tid)
                If Not tli Is Nothing Then
                    Dim sendSerialNo As UInt16
                    Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                    RaiseEvent NeedSendToTerminal(bytes, tli.tIP, tli.tPort, bytes)
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
            End Try
        End Sub

        ''' <summary>
        ''' Sends once to an explicit address without consulting tm or storing the frame.
        ''' </summary>
        Public Sub SendCommandToTerDirect(ByVal cmd As EnumAppUdpCmd, ByVal content() As Byte, ByVal ip As String, ByVal port As Integer, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType)
            Try

                Dim sendSerialNo As UInt16
                Dim bytes() As Byte = Escape(tid, content, cmd, clientType, userType, sendSerialNo)
                RaiseEvent NeedSendToTerminal(bytes, ip, port, bytes)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandToTerDirect")
            End Try
        End Sub

        ''' <summary>
        ''' Logs frames the splitter rejected, in hex, when the splitter asks for it.
        ''' </summary>
        Private Sub packetManager_RecEntirePacketLog(ByVal sender As Object, ByVal entirePakcet() As Byte,
                                                     ByVal isWriteLog As Boolean) _
         Handles packetManager.RecEntirePacketLog
            If isWriteLog Then
                ClassMyLog.WriteEntry(String.Format("收到错误的数据包：{0}", BitConverter.ToString(entirePakcet)))
            End If

        End Sub


        ''' <summary>
        ''' When a company reports that a call got no driver, the passenger is sent 应答超时 with serial
        ''' 0, since nothing is being answered, and with the call's index.
        ''' </summary>
        Private Sub companyManager_NeedSendTimeOutEvent(ByVal sender As Object, ByVal cm As ClassAndroidUdpClientCallMsg, ByVal companyID As String) Handles companyManager.NeedSendTimeOutEvent
            Try
                SendCommandCallMsgAckToTer(EnumAppUdpCmd.乘客叫车应答, cm.passengerTid, EnumAccessDeviceType.Android手机, EnumClientUserType.汇联出租车, EnumTaxiCallAckResult.应答超时, 0, "超时无应答", cm.callID)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "companyManager_NeedSendTimeOutEvent")
            End Try

        End Sub

        ''' <summary>
        ''' Same body as the address-based overload, but the destination comes from tm through
        ''' SendCommandToTerDirect, so an offline passenger gets nothing.
        ''' </summary>
        Public Sub SendCommandCallMsgAckToTer(ByVal cmd As EnumAppUdpCmd, ByVal tid As String, ByVal clientType As EnumAccessDeviceType, ByVal userType As EnumClientUserType,
                                            ByVal result As EnumTaxiCallAckResult, ByVal ackSerialNo As UInt16, ByVal failReason As String, ByVal callIndex As UInt16)
            Try

                Dim contentBytes As Byte() = NetLibrary.ModuleString.ConvertStringToArray(failReason)
                Dim content(6 + contentBytes.Length - 1) As Byte
                Dim i As Integer = 0
                Dim tempBytes As Byte() = NetLibrary.ModulePacket.ConvertShortToArray(ackSerialNo)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = result
                i = i + 1
                tempBytes = NetLibrary.ModulePacket.ConvertShortToArray(callIndex)
                System.Array.Copy(tempBytes, 0, content, i, tempBytes.Length)
                i = i + tempBytes.Length
                content(i) = contentBytes.Length
                i = i + 1
                System.Array.Copy(contentBytes, 0, content, i, contentBytes.Length)
                SendCommandToTerDirect(cmd, content, tid, clientType, userType)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendCommandCallMsgAckToTer")
            End Try
        End Sub
    End Class


End Namespace
