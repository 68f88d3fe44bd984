Imports CommonDll
Imports NetLibrary
Imports System.Text
Imports System.Data.sqlClient
Imports System.Threading
Imports System.IO
Imports Newtonsoft.Json
Imports WindowsControlLibrary.GaoDe

Namespace Voice
''' <summary>
''' Central dispatcher for a taxi voice-dispatch server. Online terminal groups are held in
''' voiceHash as ClassTaxiVoiceUserID objects, keyed by the userID in each frame header. BatchRec
''' splits raw socket bytes into frames and BatchRecEntirePacket routes each frame by command. Call,
''' grab and position work is delegated to the group object. This class builds reply payloads,
''' checks the blacklist and cancellations, and re-raises group events to its own subscribers.
''' Per-group counters are written to .mem files by SaveVoiceHash, read back by ReadVoiceHash and
''' applied when a group is first created.
''' </summary>
<Serializable()> _
Public Class ClassTaxiVoiceManager

    Dim yuJingSmsManager As New ClassYujingSmsManager
    ''' <summary>
    ''' EndTaxiDriverHttp uses this to write a driver-ack record with empty driver fields when the
    ''' stored call message shows the passenger cancelled the order.
    ''' </summary>
    Dim taxiDriverAckInfoManager As New ClassTaxiDriverAckInfoManager
    ''' <summary>
    ''' Created by the constructor and handed to every group through BatchEndUpLoadVoice and
    ''' BatchFirstVoice. BatchRecEntirePacket removes a terminal's pending entry, keyed by the
    ''' pending command and the tid, when a 叫车语音下发确认 or 非语音叫车下发确认 arrives.
    ''' </summary>
    Dim voiceSendCache As ClassTaxiVoiceSendCache
    ''' <summary>
    ''' Filled by INitZipCode from the database. GetServerZipCode maps a departure address to the
    ''' region and city used to pick companies. CompactAddrXian shortens addresses before they go
    ''' into call text or the announced grab address.
    ''' </summary>
    Private zipCodeManager As New ClassZipCodeManager

    ''' <summary>
    ''' Frame delimiters of the terminal protocol. BatchRec searches for the head byte to find where
    ''' a frame starts. BatchRec and GetAckCmd both write or compare the same two values as
    ''' literals.
    ''' </summary>
    Private Const headFlag As Byte = &H7E
    Private Const endFlag As Byte = &H7F

    '禁止叫车的电话号码
    Dim blackPhoneHash As New ClassHashtableHelper(Of ClassTaxiCallPhoneBlack)

    ''' <summary>
    ''' SetVehicleinfoManager swaps this as a whole. The driver-ack paths look up the grabbing
    ''' vehicle by the last 12 characters of its tid to get the plate number, owner phone and owner
    ''' name.
    ''' </summary>
    Private vehicleInfoManager As New ClassVehicleInfoManager
    ''' <summary>
    ''' Loaded in INitZipCode. Supplies the company list that text-call dispatch scans by address.
    ''' Also supplies the company name, service phone and isSendSms flag used to compose the
    ''' passenger SMS after a successful grab.
    ''' </summary>
    Private taxiCompanyInfoManager As New ClassTaxiCompanyInfoManager

    ''' <summary>
    ''' BatchRec raises this for input it cannot frame: fewer than 21 bytes, no head byte with at
    ''' least 21 bytes after it, or a frame whose end byte is not 0x7F. The raw buffer is passed
    ''' both as sender and as errPacket.
    ''' </summary>
    Public Delegate Sub RecErrPacketEventHandler(ByVal o As Object, ByVal errPacket As Byte(), ByVal remainPacket As Byte())

    ''' <summary>
    ''' Raised once a grab succeeds, after the plate and address have been broadcast to the group.
    ''' Carries the winning terminal, plate, driver phone, call index, company, passenger phone,
    ''' reverse-geocoded address and the grab position.
    ''' </summary>
    Public Delegate Sub RecDriverAckEventHandler(ByVal o As Object, ByVal ackTid As String, ByVal ackVno As String, ByVal ackDriverPhone As String, _
                                                  ByVal callIndex As UInt16, ByVal companyID As String, ByVal callPhoneNum As String, _
                                                  ByVal driverAddr As String,
                                                  ByVal callSrc As EnumAccessDeviceType,
                                                  ByVal ackLng As Double, ByVal ackLat As Double)

    ''' <summary>
    ''' Raised for every outcome of grab handling. Failure paths pass empty strings for the driver
    ''' fields together with the failure code. Success paths pass plate, driver phone, address,
    ''' company name and the formatted SMS text, including when the company has SMS sending
    ''' disabled.
    ''' </summary>
    Public Delegate Sub SendTaxiCallSmsEventHandler(ByVal o As Object, ByVal callPhone As String, ByVal ackTid As String, ByVal ackVno As String,
                                                     ByVal ackDriverPhone As String, ByVal ackAddr As String,
                                                     ByVal taxiCompanyName As String,
                                                     ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16,
                                                     ByVal companyID As String, ByVal sendSms As String, ByVal callSrc As EnumAccessDeviceType,
                                                     ByVal lng As Decimal, ByVal lat As Decimal)
    ''' <summary>
    ''' Raised for 人工派单消息转发 with the passenger phone read from the packet and the tid that sent it.
    ''' </summary>
    Public Delegate Sub NeedSendCallPhoneToMobileEventHandler(ByVal o As Object, ByVal callPhone As String, ByVal ackTid As String)

    ''' <summary>
    ''' Raised after a successful grab. The non-voice path fills departure and destination from the
    ''' stored call message; the voice path passes empty strings for both.
    ''' </summary>
    Public Delegate Sub NeedSendCallUserinfoToDriverEventHandler(ByVal sender As Object, ByVal callPhone As String,
                                                                  ByVal depAddr As String, ByVal destAddr As String,
                                                                  ByVal ackTid As String, ByVal ackVno As String)

    ''' <summary>
    ''' Same signature as the per-group TaxiCallVoiceRcvEnd event, which TaxiCallVoiceRcvEndSubEvent
    ''' forwards unchanged to subscribers of this class.
    ''' </summary>
    Public Delegate Sub TaxiCallVoiceRcvEndEventHandler(ByVal o As Object, ByVal phoneNum As String,
                                                         ByVal callSrc As EnumAccessDeviceType, _
                                                         ByVal callChannel As Byte, _
                                                         ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, _
                                                         ByVal callData As Byte(), ByVal dbSn As Integer)
    ''' <summary>
    ''' Raised while handling 申请上传叫车语音, either with 成功 and the new call serial or with a failure
    ''' code and serial 0. Coordinates come from the terminal's stored position, from a fresh
    ''' ClassSendMsg when none is stored, or are zero when the group is missing.
    ''' </summary>
    Public Delegate Sub TaxiCallEventHandler(ByVal o As Object, ByVal phoneNum As String,
                                                ByVal callSrc As EnumAccessDeviceType,
                                                ByVal callChannel As Byte,
                                                ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16,
                                                ByVal companyID As String, ByVal callData As Byte(),
                                                ByVal lng As Decimal, ByVal lat As Decimal)
    ''' <summary>
    ''' Raised at the end of INitZipCode so listeners receive the freshly loaded zip-code and
    ''' company managers.
    ''' </summary>
    Public Delegate Sub DBInitOkEventHandler(ByVal sender As Object, ByVal zipCodeManager As ClassZipCodeManager, ByVal tci As ClassTaxiCompanyInfoManager)

    ''' <summary>
    ''' Database access for call messages. It reads a message by call id and passenger phone. It
    ''' also updates a message row with a call id, or -2 when no company matches, together with the
    ''' shortened departure address.
    ''' </summary>
    Dim taxiCallMsgManager As New ClassTaxiCallMsgManager

    ''' <summary>
    ''' Signature of the per-group userCallAckEvent, which userCallAck re-raises unchanged.
    ''' </summary>
    Public Delegate Sub userCallAckEventEventHandler(ByVal o As Object, ByVal callDate As Date, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType,
                                                      ByVal userID As String, ByVal acked As EnumTaxiCallAckResult, ByVal callData As Byte())
    ''' <summary>
    ''' Signature of the per-group speakOverEvent, which SubSpeakOverEvent re-raises unchanged.
    ''' </summary>
    Public Delegate Sub SpeakOverEventEventHandler(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data As Byte(), ByVal userID As String)

    ''' <summary>
    ''' Composite format string for the passenger SMS, set by the constructor. Arguments are filled
    ''' as {0} CR LF, {1} driver phone, {2} address, {3} plate, {4} company name, {5} service phone
    ''' and {6} driver name. Every '#' is removed from the result. A template using an index above 6
    ''' makes String.Format throw, and the surrounding Try logs it.
    ''' </summary>
    Dim _callSmsModel As String = ""

    ''' <summary>
    ''' Logging flag fixed at construction. Used where no per-packet flag is at hand:
    ''' SendDataToSingle, SendTTS, SendPincheCancelCmd and the grab result callbacks raised by
    ''' groups.
    ''' </summary>
    Dim _isWriteFileLog As Boolean = False

    ''' <summary>
    ''' Returns the manager object itself, so a caller sees data that INitZipCode later loads into
    ''' the same instance.
    ''' </summary>
    Public Function GetZipCodeManager() As ClassZipCodeManager
        Return Me.zipCodeManager
    End Function

    ''' <summary>
    ''' Only the reference is replaced. Grab handling that runs afterwards reads vehicle data from
    ''' the new manager.
    ''' </summary>
    Public Sub SetVehicleinfoManager(ByVal viManager As ClassVehicleInfoManager)
        ClassMyLog.WriteEntry(String.Format("发现车辆变化，重新设置vehicleInfoManager"))
        Me.vehicleInfoManager = viManager
    End Sub

    '设置黑名单电话列表
    Public Sub SetBlackPhoneList(ByVal bpl As List(Of ClassTaxiCallPhoneBlack))
        ' Passing Nothing leaves the current blacklist untouched. Otherwise the table is emptied
        ' and rebuilt keyed by tel, storing each item's Clone() result.
        If bpl IsNot Nothing Then
            Me.blackPhoneHash.Clear()
            For Each item In bpl
                Me.blackPhoneHash.Add(item.tel, item.Clone(), 0)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Concatenates the position messages of every group in voiceHash. An empty table gives an
    ''' empty list.
    ''' </summary>
    Public Function GetPositionList() As List(Of ClassSendMsg)
        Dim positionMsg As New List(Of ClassSendMsg)
        For Each ctui As ClassTaxiVoiceUserID In Me.voiceHash.GetList
            positionMsg.AddRange(ctui.GetPositionList())
        Next

        Return positionMsg
    End Function

    ''' <summary>
    ''' Asks each group in turn. The first group that sets isFinded owns the terminal, and its
    ''' result string is returned. A group that returns without setting isFinded does not stop the
    ''' search. If no group knows dstTid the not-configured text comes back, and an exception yields
    ''' the system-failure text instead.
    ''' </summary>
    Public Function SendDataToSingle(ByVal dstTid As String, ByVal vData As Byte()) As String
        Dim result As String
        Try

            For Each ctui As ClassTaxiVoiceUserID In Me.voiceHash.GetList
                If ctui IsNot Nothing Then
                    Dim isFinded As Boolean = False
                    result = ctui.SendDataToSingle(vData, dstTid,
                                                   False, _isWriteFileLog, isFinded)

                    If isFinded Then
                        Return result
                    End If
                End If
            Next

            Return "发送失败，未处理，终端未配置？"
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendDataToSingle")
        End Try

        Return "发送失败，系统服务失败！"
    End Function


    ''' <summary>
    ''' Returns the login info from the first group that knows dstTid. Returns Nothing if no group
    ''' does or if the scan throws.
    ''' </summary>
    Public Function IsContainsTerminal(ByVal dstTid As String) As ClassTerminalLoginInfo
        '判断是否登陆
        Try

            For Each ctui As ClassTaxiVoiceUserID In Me.voiceHash.GetList
                If ctui IsNot Nothing Then
                    Dim cti As ClassTerminalLoginInfo = ctui.IsContainsTerminal(dstTid)
                    If cti IsNot Nothing Then
                        Return cti
                    End If
                End If
            Next

            Return Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 单独处理TTS下发
    ''' </summary>
    Public Function SendTTS(ByVal dstTid As String, ByVal msgContent As String) As String
        '判断是否登陆
        Try
            ' Separates a terminal unknown to every group from one whose socket reports Connected
            ' = False. Only a connected terminal gets the TTS frame.
            Dim tii As ClassTerminalLoginInfo = IsContainsTerminal(dstTid)
            If tii Is Nothing Then
                Return "终端不在线，配置是否正常？"
            ElseIf tii.ITcp.Connected = False Then
                Return "终端不在线"
            Else
                Dim msg As Byte() = ModuleString.ConvertStringToArray(msgContent)
                ' Payload layout: five leading bytes left at zero, one byte holding the text
                ' length, then the text bytes. For a 10-byte text the array has 16 bytes, byte 5
                ' holds 10, and bytes 6 to 15 hold the text. "发送成功" means the send call was made.
                ' The terminal's 文字播报下发应答 reply is only logged in BatchRecEntirePacket.
                Dim totalData As Byte() = New Byte(5 + msg.Length - 1 + 1) {}

                Dim index As Integer = 0
                index += 5
                totalData(index) = msg.Length
                index += 1

                Array.Copy(msg, 0, totalData, index, msg.Length)

                ModuleFunction.SendAckCmd(EnumVoiceCmd.文字播报下发,
                                          EnumVoiceCmdResult.成功,
                                          totalData, tii.ITcp, _isWriteFileLog, dstTid)

                Return "发送成功"
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendTTS")
        End Try

        Return "发送失败，系统服务失败！"
    End Function

    ''' <summary>
    ''' Snapshot of per-group state. The three persisted tables are emptied, then rebuilt from the
    ''' live groups: next call index, driver-ack records and successful-call records, each keyed by
    ''' UserId. Entries that InitCallIDByUserID has not yet consumed are discarded here. Each group
    ''' has its own Try, so a failure skips that group's remaining entries without stopping the
    ''' rest. A duplicate key on the plain Hashtable is one such failure, because Hashtable.Add
    ''' throws on an existing key.
    ''' </summary>
    Public Sub SaveVoiceHash()
        Try
            lastUserIdCallIdHash.Clear()
            lastDriverAckHash.Clear()
            Me.phoneCallSuccessHash.Clear()
            For Each item As ClassTaxiVoiceUserID In voiceHash.GetList()
                Try
                    Dim lastUserIdCallId As ClassTaxiUserIDCallID = lastUserIdCallIdHash.GetValue(item.UserId)
                    If lastUserIdCallId Is Nothing Then
                        lastUserIdCallId = New ClassTaxiUserIDCallID(item.UserId, item.GetCallIndex())
                        lastUserIdCallIdHash.Add(item.UserId, lastUserIdCallId, 0)
                        ClassMyLog.WriteEntry(String.Format("保存,userID:{0},callIndex:{1}", lastUserIdCallId.UserID, lastUserIdCallId.CallID))
                    End If

                    '叫车成功
                    lastDriverAckHash.Add(item.UserId, item.GetdriverAckRecordHash)

                    phoneCallSuccessHash.Add(item.UserId, item.GetCallSuccessHash(), 0)
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveVoiceHash111")
                End Try
            Next

            ' FileMode.Create truncates any earlier file, so each save fully replaces the previous
            ' snapshot.
            ModuleMem.SaveMemFileFromHashtable(voiceHashFile, lastUserIdCallIdHash, "SaveVoiceHashFile", FileMode.Create)
            ModuleMem.SaveMemFileFromHashtable(driverAckHashFile, lastDriverAckHash, "SaveDriverAckHashFile", FileMode.Create)
            ModuleMem.SaveMemFileFromHashtable(phoneCallSuccessFile, phoneCallSuccessHash, "SavephoneCallSuccessHash", FileMode.Create)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SaveVoiceHash")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the three snapshot files written by SaveVoiceHash. A table is replaced only when its
    ''' read returns an object; otherwise the current table, initially empty, stays. Run this before
    ''' terminals log in, because ChannelUpdate applies these tables through InitCallIDByUserID at
    ''' the moment a group is created.
    ''' </summary>
    Public Sub ReadVoiceHash()
        Try
            Dim lastUserIdCallId As ClassHashtableHelper(Of ClassTaxiUserIDCallID) = ModuleMem.ReadMemFile2Hashtable(Of ClassHashtableHelper(Of ClassTaxiUserIDCallID))(voiceHashFile)
            If lastUserIdCallId IsNot Nothing Then
                Me.lastUserIdCallIdHash = lastUserIdCallId
            End If

            Dim tmpLastDriverAckHash As Hashtable = ModuleMem.ReadMemFile2Hashtable(Of Hashtable)(driverAckHashFile)
            If tmpLastDriverAckHash IsNot Nothing Then
                Me.lastDriverAckHash = tmpLastDriverAckHash
            End If

            Dim phoneCallSuccessHash As ClassHashtableHelper(Of ClassHashtableHelper(Of KeyValuePair(Of String, DateTime))) = ModuleMem.ReadMemFile2Hashtable(Of ClassHashtableHelper(Of ClassHashtableHelper(Of KeyValuePair(Of String, DateTime))))(Me.phoneCallSuccessFile)
            If phoneCallSuccessHash IsNot Nothing Then
                Me.phoneCallSuccessHash = phoneCallSuccessHash
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReadVoiceHash")
        End Try
    End Sub

    Public Event DBInitOk As DBInitOkEventHandler
    ''' <summary>
    ''' All online terminal groups, keyed by the userID in each frame header. The text-call paths
    ''' look groups up with companyInfo.companyID, so a company reaches a group only when that value
    ''' equals the header userID its terminals send.
    ''' </summary>
    Private voiceHash As New ClassHashtableHelper(Of ClassTaxiVoiceUserID)
    ''' <summary>
    ''' Saved call indexes waiting for their group's first login. InitCallIDByUserID applies each
    ''' entry and then removes it.
    ''' </summary>
    Private lastUserIdCallIdHash As New ClassHashtableHelper(Of ClassTaxiUserIDCallID)
    ''' <summary>
    ''' Saved driver-ack records per userID. InitCallIDByUserID reads each value back as
    ''' SortedDictionary(Of String, Date) and hands it to the group.
    ''' </summary>
    Private lastDriverAckHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' The snapshot files sit in the application base directory and are overwritten on every
    ''' SaveVoiceHash.
    ''' </summary>
    Private voiceHashFile As String = AppDomain.CurrentDomain.BaseDirectory + "\voiceHash.mem"
    Private driverAckHashFile As String = AppDomain.CurrentDomain.BaseDirectory + "\driverAckHashFile.mem"
    Private phoneCallSuccessFile As String = AppDomain.CurrentDomain.BaseDirectory + "\phoneCallSuccessFile.mem"
    ''' <summary>
    ''' Saved successful-call records per userID. Each value is a table of phone-and-time pairs as
    ''' returned by the group's GetCallSuccessHash.
    ''' </summary>
    Private phoneCallSuccessHash As New ClassHashtableHelper(Of ClassHashtableHelper(Of KeyValuePair(Of String, Date)))
    ''' <summary>
    ''' Connection string kept from INitZipCode. Text-call dispatch, cancellation checks, zone
    ''' reloads, new heartbeat groups and the grab success handlers use it instead of the per-packet
    ''' dbStr.
    ''' </summary>
    Dim databaseStr As String = ""
    ''' <summary>
    ''' Must run before text calls are dispatched, because company selection relies on both managers
    ''' loaded here. Order: store the connection string, load zip codes, load company info, then
    ''' raise DBInitOk. An exception from either load propagates to the caller, and DBInitOk is then
    ''' not raised.
    ''' </summary>
    Public Sub INitZipCode(ByVal dbStr As String)
        databaseStr = dbStr
        ClassMyLog.WriteEntry("开始初始化Zipcode")
        Me.zipCodeManager.InitFromDB(dbStr)
        ClassMyLog.WriteEntry("结束初始化Zipcode，开始初始化taxicompanyInfo")
        taxiCompanyInfoManager.Init(dbStr)
        ClassMyLog.WriteEntry("结束初始化taxicompanyInfo")


        RaiseEvent DBInitOk(Me, Me.zipCodeManager, taxiCompanyInfoManager)
    End Sub
    ''' <summary>
    ''' Applies saved state to a group that ChannelUpdate has just added to voiceHash. The saved
    ''' call index is restored, and the driver-ack and call-success tables are handed to the group.
    ''' The call-index entry is removed, so a later re-creation of the same group does not restore
    ''' it again. Zones are reloaded for the user even when nothing was saved.
    ''' </summary>
    Public Sub InitCallIDByUserID(ByVal userID As String)
        Try
            Dim ctuci As ClassTaxiUserIDCallID = Me.lastUserIdCallIdHash.GetValue(userID)
            If ctuci IsNot Nothing Then
                Dim cti As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(ctuci.UserID)
                If cti IsNot Nothing Then
                    ' Saved indexes above 0xFFFA restart at 0. For example, a saved 65531 gives
                    ' SetCallIndex(0), while 65530 is restored as is.
                    If ctuci.CallID > &HFFFAUS Then
                        cti.SetCallIndex(0)
                    Else
                        cti.SetCallIndex(ctuci.CallID)
                    End If
                End If
                '恢复完成后删掉
                Me.lastUserIdCallIdHash.Remove(userID)

                '叫车成功
                Dim phc As SortedDictionary(Of String, Date) = Me.lastDriverAckHash(userID)
                If phc IsNot Nothing Then
                    cti.SetdriverAckRecordHash(phc)
                End If

                Dim csh As ClassHashtableHelper(Of KeyValuePair(Of String, Date)) = phoneCallSuccessHash.GetValue(userID)
                If csh IsNot Nothing Then
                    cti.SetCallSuccessHash(csh)
                End If
            End If
            ' Runs whether or not saved data existed, but an exception earlier in the Try skips
            ' it.
            ReinitZonesByCompanyId(userID)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "InitCallIDByUserID" & userID)
        End Try
    End Sub

    Public Event RecErrPacket As RecErrPacketEventHandler
    Public Event RecDriverAck As RecDriverAckEventHandler
    Public Event SendTaxiCallSms As SendTaxiCallSmsEventHandler
    Public Event NeedSendCallPhoneToMobile As NeedSendCallPhoneToMobileEventHandler
    Public Event TaxiCall As TaxiCallEventHandler
    Public Event TaxiCallVoiceRcvEnd As TaxiCallVoiceRcvEndEventHandler
    Public Event NeedSendCallUserinfoToDriver As NeedSendCallUserinfoToDriverEventHandler

    ''' <summary>
    ''' Entry point for bytes read from a terminal socket. Frame layout: 0x7E, command byte, 10 BCD
    ''' bytes of tid, 5 BCD bytes of userID, channel byte, two-byte data length, data, 0x7F. Bytes
    ''' before the first 0x7E are skipped. After a complete frame is handled, the remaining bytes go
    ''' through a recursive call, so a buffer holding several frames is processed front to back. The
    ''' SMS, GaoDe key, database and company-code arguments are only passed through to the handlers.
    ''' </summary>
    Public Sub BatchRec(ByVal recBytes As Byte(), ByVal itcp As NetLibrary.TITCP,
                        ByVal isSingleTest As Boolean, ByVal writeFile As Boolean,
                        ByRef remainData As Byte(),
                        ByVal smsCustomerId As Integer, ByVal smsUserName As String,
                        ByVal smsPwd As String, ByVal gaoDeKey As String, ByVal dbStr As String, ByVal smsProvider As EnumSmsProvider,
                        taxiCompanyCode As String)
        Try
            ' Zero-length array, created with one element and then resized to 0. Handlers receive
            ' it as emptyData and use it as the empty payload of their acknowledgements.
            Dim tmpRemainData As Byte() = New Byte(0) {}
            Array.Resize(tmpRemainData, 0)

            '最少21个字节
            If recBytes.Length >= 7 + 6 + 5 + 3 Then
                '查看是否有包头
                Dim index As Integer = Array.IndexOf(recBytes, headFlag)
                ' The 21-byte minimum is checked again from the head position. A head byte found
                ' too close to the end of the buffer is therefore reported as an error packet.
                If index >= 0 And (recBytes.Length - index) >= 21 Then
                    Dim headFlagByte As Byte = recBytes(index)
                    index += 1

                    '命令字节
                    Dim cmd As EnumVoiceCmd = recBytes(index)
                    index += 1

                    ' Elsewhere tids are treated as 20-character strings: SendPincheCancelCmd pads
                    ' to 20, and vehicle lookups use the last 12 characters.
                    Dim tid As String = ModuleBCD.GetBCDStr(recBytes, 10, index)
                    index += 10

                    ' The userID selects the group in voiceHash for every command routed below.
                    Dim userID As String = ModuleBCD.GetBCDStr(recBytes, 5, index)
                    index += 5

                    '通道号
                    Dim channelId As Byte = recBytes(index)
                    index += 1

                    ' Length of the data section. Example: with the head at position 0 and a
                    ' length of 4, data occupies positions 20 to 23 and the end byte sits at 24, a
                    ' 25-byte frame.
                    Dim len As Integer = ModulePacket.GetShortFromByteArray(recBytes, index)
                    index += 2
                    '数据长度小于接收包长度，保留
                    If recBytes.Length < len + index Then
                        Return
                    End If
                    ' The data section is copied out, so handlers index it from 0 regardless of
                    ' where the frame sat in the buffer.
                    Dim data As Byte() = New Byte(len - 1) {}
                    Array.Copy(recBytes, index, data, 0, len)
                    index += len

                    '尾标识
                    Dim endByte As Byte = recBytes(index)
                    index += 1
                    ' Only a frame ending in 0x7F is dispatched. Otherwise the whole buffer,
                    ' including any frames after this one, is reported through RecErrPacket and
                    ' not parsed further.
                    If endByte = &H7F Then

                        BatchRecEntirePacket(userID, channelId, tid, itcp, writeFile, tmpRemainData, isSingleTest, data, cmd, smsCustomerId, smsUserName, smsPwd, gaoDeKey, dbStr, recBytes, smsProvider, taxiCompanyCode)

                        ' Example: a 55-byte buffer holding a 25-byte frame followed by a 30-byte
                        ' frame ends the first pass with index 25. A 30-byte copy then goes to the
                        ' recursive call. Each further frame in the buffer adds one level of
                        ' recursion.
                        If index < recBytes.Length Then
                            Dim tmpData As Byte() = New Byte(0) {}
                            Array.Resize(tmpData, recBytes.Length - index)
                            Array.Copy(recBytes, index, tmpData, 0, tmpData.Length)

                            '还有数据，再分析一次
                            BatchRec(tmpData, itcp, isSingleTest, writeFile, remainData, smsCustomerId, smsUserName, smsPwd, gaoDeKey, dbStr, smsProvider, taxiCompanyCode)
                        End If
                    Else
                        RaiseEvent RecErrPacket(recBytes, recBytes, remainData)
                    End If
                Else
                    ' No head byte was found, or fewer than 21 bytes remain from it to the end.
                    RaiseEvent RecErrPacket(recBytes, recBytes, remainData)
                End If

            Else
                RaiseEvent RecErrPacket(recBytes, recBytes, tmpRemainData)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_BatchRec:" & BitConverter.ToString(recBytes))
        End Try
    End Sub

    ''' <summary>
    ''' Routes one complete frame by its command. Most cases look up the group by the header userID
    ''' and reply with 失败_用户不存在 when it is absent. Replies go out on the socket the frame came from.
    ''' Commands not listed are ignored without reply. An exception is logged with the decoded
    ''' header and raw bytes, and handling of that frame stops where it failed.
    ''' </summary>
    Private Sub BatchRecEntirePacket(ByVal userID As String, ByVal channelID As Byte, ByVal tid As String,
                                     ByVal itcp As NetLibrary.TITCP, ByVal writeFile As Boolean,
                                     ByVal emptyData As Byte(), ByVal isSingleTest As Boolean,
                                     ByVal data As Byte(), ByVal cmd As EnumVoiceCmd,
                                     ByVal smsCustomerID As Integer, ByVal smsUserName As String,
                                     ByVal smsPwd As String, ByVal gaoDeKey As String, ByVal dbStr As String,
                                     ByVal recBytes As Byte(), ByVal smsProvider As EnumSmsProvider,
                                     taxiCompanyCode As String)
        Try
            Dim writeFileLog As Boolean = writeFile

            Select Case cmd
                ' Login creates the group from its first terminal or updates the existing group,
                ' then acknowledges with the result.
                Case EnumVoiceCmd.登陆
                    '登陆
                    Dim result As EnumVoiceCmdResult = ChannelUpdate(userID, channelID, tid, itcp, writeFile)
                    '发送确认
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.登陆确认, result, emptyData, itcp, writeFile, tid)
                ' The acknowledgement reuses the 注销 command code rather than a separate
                ' confirmation code.
                Case EnumVoiceCmd.注销
                    Dim result As EnumVoiceCmdResult = ChannelDelete(userID, channelID, tid)
                    '发送确认
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.注销, result, emptyData, itcp, writeFile, tid)
                ' data(0) names the channel being left, and the header channelID names the one
                ' being joined. The terminal is removed from the old channel first and added to
                ' the new one only if that removal succeeded. Either way a single 频道切换通知确认 reports
                ' the last result.
                Case EnumVoiceCmd.频道切换通知
                    Dim channel As Byte = data(0)

                    Dim result As EnumVoiceCmdResult = ChannelDelete(userID, channel, tid)

                    If result = EnumVoiceCmdResult.成功 Then
                        result = ChannelUpdate(userID, channelID, tid, itcp, writeFile)

                        ModuleFunction.SendAckCmd(EnumVoiceCmd.频道切换通知确认, result, emptyData, itcp, writeFile, tid)
                    Else
                        '发送确认
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.频道切换通知确认, result, emptyData, itcp, writeFile, tid)
                    End If

                ' Barge-in is allowed only from a terminal on header channel 0, and data(0) is the
                ' target channel. Any bytes after the first are treated as voice and broadcast
                ' right after the confirmation. The inner Try logs the full packet and stack trace
                ' for failures in this case.
                Case EnumVoiceCmd.强插通话
                    Try
                        Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                        If userId2 IsNot Nothing Then
                            If channelID <> 0 Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, EnumVoiceCmdResult.失败_您没有强插权限, emptyData, itcp, writeFile, tid)
                                If writeFile Then
                                    ClassMyLog.WriteEntry(String.Format("强插通话,失败_您没有强插权限tid:{0}, channelID:{1}", tid, channelID))
                                End If
                            Else
                                Dim tmpChannleID As Byte = data(0)
                                Dim result As EnumVoiceCmdResult = userId2.ReqForceSpeak(tmpChannleID, tid, itcp, writeFile, emptyData)

                                ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, result, emptyData, itcp, writeFile, tid)
                                If writeFile Then
                                    ClassMyLog.WriteEntry(String.Format("强插通话,强插通话确认tid:{0}, channelID:{1},targetChannel:{2}", tid, channelID, tmpChannleID))
                                End If

                                '后续语音
                                If data.Length > 1 Then
                                    ' New Byte(data.Length - 2) gives data.Length - 1 elements.
                                    ' For 5 data bytes, bytes 1 to 4 are copied.
                                    Dim subData As Byte() = New Byte(data.Length - 1 - 1) {}
                                    Array.Copy(data, 1, subData, 0, subData.Length)

                                    userId2.SendVoiceMsgToAll(tid, itcp, isSingleTest, writeFile, subData, EnumVoiceCmd.强插_转接器自动发送_语音, EnumVoiceCmdResult.成功)
                                End If

                            End If
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.强插通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                            If writeFile Then
                                ClassMyLog.WriteEntry(String.Format("强插通话确认,失败_失败_用户不存在tid:{0}, channelID:{1}", tid, channelID))
                            End If
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("强插通话确认,data:{0},recBytes:{1},st:{2}", BitConverter.ToString(data), BitConverter.ToString(recBytes), ex.StackTrace))
                    End Try
                ' Floor request. The group decides through ReqSpeak and the result is
                ' acknowledged. On success the packet's own data is broadcast on the requester's
                ' channel as the first voice segment.
                Case EnumVoiceCmd.申请通话
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        Dim result As EnumVoiceCmdResult = userId2.ReqSpeak(tid, channelID, itcp)

                        '发送确认
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请通话确认, result, emptyData, itcp, writeFile, tid)

                        '下发语音，开始通话
                        If result = EnumVoiceCmdResult.成功 Then
                            ' The channelID is passed so the broadcast stays on the requester's
                            ' channel.
                            userId2.SendVoiceMsgToAll(tid, itcp, isSingleTest, writeFile, data, EnumVoiceCmd.申请通话, EnumVoiceCmdResult.成功, channelID)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.结束通话
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        ' EndSpeak releases the floor for this tid on its channel; its result
                        ' becomes the acknowledgement.
                        Dim result As EnumVoiceCmdResult = userId2.EndSpeak(tid, channelID, itcp, writeFile)

                        '发送确认
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束通话确认, result, emptyData, itcp, writeFile, tid)
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' Voice segment. GetAckCmd wraps the data in a 0x7E…0x7F 通话确认 frame, and the group
                ' relays that frame together with the raw data. GetAckCmd returns Nothing only
                ' after catching an exception, and the sender then gets 失败_通话内容为空.
                Case EnumVoiceCmd.通话
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        Dim ackData As Byte() = Me.GetAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.成功, data)

                        If ackData IsNot Nothing Then
                            ' No acknowledgement goes back to the sender here; the group's
                            ' SendVoice gets both the wrapped frame and the raw data.
                            userId2.SendVoice(tid, channelID, ackData, isSingleTest, writeFile, data)
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.失败_通话内容为空, emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.通话确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' Heartbeat. A payload longer than 10 bytes carries longitude and latitude as
                ' four-byte values scaled by 100000, then GPS validity, ACC state, load state and
                ' two reserved bytes. Shorter payloads leave the position at zero and all states
                ' at 0. Example: a raw longitude of 11632500 becomes 116.325. The case ends with
                ' the position-carrying ChannelUpdate, which also creates the group if it is
                ' missing.
                Case EnumVoiceCmd.心跳包_设备空闲
                    Dim lng As Double = 0
                    Dim lat As Double = 0
                    Dim isValide As EnumIsValideGps = 0
                    Dim accState As EnumIsPowerOn = 0
                    Dim loadOnState As EnumLoadOnState = 0

                    If data.Length > 10 Then
                        Dim dataIndex As Integer = 0
                        lng = ModulePacket.GetDWordFromByte(data, dataIndex) / 100000
                        dataIndex += 4
                        lat = ModulePacket.GetDWordFromByte(data, dataIndex) / 100000
                        dataIndex += 4

                        ' The validity, ACC and load bytes are cast straight to their enums, so
                        ' out-of-range bytes pass through as unnamed enum values.
                        isValide = data(dataIndex)
                        dataIndex += 1

                        accState = data(dataIndex)
                        dataIndex += 1

                        loadOnState = data(dataIndex)
                        dataIndex += 1

                        '占位2
                        dataIndex += 1
                        '占位3
                        dataIndex += 1

                        '处理拼车位置更新
                        If data.Length > 13 Then
                            ' A payload longer than 13 bytes adds a pooling flag and a call id.
                            ' Flags 1 and 2 both forward the position to BatchPinCheUpdate with a
                            ' passenger count of 0. Flag 0 and any other value are ignored.
                            Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                            If userId2 IsNot Nothing Then
                                Dim pinCheFlag As Byte = data(dataIndex)
                                dataIndex += 1
                                Dim callID As Byte = data(dataIndex)

                                Select Case pinCheFlag
                                    Case 0
                                        '不处理
                                    Case 1
                                        userId2.BatchPinCheUpdate(tid, callID, 0, lng, lat)

                                    Case 2
                                        '去掉后客户不同意，还是保留
                                        userId2.BatchPinCheUpdate(tid, callID, 0, lng, lat)
                                End Select

                            End If
                        End If
                    End If

                    Dim result As EnumVoiceCmdResult = ChannelUpdate(userID, channelID, tid, itcp, writeFile, lng, lat, isValide, accState, loadOnState)
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.心跳包确认, result, emptyData, itcp, writeFile, tid)
                ' Listen request. data(0) is read as the target channel before the permission
                ' check, so an empty payload fails even for an unpermitted terminal. Only header
                ' channel 0 may listen. The acknowledgement carries the result of ReqListen.
                Case EnumVoiceCmd.监听
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        Dim tmpChannleID As Byte = data(0)

                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, EnumVoiceCmdResult.失败_您没有监听权限, emptyData, itcp, writeFile, tid)
                        Else
                            '发送确认
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, userId2.ReqListen(tmpChannleID, tid, itcp, writeFile, emptyData), emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.监听确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' Stopping a listen follows the same channel-0 rule, so the channelID passed on is
                ' 0.
                Case EnumVoiceCmd.结束监听
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, EnumVoiceCmdResult.失败_您没有监听权限, emptyData, itcp, writeFile, tid)
                        Else
                            '发送确认
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, userId2.ReqEndListen(tid, writeFile, channelID), emptyData, itcp, writeFile, tid)

                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束监听确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' Ending a barge-in mirrors 结束监听: header channel 0 is required, and the result of
                ' ReqEndForceSpeak is returned.
                Case EnumVoiceCmd.结束强插
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        If channelID <> 0 Then
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, EnumVoiceCmdResult.失败_您没有强插权限, emptyData, itcp, writeFile, tid)
                        Else
                            '发送确认
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, userId2.ReqEndForceSpeak(tid, writeFile, channelID), emptyData, itcp, writeFile, tid)

                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束强插确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If

                ' Start of a voice call upload, accepted only on header channel 255. Payload:
                ' source byte, call channel byte, two bytes read into callId, phone length, phone
                ' text, then an optional position byte. The reply carries the new call serial as
                ' two bytes. The terminal refers to that serial in later 上传叫车语音 and 结束上传叫车语音
                ' packets. Each outcome also raises TaxiCall.
                Case EnumVoiceCmd.申请上传叫车语音
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        ' The stored position is used only for the coordinates reported through
                        ' TaxiCall.
                        Dim cspm As ClassSendMsg = userId2.GetPosition(tid)
                        If cspm Is Nothing Then
                            cspm = New ClassSendMsg
                        End If

                        If channelID = 255 Then
                            Dim index As Integer = 0
                            Dim callSrc As EnumAccessDeviceType = data(index)
                            index += 1
                            Dim callChannel As Byte = data(index)
                            index += 1
                            Dim callId As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                            index += 2
                            Dim phoneNumLen As Byte = data(index)
                            index += 1
                            ' phoneNumLen counts the bytes taken for the phone; index advances by
                            ' the same count afterwards.
                            Dim phoneStr As String = ModuleString.GetStringFromByteArray(data, phoneNumLen, index)


                            ' An empty phone number is rejected before any call is created.
                            If phoneStr.Length = 0 Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                                RaiseEvent TaxiCall(data, phoneStr, callSrc, callChannel, EnumVoiceCmdResult.失败_电话号码不能为空, 0, userID, emptyData, cspm.MyRecLongtitude, cspm.MyRecLatitude)
                                Return
                            End If

                            index += phoneNumLen

                            ' Stays -1 when the byte is absent or 0. Otherwise it holds the byte
                            ' value, 1 to 255, which is passed to AddCallVoice.
                            Dim latLng As Integer = -1
                            If data.Length > index Then
                                If data(index) = 0 Then
                                    '收到旧设备发送来的的时候，没有定位结果，赋值-1，不处理
                                    latLng = -1
                                Else
                                    latLng = data(index)
                                End If
                            End If

                            '自动修正设备类型
                            If latLng <> -1 Then
                                ' A call that carries a position byte is reclassified as 电话拼车
                                ' while the group has at least one pooling entry.
                                If userId2.GetPinCheCount > 0 Then
                                    callSrc = EnumAccessDeviceType.电话拼车
                                End If
                            End If

                            ' AddCallVoice registers the call with the group and returns the
                            ' serial echoed to the terminal.
                            Dim callVoiceSN As UInt16 = userId2.AddCallVoice(phoneStr, callSrc, channelID, userID, latLng)
                            Dim callVoiceSNbyte As Byte() = ModulePacket.ConvertShortToArray(callVoiceSN)
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.成功, callVoiceSNbyte, itcp, writeFile, tid)
                            RaiseEvent TaxiCall(data, phoneStr, callSrc, callChannel, EnumVoiceCmdResult.成功, callVoiceSN, userID, emptyData, cspm.MyRecLongtitude, cspm.MyRecLatitude)

                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                            RaiseEvent TaxiCall(data, "", EnumAccessDeviceType.转接器自动发送_语音, 0, EnumVoiceCmdResult.失败_通道不存在, 0, userID, emptyData, cspm.MyRecLongtitude, cspm.MyRecLatitude)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.申请上传叫车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent TaxiCall(data, "", EnumAccessDeviceType.转接器自动发送_语音, 0, EnumVoiceCmdResult.失败_用户不存在, 0, userID, emptyData, 0, 0)
                    End If
                ' Voice chunk upload on channel 255. The header fields repeat those of 申请上传叫车语音,
                ' but now callId selects the call. Everything after the phone number is the audio
                ' chunk appended to that call. The acknowledgement reports whether AddCallVoice
                ' accepted the chunk.
                Case EnumVoiceCmd.上传叫车语音
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        If channelID = 255 Then
                            Dim index As Integer = 0
                            Dim callSrc As Byte = data(index)
                            index += 1
                            Dim callChannel As Byte = data(index)
                            index += 1
                            Dim callId As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                            index += 2
                            Dim phoneNumLen As Byte = data(index)
                            index += 1
                            Dim phoneStr As String = ModuleString.GetStringFromByteArray(data, phoneNumLen, index)
                            If phoneStr.Length = 0 Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                                Return
                            End If
                            index += phoneNumLen

                            ' New Byte(data.Length - index - 1) gives data.Length - index
                            ' elements, the whole tail. Example: 40 data bytes with a 6-character
                            ' phone put index at 11, so 29 bytes are appended.
                            Dim zipCodeBytes As Byte() = New Byte(data.Length - index - 1) {}
                            Array.Copy(data, index, zipCodeBytes, 0, zipCodeBytes.Length)

                            Dim cvc As ClassTaxiCallVoiceChannel = userId2.GetCallVoice(callId)
                            Dim cSrc As EnumAccessDeviceType = EnumAccessDeviceType.未知
                            If cvc IsNot Nothing Then
                                cSrc = cvc.CallSrc
                            End If


                            If userId2.AddCallVoice(callId, zipCodeBytes) Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.成功, emptyData, itcp, writeFile, tid)
                            Else
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败, emptyData, itcp, writeFile, tid)
                            End If
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.上传叫车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' End of upload. The call serial in the payload selects the call, and the source
                ' stored with that call overrides the packet's source. A blacklisted phone gets
                ' 失败_叫车电话已禁止 and nothing is dispatched. Otherwise 成功_正在转发语音中 is acknowledged
                ' first. BatchEndUpLoadVoice then decides whether voice may be sent now; if so,
                ' the group's TaxiCallVoiceRcvEnd is wired and BatchFirstVoice starts
                ' distribution.
                Case EnumVoiceCmd.结束上传叫车语音
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        If channelID = 255 Then
                            Dim index As Integer = 0
                            Dim callSrc As EnumAccessDeviceType = data(index)
                            index += 1
                            Dim callChannel As Byte = data(index)
                            index += 1
                            Dim srcIndex As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                            index += 2
                            Dim phoneNumLen As Byte = data(index)
                            index += 1
                            Dim phoneStr As String = ModuleString.GetStringFromByteArray(data, phoneNumLen, index)
                            If phoneStr.Length = 0 Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_电话号码不能为空, emptyData, itcp, writeFile, tid)
                                Return
                            End If
                            index += phoneNumLen

                            ' An unknown serial keeps the source byte sent in the packet.
                            Dim cvc As ClassTaxiCallVoiceChannel = userId2.GetCallVoice(srcIndex)
                            If cvc IsNot Nothing Then
                                callSrc = cvc.CallSrc
                            End If

                            ' The blacklist check is an exact key match on the phone text as
                            ' received.
                            If Me.blackPhoneHash.GetValue(phoneStr) Is Nothing Then
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.成功_正在转发语音中, emptyData, itcp, writeFile, tid)
                                Dim isAllowSendVoiceData As Boolean = userId2.BatchEndUpLoadVoice(writeFile, srcIndex, tid, channelID, data, isSingleTest, emptyData, itcp, Me.voiceSendCache, phoneStr, callSrc, callChannel, -1, 0, 0, Me.taxiCompanyInfoManager)

                                If writeFile Then
                                    ClassMyLog.WriteEntry(String.Format("收到结束上传叫车语音,userID:{0}, channelID:{1}, callSrc:{2}, callChannel:{3}, srcIndex:{4}, phonenum:{5},isAllowSendVoiceData:{6}",
                                                                        userID, channelID, callSrc, callChannel, srcIndex, phoneStr, isAllowSendVoiceData))
                                End If

                                ' RemoveHandler for a handler that is not attached does nothing.
                                ' Removing then adding therefore keeps exactly one subscription,
                                ' however many calls this group handles.
                                If isAllowSendVoiceData Then
                                    '先移除，防止重复
                                    RemoveHandler userId2.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                                    AddHandler userId2.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent

                                    userId2.BatchFirstVoice(writeFile, srcIndex, tid, channelID, data, isSingleTest, emptyData, itcp, Me.voiceSendCache, phoneStr, callSrc, callChannel, -1, 0, 0, Me.taxiCompanyInfoManager)
                                End If
                            Else
                                ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_叫车电话已禁止, emptyData, itcp, writeFile, tid)
                            End If

                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_通道不存在, emptyData, itcp, writeFile, tid)
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.结束上传叫车语音确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                ' A terminal confirmed receipt of call voice, so its pending cache entry is
                ' cleared first. The payload (call channel, two-byte serial, a count byte) then
                ' lets the group send the next voice part. A missing group gets a 叫车语音下发 reply
                ' with 失败_用户不存在.
                Case EnumVoiceCmd.叫车语音下发确认
                    Me.voiceSendCache.Remove(EnumVoiceCmd.叫车语音下发, tid)

                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)

                    '平台在线用户，分发语音
                    If userId2 IsNot Nothing Then
                        Dim index As Integer = 0
                        ' The payload's own call channel is passed on separately from the header
                        ' channelID.
                        Dim callchannel As Byte = data(index)
                        index += 1
                        Dim srcIndex As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                        index += 2
                        Dim singleSMSCount As Byte = data(index)
                        index += 1

                        userId2.BatchSendNextVoice(writeFile, srcIndex, tid, channelID, data, isSingleTest, emptyData, itcp, singleSMSCount, callchannel)

                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.叫车语音下发, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                    End If
                Case EnumVoiceCmd.非语音叫车下发确认
                    Me.voiceSendCache.Remove(EnumVoiceCmd.非语音叫车下发, tid)
                ' Driver grab. Payload: two-byte call serial, longitude and latitude scaled by
                ' 100000, a navigation flag, then on newer software a phone length, driver phone
                ' and source byte. The source defaults to 转接器自动发送_语音, and the inner Try keeps that
                ' default when the optional tail is truncated. Voice sources go to
                ' BatchDriverAckVoice without force, and app and web sources go to
                ' BatchDriverAckNoneVoice. Any other source gets no reply.
                Case EnumVoiceCmd.司机抢单
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                    If userId2 IsNot Nothing Then

                        Dim index As Integer = 0
                        Dim srcIndex As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                        index += 2

                        Dim lng As Double
                        lng = ModulePacket.GetDWordFromByte(data, index)
                        lng = lng / 100000
                        index += 4

                        Dim lat As Double

                        lat = ModulePacket.GetDWordFromByte(data, index)
                        lat = lat / 100000
                        index += 4

                        ' Any non-zero byte turns navigation on, which later triggers the
                        ' reverse-geocoded address in the success handlers.
                        Dim isNav As Boolean = If(data(index) = &H0, False, True)
                        index += 1

                        Dim callSrc As EnumAccessDeviceType = EnumAccessDeviceType.转接器自动发送_语音

                        '兼容老软件，老软件不带此字段
                        Try
                            If data.Length > index Then
                                Dim len As Integer = data(index)
                                index += 1
                                Dim ackDriverPhone As String = ModuleString.GetStringFromByteArray(data, len, index)
                                index += len

                                If data.Length > index Then
                                    ' The source byte is present only if bytes remain after the
                                    ' driver phone.
                                    callSrc = data(index)
                                End If
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVoiceManager_司机抢单 ")
                        End Try

                        '处理自己发起的语音抢单
                        Select Case callSrc
                            Case EnumAccessDeviceType.人工发送_语音, EnumAccessDeviceType.转接器自动发送_语音, EnumAccessDeviceType.电话拼车
                                '测试也走车牌配置
                                BatchDriverAckVoice(srcIndex, writeFile, userId2, tid, userID, data, dbStr, callSrc, emptyData, lng, lat,
                                                    itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, False, smsProvider,
                                                    taxiCompanyCode)
                            Case EnumAccessDeviceType.微信, EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓, EnumAccessDeviceType.网页
                                BatchDriverAckNoneVoice(srcIndex, writeFile, userId2, tid, userID, data, dbStr, callSrc, emptyData, lng, lat,
                                                        itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, smsProvider,
                                                        taxiCompanyCode)
                        End Select
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_用户不存在, 0, userID, "", EnumAccessDeviceType.未知, 0, 0)
                    End If
                ' Forced acceptance parses exactly like 司机抢单. It differs only in passing forceAck
                ' True to the voice path; the non-voice path has no force parameter. Failure
                ' replies still use 司机抢单确认.
                Case EnumVoiceCmd.强制接单
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                    If userId2 IsNot Nothing Then

                        Dim index As Integer = 0
                        Dim srcIndex As UInt16 = ModulePacket.GetShortFromByteArray(data, index)
                        index += 2

                        Dim lng As Double
                        lng = ModulePacket.GetDWordFromByte(data, index)
                        lng = lng / 100000
                        index += 4

                        Dim lat As Double

                        lat = ModulePacket.GetDWordFromByte(data, index)
                        lat = lat / 100000
                        index += 4

                        Dim isNav As Boolean = If(data(index) = &H0, False, True)
                        index += 1

                        Dim callSrc As EnumAccessDeviceType = EnumAccessDeviceType.转接器自动发送_语音

                        '兼容老软件，老软件不带此字段
                        Try
                            If data.Length > index Then
                                Dim len As Integer = data(index)
                                index += 1
                                Dim ackDriverPhone As String = ModuleString.GetStringFromByteArray(data, len, index)
                                index += len

                                If data.Length > index Then
                                    callSrc = data(index)
                                End If
                            End If
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "classVoiceManager_司机抢单 ")
                        End Try

                        '处理自己发起的语音抢单
                        Select Case callSrc
                            Case EnumAccessDeviceType.人工发送_语音, EnumAccessDeviceType.转接器自动发送_语音, EnumAccessDeviceType.电话拼车
                                '测试也走车牌配置
                                BatchDriverAckVoice(srcIndex, writeFile, userId2, tid, userID, data, dbStr, callSrc, emptyData, lng, lat,
                                                    itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, True, smsProvider,
                                                    taxiCompanyCode)
                            Case EnumAccessDeviceType.微信, EnumAccessDeviceType.IOS, EnumAccessDeviceType.安卓, EnumAccessDeviceType.网页
                                BatchDriverAckNoneVoice(srcIndex, writeFile, userId2, tid, userID, data, dbStr, callSrc, emptyData, lng, lat,
                                                        itcp, smsPwd, smsCustomerID, smsUserName, isSingleTest, isNav, gaoDeKey, smsProvider,
                                                        taxiCompanyCode)
                        End Select
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_用户不存在, emptyData, itcp, writeFile, tid)
                        RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_用户不存在, 0, userID, "", EnumAccessDeviceType.未知, 0, 0)
                    End If

                    '拼车 
                Case EnumVoiceCmd.拼车人数_完成上报, EnumVoiceCmd.拼车派单取消应答
                    ' Pool report or cancel answer. data(0) goes to BatchPinCheUpdate in its
                    ' call-id position and data(1) as the passenger count, with no position. The
                    ' reply is 成功 whenever the group exists and 失败 otherwise. BatchPinCheUpdate's
                    ' outcome does not change it.
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                    If userId2 IsNot Nothing Then
                        '完成上报，开始嗯虎接单
                        Dim dataIndex As Integer = 0
                        Dim newTid As Integer = data(dataIndex)
                        dataIndex += 1

                        Dim pinCheNum As Integer = data(dataIndex)
                        userId2.BatchPinCheUpdate(tid, newTid, pinCheNum, 0, 0)

                        '拼车结果，0为失败，1为成功
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.拼车人数_完成上报应答, EnumVoiceCmdResult.成功, emptyData, itcp, writeFile, tid)
                    Else
                        '拼车结果，0为失败，1为成功
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.拼车人数_完成上报应答, EnumVoiceCmdResult.失败, emptyData, itcp, writeFile, tid)
                    End If

                ' Pool state request: request code, longitude and latitude scaled by 100000 as
                ' Decimal, then a GPS validity byte. Only a valid fix reaches BatchPinCheRequest.
                ' Its EnumTaxiCallAckResult is sent through CType as an EnumVoiceCmdResult,
                ' keeping the numeric value. The accumulated log text is written once at the end
                ' on every path.
                Case EnumVoiceCmd.拼车状态请求
                    Dim sb As New StringBuilder()
                    sb.AppendFormat("拼车状态请求{0}", BitConverter.ToString(recBytes))
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                    If userId2 IsNot Nothing Then
                        Dim dataIndex As Integer = 0

                        Dim requestCmd As EnumTaxiPinCheRequestCmd = data(dataIndex)
                        dataIndex += 1

                        Dim lng As Decimal = ModulePacket.GetDWordFromByte(data, dataIndex) / 100000
                        dataIndex += 4
                        Dim lat As Decimal = ModulePacket.GetDWordFromByte(data, dataIndex) / 100000
                        dataIndex += 4

                        ' Only the validity byte is used; no further fields are read after it.
                        Dim isValide As EnumIsValideGps = data(dataIndex)
                        sb.AppendLine(String.Format("requestCmd:{0}, lng:{1}, lat:{2}, isValide:{3}", requestCmd, lng, lat, isValide))

                        '定位有效
                        If isValide = EnumIsValideGps.有效 Then
                            Dim result As EnumTaxiCallAckResult = userId2.BatchPinCheRequest(tid, lng, lat, requestCmd, sb)
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.拼车状态请求应答, CType(result, EnumVoiceCmdResult), emptyData, itcp, writeFile, tid)

                            sb.AppendLine("定位有效，拼车成功")
                        Else
                            ModuleFunction.SendAckCmd(EnumVoiceCmd.拼车状态请求应答, EnumVoiceCmdResult.失败, emptyData, itcp, writeFile, tid)

                            sb.AppendLine("定位无效，拼车失败")
                        End If
                    Else
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.拼车状态请求应答, EnumVoiceCmdResult.失败, emptyData, itcp, writeFile, tid)

                        sb.AppendLine("未找到用户所在的大组")
                    End If

                    ClassMyLog.WriteEntry(sb.ToString())
                ' Manual dispatch relay. The passenger phone is read as ASCII after a length byte,
                ' and NeedSendCallPhoneToMobile is raised. The confirmation is 成功 even when the
                ' group is missing.
                Case EnumVoiceCmd.人工派单消息转发
                    Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                    If userId2 IsNot Nothing Then
                        Dim index As Integer = 0
                        Dim strLen As Byte = data(index)
                        index += 1

                        Dim callPhone As String = System.Text.Encoding.ASCII.GetString(data, index, strLen)

                        RaiseEvent NeedSendCallPhoneToMobile(data, callPhone, tid)
                    End If

                    ModuleFunction.SendAckCmd(EnumVoiceCmd.人工派单消息转发确认, EnumVoiceCmdResult.成功, emptyData, itcp, writeFile, tid)
                ' TTS replies to SendTTS are only logged.
                Case EnumVoiceCmd.文字播报下发应答
                    ClassMyLog.WriteEntry(String.Format("收到终端{0}的TTS回复", tid))
            End Select

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("BatchRecEntirePacket接收错误,ex.Message:{0}, userID:{1}, channelID:{2}, tid:{3}, data:{4}, cmd:{5}, ex.StackTrace:{6},recBytes:{7}", ex.Message, userID, channelID, tid, BitConverter.ToString(data), cmd, ex.StackTrace, BitConverter.ToString(recBytes)))
        End Try
    End Sub

    ''' <summary>
    ''' Sends a pooling cancel for one call to one terminal. A short tid is left-padded with zeros
    ''' to 20 characters; for example, '123' becomes seventeen zeros followed by '123'. The payload
    ''' is a single byte taken from callID. A missing group is only logged.
    ''' </summary>
    Public Sub SendPincheCancelCmd(ByVal userID As String, ByVal dstTid As String, ByVal callID As Integer)
        Try
            Dim sb As New StringBuilder
            sb.AppendFormat("收到拼车取消命令,userID:{0}, dstTid:{1}, callID:{2}", userID, dstTid, callID)

            Dim userId2 As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
            If userId2 IsNot Nothing Then
                If dstTid.Length < 20 Then
                    dstTid = Strings.StrDup(20 - dstTid.Length, "0") & dstTid
                End If

                Dim msg As Byte() = New Byte(0) {}
                msg(0) = callID

                sb.AppendFormat("找到,发送")

                userId2.SendVoiceMsgToSingle(dstTid, msg, False, _isWriteFileLog, EnumVoiceCmd.拼车取消, EnumVoiceCmdResult.成功, sb)

            Else
                sb.AppendFormat("没有找到")
            End If

            ClassMyLog.WriteEntry(sb.ToString())
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendPincheCancelCmd")
        End Try


    End Sub


    ''' <summary>
    ''' Reloads zone and terminal data for one group using the connection string from INitZipCode.
    ''' Unknown userIDs are ignored.
    ''' </summary>
    Public Sub ReinitZonesByCompanyId(ByVal userID As String)
        Try
            Dim ctu As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
            If ctu IsNot Nothing Then
                ctu.ReinitZonesTerminals(Me.databaseStr)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ReinitZonesByCompanyId")
        End Try
    End Sub


    ''' <summary>
    ''' Decides whether a call may proceed. The call message is read by call id and passenger phone.
    ''' If its isAcked equals 用户取消订单, an ack record with empty driver fields is written, the call is
    ''' removed from the group, and 用户取消订单 is returned. Every other case returns 已应答_成功确认, which
    ''' callers treat as permission to continue. That includes a missing message, a failed
    ''' connection and any exception. bSrc and tcmSn appear only in log lines.
    ''' </summary>
    Private Function EndTaxiDriverHttp(ByVal dbStr As String, ByVal callID As UInt16, ByVal companyID As String,
                                             ByVal callPhone As String, ByVal callSrc As EnumAccessDeviceType, ByVal tcmSn As Integer,
                                             ByVal voiceUserId As ClassTaxiVoiceUserID, ByVal bSrc As String) As EnumTaxiCallAckResult
        Try
            Using sqlcon2 As IDbConnection = ModuleSql.GetIDbConntion(dbStr)
                sqlcon2.Open()
                Dim tcm As ClassTaxiCallMsg = Me.taxiCallMsgManager.GetClassByCallIDCallPhone(sqlcon2, callID, callPhone)
                If tcm IsNot Nothing Then
                    If tcm.isAcked = EnumTaxiCallAckResult.用户取消订单 Then
                        '司机等待确认，失败处理，记录司机抢单失败记录
                        Dim cdfi As New ClassTaxiDriverAckInfo
                        cdfi.ackDriverPhone = ""
                        cdfi.ackTid = ""
                        cdfi.ackVno = ""
                        cdfi.callId = callID
                        cdfi.companyID = companyID
                        cdfi.createDate = Now
                        cdfi.callPhoneNum = callPhone
                        cdfi.callSrc = callSrc
                        cdfi.ackLat = 0
                        cdfi.ackLng = 0
                        Me.taxiDriverAckInfoManager.Insert(sqlcon2, cdfi)

                        ' Removing the call from the group means later grabs for this serial find
                        ' no call.
                        voiceUserId.RemoveCallVoice(callID)

                        ClassMyLog.WriteEntry(String.Format("处理用户取消叫车，srcIndex:{0}, callID:{1}, companyID:{2}, callPhone:{3}, callSrc:{4}, sn:{5},bsrc:{6}",
                                  callID, callID, companyID, callPhone, callSrc, tcmSn, bSrc))

                        Return EnumTaxiCallAckResult.用户取消订单
                    End If
                Else
                    ClassMyLog.WriteEntry(String.Format("处理用户取消叫车，未找到CallID、callPhone决定的订单，srcIndex:{0}, callID:{1}, companyID:{2}, callPhone:{3}, callSrc:{4}, sn:{5},bsrc:{6}",
                             callID, callID, companyID, callPhone, callSrc, tcmSn, bSrc))
                End If
            End Using
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "EndTaxiDriverHttp" & ex.StackTrace)
        End Try
        Return EnumTaxiCallAckResult.已应答_成功确认
    End Function


    ''' <summary>
    ''' 这个函数用于把后台扫描到的待下发信息放入缓存，等待calllog服务线程下发
    ''' </summary>
    Public Sub BatchTaxiCallMsgTmpAdd(ByVal tcmList As List(Of ClassTaxiCallMsg), ByVal writeFile As Boolean, ByVal isSingleTest As Boolean)
        Try
            ClassMyLog.WriteEntry(String.Format("测试文本叫车 BatchTaxiCallMsgTmpAdd"))
            ' Only messages in the 添加 state are dispatched, one at a time, and each message's
            ' result is discarded.
            For Each tcm As ClassTaxiCallMsg In tcmList
                If tcm.oprState = EnumDatabaseOprState.添加 Then
                    BatchTaxiCallMsgTmpAddSingle(tcm, writeFile, isSingleTest)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchTaxiCallMsgTmpAdd" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Exact key match on the phone string as loaded by SetBlackPhoneList.
    ''' </summary>
    Public Function IsBlackPhone(ByVal phoneNum As String) As Boolean
        Return Me.blackPhoneHash.isContainsKey(phoneNum)
    End Function

    ''' <summary>
    ''' 获取当前起始地址的
    ''' </summary>
    Public Function GetCompanyListByDepaddr(ByVal depAddr As String, ByVal dstAddr As String, ByVal phoneNum As String,
                                            ByVal depLng As Decimal, ByVal depLat As Decimal) As List(Of ClassTaxiCompanyInfo)
        ' Company selection. Companies whose addr contains the zip code's regionName are taken
        ' first. Only when none match are companies matching cityName taken. An unknown departure
        ' address, or no match at either level, returns an empty list.
        Dim resultList As New List(Of ClassTaxiCompanyInfo)
        Try
            Dim cpa As ClassZipCode = zipCodeManager.GetServerZipCode(depAddr)
            If cpa IsNot Nothing Then
                Dim companyInfoList As List(Of ClassTaxiCompanyInfo) = Me.taxiCompanyInfoManager.GetCompanyInfoList()
                Dim foundDriver As Boolean = False

                For Each cpi In companyInfoList
                    If cpi.addr.Contains(cpa.regionName) Then
                        resultList.Add(cpi)
                        depAddr = ModulePublicFunction.GetCompactAddr(depAddr, cpa.regionName)
                        dstAddr = ModulePublicFunction.GetCompactAddr(dstAddr, cpa.regionName)
                        foundDriver = True
                    End If
                Next

                '没有找到更小一级目录禁用，城区
                If foundDriver = False Then
                    For Each cpi In companyInfoList
                        If cpi.addr.Contains(cpa.cityName) Then
                            resultList.Add(cpi)
                            depAddr = ModulePublicFunction.GetCompactAddr(depAddr, cpa.regionName)
                            dstAddr = ModulePublicFunction.GetCompactAddr(dstAddr, cpa.regionName)
                            foundDriver = True
                        End If
                    Next
                End If

                If foundDriver = False Then
                    ClassMyLog.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编2,depLng:{1}, depLat:{2}, phoneNum:{3}",
                                   depAddr, depLng, depLat, phoneNum))
                    Return resultList
                End If
            Else
                ClassMyLog.WriteEntry(String.Format("{0}在系统中没有找到对应的邮编1,depLng:{1}, depLat:{2}, phoneNum:{3}",
                                                    depAddr, depLng, depLat, phoneNum))
                Return resultList
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetCompanyListByDepaddr" & ex.StackTrace)
        End Try
        Return resultList
    End Function

    ''' <summary>
    ''' 这个函数用于把后台扫描到的待下发信息放入缓存，等待calllog服务线程下发
    ''' </summary>
    Public Function BatchTaxiCallMsgTmpAddSingle(ByVal tcm As ClassTaxiCallMsg, ByVal writeFile As Boolean, ByVal isSingleTest As Boolean) As Boolean
        ' Dispatches one scanned text call. A blacklisted number is logged and skipped. Companies
        ' are chosen like in GetCompanyListByDepaddr, region first with city as fallback. They are
        ' tried in list order until BatchNonVoiceCall reports 已应答_成功确认. Returns True only when the
        ' departure address has no zip code or no company matches. The blacklisted, dispatched and
        ' exception paths return False.
        Try
            Dim phoneNum As String = tcm.callPhone

            Dim ctcpb As ClassTaxiCallPhoneBlack = blackPhoneHash.GetValue(phoneNum)
            CommonDll.ClassMyLog.WriteEntry(
                    String.Format("dd判断{0}是不是禁用叫车电话，禁用列表数量:{1},tcm:{2}", phoneNum, blackPhoneHash.GetCount(), tcm.ToString()))
            If ctcpb Is Nothing Then
                CommonDll.ClassMyLog.WriteEntry(
                    String.Format("dd判断{0}不是禁用叫车电话", phoneNum))

                Dim cpiList As New List(Of ClassTaxiCompanyInfo)

                Dim cpa As ClassZipCode = zipCodeManager.GetServerZipCode(tcm.depAddr)
                If cpa IsNot Nothing Then
                    ' Shortened copies of the addresses. Each matching company shortens them again
                    ' by the same regionName, in the city fallback too.
                    Dim tmpDepAddr As String = tcm.depAddr, tmpDstAddr As String = tcm.destAddr
                    Dim companyInfoList As List(Of ClassTaxiCompanyInfo) = Me.taxiCompanyInfoManager.GetCompanyInfoList()
                    Dim foundDriver As Boolean = False

                    For Each cpi In companyInfoList
                        If cpi.addr.Contains(cpa.regionName) Then
                            cpiList.Add(cpi)
                            tmpDepAddr = ModulePublicFunction.GetCompactAddr(tmpDepAddr, cpa.regionName)
                            tmpDstAddr = ModulePublicFunction.GetCompactAddr(tmpDstAddr, cpa.regionName)
                            foundDriver = True
                        End If
                    Next

                    '没有找到更小一级目录禁用，城区
                    If foundDriver = False Then
                        For Each cpi In companyInfoList
                            If cpi.addr.Contains(cpa.cityName) Then
                                cpiList.Add(cpi)
                                tmpDepAddr = ModulePublicFunction.GetCompactAddr(tmpDepAddr, cpa.regionName)
                                tmpDstAddr = ModulePublicFunction.GetCompactAddr(tmpDstAddr, cpa.regionName)
                                foundDriver = True
                            End If
                        Next
                    End If

                    If foundDriver = False Then
                        CommonDll.ClassMyLog.WriteEntry(String.Format("dd{0}在系统中没有找到对应的邮编2,depLng:{1}, depLat:{2}, phoneNum:{3}",
                                                                     tcm.depAddr, tcm.depLng, tcm.depLat, phoneNum))

                        ' After a three-second pause, -2 is written where BatchNonVoiceCall would
                        ' write the assigned call serial.
                        Thread.Sleep(3000)

                        taxiCallMsgManager.Update(Me.databaseStr, -2, tcm.sn, tmpDepAddr)

                        Return True
                    Else
                        '开始匹配车牌，叫车
                        For Each cpi In cpiList
                            '不包含语音
                            Dim result As EnumTaxiCallAckResult = BatchNonVoiceCall(cpi,
                                                                                  tcm, phoneNum, tmpDepAddr, tmpDstAddr,
                                                                                  writeFile, isSingleTest, _
                                                                                  True, "BatchTaxiCallMsgTmpAddSingle")
                            ClassMyLog.WriteEntry(String.Format("BatchTaxiCallMsgTmpAddSingle处理叫车companyID:{0}, phoneNum:{1}, depAddr:{2}, dstAddr:{3} ",
                                                                cpi.companyID, phoneNum, tmpDepAddr, tmpDstAddr))
                            ' Any other result, including a passenger cancellation or 正在排队下发,
                            ' moves on to the next matching company.
                            If result = EnumTaxiCallAckResult.已应答_成功确认 Then
                                Exit For
                            End If
                        Next
                    End If

                Else
                    CommonDll.ClassMyLog.WriteEntry(
                        String.Format("{0}在系统中没有找到对应的邮编1,depLng:{1}, depLat:{2}, phoneNum:{3}",
                                  tcm.depAddr, tcm.depLng, tcm.depLat, phoneNum))
                    Return True
                End If
            Else
                CommonDll.ClassMyLog.WriteEntry(
                        String.Format("判断{0}是禁用叫车电话", phoneNum))
            End If


        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchTaxiCallMsgTmpAddSingle" & ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' 处理文本叫车
    ''' </summary>
    Public Function BatchNonVoiceCall(ByVal companyInfo As ClassTaxiCompanyInfo, ByVal tcm As ClassTaxiCallMsg,
                                      ByVal phoneNum As String, ByVal depAddr As String, ByVal dstAddr As String,
                                      ByVal writeFile As Boolean,
                                      ByVal isSingleTest As Boolean, ByVal isEnableSleep As Boolean,
                                      ByVal src As String) As EnumTaxiCallAckResult
        ' Dispatches one text call to the group logged in under companyInfo.companyID. Steps in
        ' order: shorten the departure address, register a new call to get its serial, build the
        ' call text, optionally sleep three seconds, and store serial and address in the message
        ' row. Then build the payload, check for a passenger cancellation, and ask the group
        ' whether it can send now. A missing group returns 失败_在语音表中没有企业对应的登陆信息, and an exception
        ' returns 未知_失败.
        Try
            Dim sb As New StringBuilder
            sb.AppendLine(String.Format("找到对应的企业信息，depAddr:{0}, depLng:{1}, depLat:{2}, phoneNum:{3},companyID:{4},src:{5}",
                               depAddr, tcm.depLng, tcm.depLat, phoneNum, companyInfo.companyID, src))

            Dim subTaxiVoice As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(companyInfo.companyID)

            '在服务器中查找起点最相近的邮编
            If zipCodeManager.GetServerZipCode(depAddr) IsNot Nothing Then
                depAddr = zipCodeManager.CompactAddrXian(depAddr)
            End If
            '寻找已经在线的车，统一终端语音分发
            sb.AppendLine("配置信息：" & companyInfo.addr)
            sb.AppendLine("起始地：" & depAddr)

            ' Removes every occurrence of the company's configured address. Example: with addr
            ' 'AB', 'ABC Road' becomes 'C Road'.
            depAddr = depAddr.Replace(companyInfo.addr, "")
            sb.AppendLine("起始地：" & depAddr)


            If subTaxiVoice IsNot Nothing Then
                '查找车牌号结束，开始分发短信
                Dim callId2 As UInt16 = subTaxiVoice.AddCallVoice(phoneNum, tcm.callSrc, 0, subTaxiVoice.UserId, -1)
                ' The call was registered on channel 0 with position -1, the same position value
                ' used for uploads that carry no position byte.
                Dim callPhoneNum As String = phoneNum
                ' Channel 0xFF matches the channel on which terminals upload voice calls, so the
                ' group takes the same path as for an uploaded voice call.
                Dim channel As Byte = &HFF
                Dim oriData As Byte() = New Byte(0) {}
                Array.Resize(oriData, 0)
                Dim callSrc2 As Byte = 0

                Dim newContent As String = ""
                With tcm
                    ' The fields are callType, the reservation date (only for 预约叫车), 从 and the
                    ' departure, 到, the destination, and the content note, joined by commas. Empty
                    ' parts leave adjacent commas. Example: an immediate call without a note gives
                    ' '<callType>,,从<dep>,到,<dst>,'.
                    newContent = String.Format("{0},{3},从{1},到,{2},{4}", .callType, depAddr, dstAddr,
                                               IIf(.callType = EnumTaxiCallType.预约叫车, "预约日期:" & .callDate.ToString("MM月dd日 HH时mm分"), ""),
                                               IIf(.callContent.Length > 0, "叫车内容:" & .callContent, ""))
                End With
                sb.AppendLine(String.Format("生成叫车信息{0}", newContent))

                ' The optional three-second wait happens after the serial is assigned and before
                ' the database row is updated.
                If isEnableSleep Then
                    Thread.Sleep(3000)
                End If

                ' The row is updated before the cancellation check, so a cancelled call still has
                ' its serial and shortened address stored.
                Dim iUpdate As Integer = taxiCallMsgManager.Update(
                        Me.databaseStr, callId2, tcm.sn, depAddr)
                sb.AppendLine(String.Format("taxiCallMsgManager update,影响个数:{0},callId:{1}, phoneNum:{2}, callChannel:{3}, result:{4}, companyID:{5},dbsn:{6}",
                                       iUpdate, callId2, phoneNum, 255, 0, companyInfo.companyID, tcm.sn))

                Dim msgByte As Byte() = ModuleString.ConvertStringToArray(newContent)
                ' Payload size is 5 plus the text length: source byte, two-byte serial, two-byte
                ' text length, then the text. Example: 30 text bytes give a 35-byte array.
                Dim callStrByte As Byte() = New Byte(4 + msgByte.Length - 1 + 1) {}

                '调度来源
                Dim dataIndex As Integer = 0
                callStrByte(dataIndex) = tcm.callSrc
                dataIndex += 1
                '调度序列号
                Dim tmp As Byte() = ModulePacket.ConvertShortToArray(callId2)
                ' The serial is written with the same two-byte conversion used for the serial
                ' echoed to terminals after an upload.
                Array.Copy(tmp, 0, callStrByte, dataIndex, tmp.Length)
                dataIndex += 2
                '调度内容
                tmp = ModulePacket.ConvertShortToArray(msgByte.Length)
                Array.Copy(tmp, 0, callStrByte, dataIndex, tmp.Length)
                dataIndex += 2
                Array.Copy(msgByte, 0, callStrByte, dataIndex, msgByte.Length)

                ' A cancellation stops dispatch, and its result returns to the caller. In
                ' BatchTaxiCallMsgTmpAddSingle that sends the loop on to the next company.
                Dim endTaxiResult As EnumTaxiCallAckResult = EndTaxiDriverHttp(Me.databaseStr, callId2, companyInfo.companyID,
                                                                               tcm.callPhone, tcm.callSrc, tcm.sn, subTaxiVoice, "BatchNonVoiceCall")
                If endTaxiResult <> EnumTaxiCallAckResult.已应答_成功确认 Then
                    ClassMyLog.WriteEntry(sb.ToString)
                    Return endTaxiResult
                End If

                '返回是否可以下发语音
                Dim isAllowSendVoiceData As Boolean = subTaxiVoice.BatchEndUpLoadVoice(writeFile, callId2, callPhoneNum, channel, callStrByte, isSingleTest, oriData, Nothing, Me.voiceSendCache, phoneNum, tcm.callSrc, callSrc2, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)

                sb.AppendLine(String.Format("收到下发文本叫车,userID:{0}, channelID:{1}, callSrc:{2}, callChannel:{3}, srcIndex:{4}, phonenum:{5},isAllowSendVoiceData:{6}",
                                   subTaxiVoice.UserId, channel, tcm.callSrc, callSrc2, callId2, phoneNum, isAllowSendVoiceData))

                ' The group gets no socket (Nothing) and the empty oriData for this text call.
                ' When sending is not allowed now, 正在排队下发 is returned and nothing here retries the
                ' message.
                If isAllowSendVoiceData Then
                    sb.AppendLine(String.Format("允许下发文本叫车"))

                    '先移除，防止重复
                    RemoveHandler subTaxiVoice.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                    AddHandler subTaxiVoice.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent

                    subTaxiVoice.BatchFirstVoice(writeFile, callId2, callPhoneNum, channel, callStrByte, isSingleTest, oriData, Nothing, Me.voiceSendCache, phoneNum, tcm.callSrc, callSrc2, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)
                Else
                    sb.AppendLine(String.Format("不准下发文本叫车，可能在缓存"))
                    ClassMyLog.WriteEntry(sb.ToString)
                    Return EnumTaxiCallAckResult.正在排队下发
                End If

                ClassMyLog.WriteEntry(sb.ToString)
                Return EnumTaxiCallAckResult.已应答_成功确认
            Else
                sb.AppendLine(String.Format("但是，在语音表中没有企业对应的登陆信息,companyID:{0}",
                 companyInfo.companyID))
                ClassMyLog.WriteEntry(sb.ToString)
                Return EnumTaxiCallAckResult.失败_在语音表中没有企业对应的登陆信息
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchNonVoiceCall" & ex.StackTrace)
        End Try
        Return EnumTaxiCallAckResult.未知_失败
    End Function

    ''' <summary>
    ''' 处理文本叫车
    ''' </summary>
    Public Function BatchNonVoiceCallWeiXin(ByVal companyInfo As ClassTaxiCompanyInfo, ByVal tcm As ClassTaxiCallMsg,
                                      ByVal phoneNum As String, ByVal depAddr As String, ByVal dstAddr As String,
                                      ByVal writeFile As Boolean, ByVal isSingleTest As Boolean, ByVal isEnableSleep As Boolean,
                                      ByVal src As String, ByVal sb As StringBuilder) As EnumTaxiCallAckResult
        ' Same dispatch as BatchNonVoiceCall, with these differences: log lines go into the
        ' caller's StringBuilder and are not written here, the address is shortened only after the
        ' group is found, isEnableSleep is ignored, and no passenger cancellation check precedes
        ' sending.
        Try
            sb.AppendLine(String.Format("找到对应的企业信息，depAddr:{0}, depLng:{1}, depLat:{2}, phoneNum:{3},companyID:{4},src:{5}",
                               depAddr, tcm.depLng, tcm.depLat, phoneNum, companyInfo.companyID, src))

            '寻找已经在线的车，统一终端语音分发
            Dim subTaxiVoice As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(companyInfo.companyID)

            If subTaxiVoice IsNot Nothing Then

                If zipCodeManager.GetServerZipCode(depAddr) IsNot Nothing Then
                    depAddr = zipCodeManager.CompactAddrXian(depAddr)
                End If
                sb.AppendLine("配置信息wx：" & companyInfo.addr)
                sb.AppendLine("起始地wx：" & depAddr)
                depAddr = depAddr.Replace(companyInfo.addr, "")
                sb.AppendLine("起始地wx：" & depAddr)

                '查找车牌号结束，开始分发短信
                Dim callId2 As UInt16 = subTaxiVoice.AddCallVoice(phoneNum, tcm.callSrc, 0, subTaxiVoice.UserId, -1)
                Dim callPhoneNum As String = phoneNum
                Dim channel As Byte = &HFF
                Dim oriData As Byte() = New Byte(0) {}
                Array.Resize(oriData, 0)
                Dim callSrc2 As Byte = 0

                Dim newContent As String = ""
                With tcm
                    newContent = String.Format("{0},{3},从{1},到,{2},{4}", .callType, depAddr, dstAddr,
                                               IIf(.callType = EnumTaxiCallType.预约叫车, "预约日期:" & .callDate.ToString("MM月dd日 HH时mm分"), ""),
                                               IIf(.callContent.Length > 0, "叫车内容:" & .callContent, ""))
                End With
                sb.AppendLine(String.Format("生成叫车信息{0}", newContent))

                Dim iUpdate As Integer = taxiCallMsgManager.Update(
                        Me.databaseStr, callId2, tcm.sn, depAddr)
                sb.AppendLine(String.Format("taxiCallMsgManager update,影响个数:{0},callId:{1}, phoneNum:{2}, callChannel:{3}, result:{4}, companyID:{5},dbsn:{6}",
                                       iUpdate, callId2, phoneNum, 255, 0, companyInfo.companyID, tcm.sn))

                Dim msgByte As Byte() = ModuleString.ConvertStringToArray(newContent)
                Dim callStrByte As Byte() = New Byte(4 + msgByte.Length - 1 + 1) {}

                '调度来源
                Dim dataIndex As Integer = 0
                callStrByte(dataIndex) = tcm.callSrc
                dataIndex += 1
                '调度序列号
                Dim tmp As Byte() = ModulePacket.ConvertShortToArray(callId2)
                Array.Copy(tmp, 0, callStrByte, dataIndex, tmp.Length)
                dataIndex += 2
                '调度内容
                tmp = ModulePacket.ConvertShortToArray(msgByte.Length)
                Array.Copy(tmp, 0, callStrByte, dataIndex, tmp.Length)
                dataIndex += 2
                Array.Copy(msgByte, 0, callStrByte, dataIndex, msgByte.Length)

                '返回是否可以下发语音
                Dim isAllowSendVoiceData As Boolean = subTaxiVoice.BatchEndUpLoadVoice(writeFile, callId2, callPhoneNum, channel, callStrByte, isSingleTest, oriData, Nothing, Me.voiceSendCache, phoneNum, tcm.callSrc, callSrc2, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)

                sb.AppendLine(String.Format("收到下发文本叫车,userID:{0}, channelID:{1}, callSrc:{2}, callChannel:{3}, srcIndex:{4}, phonenum:{5},isAllowSendVoiceData:{6}",
                                   subTaxiVoice.UserId, channel, tcm.callSrc, callSrc2, callId2, phoneNum, isAllowSendVoiceData))

                If isAllowSendVoiceData Then
                    sb.AppendLine(String.Format("允许下发文本叫车"))

                    '先移除，防止重复
                    RemoveHandler subTaxiVoice.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent
                    AddHandler subTaxiVoice.TaxiCallVoiceRcvEnd, AddressOf TaxiCallVoiceRcvEndSubEvent

                    subTaxiVoice.BatchFirstVoice(writeFile, callId2, callPhoneNum, channel, callStrByte, isSingleTest, oriData, Nothing, Me.voiceSendCache, phoneNum, tcm.callSrc, callSrc2, tcm.sn, tcm.depLng, tcm.depLat, taxiCompanyInfoManager)
                Else
                    sb.AppendLine(String.Format("不准下发文本叫车，可能在缓存"))

                    Return EnumTaxiCallAckResult.正在排队下发
                End If

                Return EnumTaxiCallAckResult.已应答_成功确认
            Else
                sb.AppendLine(String.Format("但是，在语音表中没有企业对应的登陆信息,companyID:{0}", companyInfo.companyID))
                Return EnumTaxiCallAckResult.失败_在语音表中没有企业对应的登陆信息
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchNonVoiceCallWeiXin" & ex.StackTrace)
        End Try
        Return EnumTaxiCallAckResult.未知_失败
    End Function


    ''' <summary>
    ''' 获取测试信息数量
    ''' </summary>
    Public Function GetDetailsInfo() As String
        ' Builds a status text per group: company name from the cache only, channel details and
        ' position count. The total position count across all groups is put in front. Returns an
        ' empty string on exception.
        Try
            Dim totalCount As Integer = 0
            Dim sb As New StringBuilder
            For Each vUserID As ClassTaxiVoiceUserID In Me.voiceHash.GetList
                Dim compnayName As String = ""
                Dim cci = Me.taxiCompanyInfoManager.GetCompanyInfoByCompanyIDOnlyCache(vUserID.UserId)
                If cci IsNot Nothing Then
                    compnayName = cci.companyName
                End If

                sb.AppendLine(String.Format("用户:{0}--{1}", vUserID.UserId, compnayName))
                sb.AppendLine(vUserID.GetChannelHashDetails())
                sb.AppendLine("positionCount:" & vUserID.GetPositionHashCount)
                totalCount += vUserID.GetPositionHashCount()
            Next

            Return "总计:" & totalCount & "  " & sb.ToString
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "GetDetailsInfo")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Grab handling for calls from app and web sources. An unacked call is first checked for
    ''' passenger cancellation; a cancelled call gets 乘客取消订单 with the serial and a text. Otherwise
    ''' the grabbing vehicle is looked up, both NoneVoice result events are wired to this class, and
    ''' SetCallVoiceAcked runs with mode 2. An already acked call gets 失败_订单已被抢 carrying the winning
    ''' plate. An unknown serial gets 失败_叫车语音不存在.
    ''' </summary>
    Public Sub BatchDriverAckNoneVoice(ByVal srcIndex As UInt16, ByVal writeFile As Boolean, ByVal voiceUserId As ClassTaxiVoiceUserID,
                                       ByVal tid As String, ByVal userID As String, ByVal data As Byte(),
                                       ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType,
                                       ByVal emptyData As Byte(), ByVal lng As Double, ByVal lat As Double,
                                       ByVal itcp As NetLibrary.TITCP,
                                       ByVal smsPwd As String, ByVal smsCustomerID As Integer, ByVal smsUserName As String,
                                       ByVal isSingleTest As Boolean, ByVal isNav As Boolean, ByVal gaoDeKey As String,
                                       ByVal smsProvider As EnumSmsProvider, ByVal taxiCompanyCode As String)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = voiceUserId.GetCallVoice(srcIndex)
            ' cvc is the group's record of the call, holding the passenger phone, acked state and
            ' winning plate.
            If cvc IsNot Nothing Then
                Dim index As Integer = 0
                If cvc.IsAcked = False Then

                    '先判断是否为取消的订单
                    If EndTaxiDriverHttp(Me.databaseStr, srcIndex, userID, cvc.callPhoneNum, callSrc, -1, voiceUserId, "BatchDriverAckNoneVoice") = EnumTaxiCallAckResult.用户取消订单 Then

                        Dim ackConent As Byte() = ModuleString.ConvertStringToArray("乘客取消订单")
                        ' Layout: two-byte serial, one length byte, then the text. New Byte(2 + n
                        ' - 1 + 1) gives 3 + n bytes.
                        Dim smsCmd As Byte() = New Byte(2 + ackConent.Length - 1 + 1) {}
                        Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex)
                        Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
                        index += tmp.Length

                        smsCmd(index) = ackConent.Length
                        index += 1
                        Array.Copy(ackConent, 0, smsCmd, index, ackConent.Length)

                        ClassMyLog.WriteEntry("开始处理司机确认")
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.乘客取消订单, EnumVoiceCmdResult.成功, smsCmd, itcp, writeFile, tid)

                        ClassMyLog.WriteEntry(String.Format("{0}叫车111，乘客取消订单,但已被车牌号{1}终端号{2}抢走3,sendbytes:{3}", tid, cvc.AckVno, cvc.AckTid, BitConverter.ToString(smsCmd)))
                        RaiseEvent SendTaxiCallSms(data, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_乘客取消订单, cvc.CallIndex, userID, "", callSrc, lng, lat)
                    Else
                        '司机抢单，所有叫车CallIndex
                        Dim smsCmd As Byte() = New Byte(2 + cvc.callPhoneNum.Length - 1 + 1) {}
                        ' Same layout as the cancellation reply, with the passenger phone as the
                        ' text. The array is sized by the phone's character count.
                        Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex)
                        Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
                        index += tmp.Length
                        smsCmd(index) = cvc.callPhoneNum.Length
                        index += 1
                        tmp = ModuleString.ConvertStringToArray(cvc.callPhoneNum)
                        Array.Copy(tmp, 0, smsCmd, index, tmp.Length)

                        '获取DriverPhone到本地变量,在取消注册销毁
                        Dim vehicleInfo2 As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(
                            Microsoft.VisualBasic.Strings.Right(tid, 12), dbStr, False, False, -1)
                        ' The vehicle is looked up by the last 12 characters of the tid. A missing
                        ' vehicle is logged, and the grab continues with empty plate, phone and
                        ' name.
                        Dim vehicleCode2 As String = ""
                        Dim intelTerminalCode2 As String = ""
                        Dim driverName2 As String = ""
                        If vehicleInfo2 IsNot Nothing Then
                            vehicleCode2 = vehicleInfo2.VehicleNO
                            intelTerminalCode2 = vehicleInfo2.OwnerMobileTelephone
                            driverName2 = vehicleInfo2.Owner
                        Else
                            ClassMyLog.WriteEntry(String.Format("没有找到对应的车辆信息NoneVoice,tid:{0}, userID:{1}, srcIndex:{2}",
                                                                tid, userID, srcIndex))
                        End If
                        ' Context handed to the result events. Handlers unpack it by position, so
                        ' the order is fixed: 0 userID, 1 call, 2 group, 3 SMS user, 4 SMS
                        ' password, 5 SMS customer id, 6 test flag, 7 navigation flag, 8 source, 9
                        ' GaoDe key, 10 connection string, 11 SMS provider, 12 company code.
                        ' Adding a field means changing every handler that reads it.
                        Dim args As Object = New Object() {userID, cvc, voiceUserId, smsUserName,
                                                           smsPwd, smsCustomerID, isSingleTest, isNav,
                                                           callSrc, gaoDeKey, dbStr, smsProvider, taxiCompanyCode}
                        ' Remove-then-add keeps exactly one subscription per handler across
                        ' repeated grabs on the same group.
                        RemoveHandler voiceUserId.SendQiangDanSuccessAckToDriverNoneVoice, AddressOf SendQiangDanSuccessAckToDriverNonVoice
                        AddHandler voiceUserId.SendQiangDanSuccessAckToDriverNoneVoice, AddressOf SendQiangDanSuccessAckToDriverNonVoice

                        RemoveHandler voiceUserId.SendQiangDanFailAckToDriverNoneVoice, AddressOf SendQiangDanFailAckToDriverNonVoice
                        AddHandler voiceUserId.SendQiangDanFailAckToDriverNoneVoice, AddressOf SendQiangDanFailAckToDriverNonVoice
                        ' Mode 2 here versus 1 in BatchDriverAckVoice; forceAck is False on this
                        ' path.
                        voiceUserId.SetCallVoiceAcked(srcIndex, tid, vehicleCode2, args, 2, lng, lat, itcp, data,
                                                      cvc.callPhoneNum, intelTerminalCode2, userID, False, driverName2)

                    End If
                Else
                    ' Already grabbed: the reply carries the winning plate after the serial and
                    ' its length byte.
                    Dim smsCmd As Byte() = ModuleString.ConvertStringToArray(cvc.AckVno)
                    Dim smsCmd2 As Byte() = New Byte(2 + smsCmd.Length - 1 + 1) {}
                    Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex)
                    Array.Copy(tmp, 0, smsCmd2, index, tmp.Length)
                    index += tmp.Length
                    smsCmd2(index) = smsCmd.Length
                    index += 1
                    Array.Copy(smsCmd, 0, smsCmd2, index, smsCmd.Length)
                    index += tmp.Length

                    ' The loser is also reported through SendTaxiCallSms with its own position.
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, smsCmd2, itcp, writeFile, tid)
                    RaiseEvent SendTaxiCallSms(data, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userID, "", callSrc, lng, lat)
                End If
            Else
                ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFile, tid)
                RaiseEvent SendTaxiCallSms(data, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, userID, "", callSrc, lng, lat)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "BatchDriverAckNoneVoice:" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 批量处理司机抢单
    ''' </summary>
    Public Sub BatchDriverAckVoice(ByVal srcIndex As UInt16, ByVal writeFile As Boolean, ByVal voiceUserId As ClassTaxiVoiceUserID,
                                   ByVal tid As String, ByVal userID As String, ByVal oridata As Byte(),
                                   ByVal dbStr As String, ByVal callSrc As EnumAccessDeviceType,
                                   ByVal emptyData As Byte(), ByVal lng As Double, ByVal lat As Double,
                                   ByVal itcp As NetLibrary.TITCP,
                                   ByVal smsPwd As String, ByVal smsCustomerID As Integer, ByVal smsUserName As String,
                                   ByVal isSingleTest As Boolean, ByVal isNav As Boolean, ByVal gaoDeKey As String,
                                   ByVal forceAck As Boolean, ByVal smsProvider As EnumSmsProvider, ByVal taxiCompanyCode As String)
        ' Grab handling for voice calls. The call must exist and hold at least one voice segment;
        ' otherwise the reply is 失败_叫车语音不存在. For an unacked call, the vehicle is looked up, the
        ' voice result events are rewired to this class, and SetCallVoiceAcked runs in mode 1 with
        ' forceAck passed through. An already acked call gets 失败_订单已被抢. This path does not check
        ' for passenger cancellation.
        Try
            Dim writeFileLog As Boolean = writeFile

            Dim cvc As ClassTaxiCallVoiceChannel = voiceUserId.GetCallVoice(srcIndex)
            If cvc IsNot Nothing Then
                '司机抢单，所有叫车CallIndex
                Dim index As Integer = 0
                ' A call whose voice list is missing is treated like an unknown call, with an
                ' empty payload.
                If cvc.CallVoiceData IsNot Nothing Then
                    If cvc.CallVoiceData.Count > 0 Then
                        If cvc.IsAcked = False Then

                            '获取DriverPhone到本地变量,在取消注册销毁
                            Dim vehicleInfo2 As ClassVehicleInfo = vehicleInfoManager.GetVehicleInfoByTid(
                                Microsoft.VisualBasic.Strings.Right(tid, 12), dbStr, False, False, -1)
                            ' The vehicle is looked up by the last 12 characters of the tid. A
                            ' missing vehicle is logged, and the grab continues with empty plate,
                            ' phone and name.
                            Dim vehicleCode2 As String = ""
                            Dim intelTerminalCode2 As String = ""
                            Dim driverName As String = ""
                            If vehicleInfo2 IsNot Nothing Then
                                vehicleCode2 = vehicleInfo2.VehicleNO
                                intelTerminalCode2 = vehicleInfo2.OwnerMobileTelephone
                                driverName = vehicleInfo2.Owner
                            Else
                                ClassMyLog.WriteEntry(String.Format("没有找到对应的车辆信息,tid:{0}, userID:{1}, srcIndex:{2}",
                                                                    tid, userID, srcIndex))
                            End If

                            '先更换司机抢单的状态
                            Dim args As Object = New Object() {userID, cvc, voiceUserId, smsUserName,
                                                               smsPwd, smsCustomerID, isSingleTest, isNav,
                                                                callSrc, gaoDeKey, dbStr, smsProvider, taxiCompanyCode}
                            ' The same context array order as in BatchDriverAckNoneVoice is
                            ' required by SendQiangDanSucessAckToDriver and
                            ' SendQiangDanFailAckToDriver.
                            RemoveHandler voiceUserId.SendQiangDanSuccessAckToDriverVoice, AddressOf SendQiangDanSucessAckToDriver
                            RemoveHandler voiceUserId.SendQiangDanFailAckToDriverVoice, AddressOf SendQiangDanFailAckToDriver
                            AddHandler voiceUserId.SendQiangDanSuccessAckToDriverVoice, AddressOf SendQiangDanSucessAckToDriver
                            AddHandler voiceUserId.SendQiangDanFailAckToDriverVoice, AddressOf SendQiangDanFailAckToDriver
                            ' forceAck comes from the 强制接单 case as True and from 司机抢单 as False.
                            voiceUserId.SetCallVoiceAcked(srcIndex, tid, vehicleCode2, args, 1, lng, lat, itcp, oridata,
                                                          cvc.callPhoneNum, intelTerminalCode2, userID, forceAck, driverName)

                        Else
                            Dim smsCmd As Byte() = ModuleString.ConvertStringToArray(cvc.AckVno)
                            Dim smsCmd2 As Byte() = New Byte(2 + smsCmd.Length - 1 + 1) {}
                            Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex)
                            Array.Copy(tmp, 0, smsCmd2, index, tmp.Length)
                            index += tmp.Length
                            smsCmd2(index) = smsCmd.Length
                            index += 1
                            Array.Copy(smsCmd, 0, smsCmd2, index, smsCmd.Length)
                            index += tmp.Length

                            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢, smsCmd2, itcp, writeFileLog,
                                                      tid)

                            ClassMyLog.WriteEntry(String.Format("{0}语音叫车，但已被车牌号{1}终端号{2}抢走5,sendbytes:{3}",
                                                                tid, cvc.AckVno, cvc.AckTid, BitConverter.ToString(smsCmd2)))
                            RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userID, "", callSrc, lng, lat)
                        End If
                    Else
                        ' The voice list exists but is empty. The reply is still 失败_叫车语音不存在, but
                        ' its payload carries the call's acked plate.
                        Dim smsCmd As Byte() = ModuleString.ConvertStringToArray(cvc.AckVno)
                        Dim smsCmd2 As Byte() = New Byte(2 + smsCmd.Length - 1 + 1) {}
                        Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex)
                        Array.Copy(tmp, 0, smsCmd2, index, tmp.Length)
                        index += tmp.Length
                        smsCmd2(index) = smsCmd.Length
                        index += 1
                        Array.Copy(smsCmd, 0, smsCmd2, index, smsCmd.Length)
                        index += tmp.Length
                        ClassMyLog.WriteEntry(String.Format("{0}语音叫车，但已被车牌号{1}终端号{2}抢走2,sendbytes:{3}",
                                                            tid, cvc.AckVno, cvc.AckTid, BitConverter.ToString(smsCmd2)))
                        ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, smsCmd2, itcp, writeFileLog,
                                                  tid)

                        RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, cvc.CallIndex, userID, "", callSrc, lng, lat)
                    End If
                Else
                    ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFileLog, tid)

                    RaiseEvent SendTaxiCallSms(oridata, cvc.callPhoneNum, tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, cvc.CallIndex,
                                               userID, "", callSrc, lng, lat)
                End If
            Else
                ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_叫车语音不存在, emptyData, itcp, writeFileLog, tid)

                RaiseEvent SendTaxiCallSms(oridata, "", tid, "", "", "", "", EnumVoiceCmdResult.失败_叫车语音不存在, srcIndex, userID, "", callSrc, lng, lat)
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"BatchDriverAckVoice:StackTrace:{ex.StackTrace}")
        End Try


    End Sub


    ''' <summary>
    ''' Result callback from the group when a non-voice grab loses. o is the context array built in
    ''' BatchDriverAckNoneVoice. Indexing a value declared As Object like this relies on late
    ''' binding, which requires Option Strict Off. The reply carries serial, plate length and plate,
    ''' then SendTaxiCallSms reports 失败_订单已被抢.
    ''' </summary>
    Public Sub SendQiangDanFailAckToDriverNonVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)
        Try
            Dim index As Integer = 0
            Dim smsCmd As Byte() = ModuleString.ConvertStringToArray(ackVno)
            Dim smsCmd2 As Byte() = New Byte(2 + smsCmd.Length - 1 + 1) {}
            Dim srcIndex2 As UInt16 = cav.callIndex
            Dim itcp2 As NetLibrary.TITCP = cav.itcp
            Dim tid2 As String = cav.tid
            Dim oridata2 As Byte() = cav.oriData
            Dim phoneNum As String = cav.callPhoneNum

            Dim tmpIndex As Integer = 0
            ' The positions read here must match the order in which BatchDriverAckNoneVoice builds
            ' args.
            Dim userId As String = o(tmpIndex)
            tmpIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(tmpIndex)
            tmpIndex += 1
            Dim userId2 As ClassTaxiVoiceUserID = o(tmpIndex)
            tmpIndex += 1
            Dim smsUserName As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsPwd As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsCustomerID As Integer = o(tmpIndex)
            tmpIndex += 1
            Dim isSingleTest As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim isNav As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(tmpIndex)
            tmpIndex += 1
            Dim gaoDeKey As String = o(tmpIndex)
            tmpIndex += 1
            Dim dbStr As String = o(tmpIndex)
            tmpIndex += 1

            ' The loser's reply uses the serial stored on cav, not the one from the grabbing
            ' packet.
            Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex2)
            Array.Copy(tmp, 0, smsCmd2, index, tmp.Length)
            index += tmp.Length
            smsCmd2(index) = smsCmd.Length
            index += 1
            Array.Copy(smsCmd, 0, smsCmd2, index, smsCmd.Length)
            index += tmp.Length

            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢,
                                      smsCmd2, itcp2, Me._isWriteFileLog,
                                      tid2)
            RaiseEvent SendTaxiCallSms(oridata2, phoneNum, tid2, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cvc.CallIndex, userId, "", callSrc, cav.lng, cav.lat)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanFailAckToDriverNonVoice")
        End Try
    End Sub


    ''' <summary>
    ''' Result callback when a non-voice grab wins. Order: confirm to the grabbing terminal with
    ''' serial and passenger phone, unpack the context, read departure and destination from the
    ''' stored call message, and raise NeedSendCallUserinfoToDriver. Then optionally reverse-geocode
    ''' the grab position, broadcast plate and address to the group, raise RecDriverAck, call
    ''' BatchSendQueueOnAck, and compose the SMS. One Try covers every step, so a failure skips all
    ''' later steps.
    ''' </summary>
    Public Sub SendQiangDanSuccessAckToDriverNonVoice(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
        Try

            '寻找Tid对应的终端在线通道
            Dim itcp2 As NetLibrary.TITCP = cav.itcp
            Dim oridata2 As Byte() = cav.oriData
            Dim vno As String = cav.vno
            Dim tid2 As String = cav.tid
            Dim lng As Decimal = cav.lng
            Dim lat As Decimal = cav.lat
            Dim driverPhone2 As String = cav.driverPhoneNum

            Dim srcIndex2 As UInt16 = cav.callIndex
            '司机抢单成功，需要下发要求避让等操作，发送司机自动应答.
            '发送语音，发送文本。发送司机超时15秒（考虑推送消息到手机失败，所以改成15，原来10秒）强制接单。发送司机抢单确认
            Dim index As Integer = 0
            '--发抢到单的消息(单个司机发送确认), 0x02
            Dim smsCmd As Byte() = New Byte(2 + cav.callPhoneNum.Length - 1 + 1) {}
            Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex2)
            Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
            index += tmp.Length
            smsCmd(index) = cav.callPhoneNum.Length
            index += 1
            tmp = ModuleString.ConvertStringToArray(cav.callPhoneNum)
            Array.Copy(tmp, 0, smsCmd, index, tmp.Length)


            ' Logging follows the constructor flag, because the callback has no per-packet flag.
            Dim isWriteFileLog As Boolean = Me._isWriteFileLog

            ClassMyLog.WriteEntry("开始处理司机确认")
            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.成功, smsCmd, itcp2, isWriteFileLog, tid2)
            Dim tmpIndex As Integer = 0
            Dim userId As String = o(tmpIndex)
            tmpIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(tmpIndex)
            tmpIndex += 1
            Dim userId2 As ClassTaxiVoiceUserID = o(tmpIndex)
            tmpIndex += 1
            Dim smsUserName As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsPwd As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsCustomerID As Integer = o(tmpIndex)
            tmpIndex += 1
            Dim isSingleTest As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim isNav As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(tmpIndex)
            tmpIndex += 1
            Dim gaoDeKey As String = o(tmpIndex)
            tmpIndex += 1
            Dim dbStr As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsProvider As EnumSmsProvider = o(tmpIndex)
            tmpIndex += 1
            Dim taxiComanyCode As String = o(tmpIndex)

            '发送下发AddressAndUserInfo
            Dim cmcm1 As ClassTaxiCallMsg = Me.taxiCallMsgManager.GetClassByCallIDCallPhone(
                Me.databaseStr, srcIndex2, cvc.callPhoneNum)
            Dim startAddr As String = ""
            Dim dstAddr As String = ""
            ' A missing call message leaves both addresses empty in the event below.
            If cmcm1 IsNot Nothing Then
                startAddr = cmcm1.depAddr
                dstAddr = cmcm1.destAddr
            End If

            ' smsCmd is passed as sender while it still holds the confirmation payload; it is
            ' resized for the announcement afterwards.
            RaiseEvent NeedSendCallUserinfoToDriver(smsCmd, cvc.callPhoneNum, startAddr, dstAddr, tid2, vno)

            '发送发短信、输出界面
            Dim callAddr As String = ""
            ' The address is looked up only when the driver's grab packet set the navigation flag;
            ' otherwise it stays empty.
            If isNav Then
                '发送消息成功，开始发短信
                Dim gaoDeAddr2 As New WindowsControlLibrary.GaoDe.ClassGetGaoDeAddrSync()
                Dim ggadd As WindowsControlLibrary.GaoDe.GaoDeAddrResult = gaoDeAddr2.GetAddr(gaoDeKey, Convert.ToDouble(lng),
                                                                                              Convert.ToDouble(lat), 0)
                If isWriteFileLog Then
                    ClassMyLog.WriteEntry(
                        String.Format("去查地址准备发送短信到{0},lng:{1},lat:{2}", cvc.callPhoneNum, lng, lat))
                End If

                ' An address is used only when the lookup returned info 'ok' in any letter case.
                ' The first road name, if any, is appended to the formatted address. Otherwise the
                ' address stays empty.
                If ggadd IsNot Nothing AndAlso ggadd.info IsNot Nothing AndAlso ggadd.info.ToLower = "ok" Then
                    Dim gaoDeAddr As WindowsControlLibrary.GaoDe.GaoDeAddrRegeoCode = ggadd.regeocode
                    callAddr = gaoDeAddr.formatted_address
                    If gaoDeAddr.roads.Length > 0 Then
                        callAddr = callAddr & " " & gaoDeAddr.roads(0).ToString
                    End If

                    If isWriteFileLog Then
                        ClassMyLog.WriteEntry(
                            String.Format("地址{1}查询到，准备发送短信到{0},lng:{2},lat:{3}", cvc.callPhoneNum, callAddr, lng,
                                          lat))
                    End If
                End If
            End If

            ' ASCII commas and semicolons become full-width ones, and the address is then
            ' shortened like other addresses.
            callAddr = callAddr.Replace(",", "，").Replace(";", "；")
            callAddr = zipCodeManager.CompactAddrXian(callAddr)

            ' Builds the 司机抢单成功地址 payload by resizing the earlier array: source byte, two-byte
            ' call index, plate length, plate, address length, address. Example: a 7-byte plate
            ' and a 20-byte address give 4 + 7 = 11 bytes, then 11 + 1 + 20 = 32, with the address
            ' length at offset 11.
            Dim callAddrByte As Byte() = ModuleString.ConvertStringToArray(vno)
            Array.Resize(smsCmd, 4 + callAddrByte.Length)
            index = 0
            smsCmd(index) = cvc.CallSrc
            index += 1

            tmp = ModulePacket.ConvertShortToArray(cvc.CallIndex)
            Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
            index += tmp.Length

            smsCmd(index) = callAddrByte.Length
            index += 1
            Array.Copy(callAddrByte, 0, smsCmd, index, callAddrByte.Length)
            index += callAddrByte.Length

            callAddrByte = ModuleString.ConvertStringToArray(callAddr)
            Array.Resize(smsCmd, smsCmd.Length + 1 + callAddrByte.Length)
            smsCmd(index) = callAddrByte.Length
            index += 1
            Array.Copy(callAddrByte, 0, smsCmd, index, callAddrByte.Length)

            ' The announcement goes to the whole group, with the call's acked tid as the sender.
            userId2.SendVoiceMsgToAll(cvc.AckTid, itcp2, isSingleTest, isWriteFileLog, smsCmd, EnumVoiceCmd.司机抢单成功地址, EnumVoiceCmdResult.成功)

            ClassMyLog.WriteEntry("结束处理司机确认")
            RaiseEvent RecDriverAck(oridata2, tid2, vno, driverPhone2, cvc.CallIndex, userId, cvc.callPhoneNum, callAddr, callSrc,
                                    Convert.ToDouble(lng), Convert.ToDouble(lat))

            userId2.BatchSendQueueOnAck()

            Dim companyName As String = ""
            Dim servicePhone As String = ""

            ' Company info drives the SMS decision. Without it, the event is still raised with the
            ' text marked --企业信息不全.
            Dim companyInfo As ClassTaxiCompanyInfo = Me.taxiCompanyInfoManager.GetCompanyInfoByCompanyID(userId, databaseStr)
            If companyInfo IsNot Nothing Then


                companyName = companyInfo.companyName
                servicePhone = companyInfo.servicePhone

                ' The SMS is sent only when the company has isSendSms set. SendTaxiCallSms is
                ' raised in all three branches; when nothing is sent, the text is marked --短信禁发 or
                ' --企业信息不全.
                If companyInfo.isSendSms Then

                    ' The placeholders are those listed for _callSmsModel, and '#' characters are
                    ' stripped before sending.
                    Dim sendSms As String = String.Format(_callSmsModel,
                                                          Chr(13) & Chr(10), driverPhone2, callAddr, vno, companyName, servicePhone, cav.driverName)

                    '发送短信
                    sendSms = sendSms.Replace("#", "")
                    ModulePublicFunction.SendSmsToPhone(sendSms, cvc.callPhoneNum, cvc.AckVno, cvc.CallIndex, userId, "",
                                                        databaseStr, smsProvider, smsCustomerID, smsUserName,
                                                        smsPwd, taxiComanyCode, servicePhone)

                    RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                               cvc.CallIndex,
                                               userId, sendSms, callSrc, lng, lat)
                    If isWriteFileLog Then
                        ClassMyLog.WriteEntry(String.Format("sendSms1:{0}, lng:{1}, lat:{2}", sendSms, lng, lat))
                    End If
                Else
                    Dim sendSms As String = String.Format(_callSmsModel & "--短信禁发", Chr(13) & Chr(10), driverPhone2, callAddr, vno, companyName, servicePhone, cav.driverName)
                    sendSms = sendSms.Replace("#", "")
                    RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                               cvc.CallIndex,
                                               userId, sendSms, callSrc, lng, lat)
                End If
            Else
                Dim sendSms As String = String.Format(_callSmsModel & "--企业信息不全", Chr(13) & Chr(10), driverPhone2,
                                                      callAddr, vno, companyName, servicePhone, cav.driverName)
                sendSms = sendSms.Replace("#", "")
                RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                           cvc.CallIndex,
                                           userId, sendSms, callSrc, lng, lat)
                If isWriteFileLog Then
                    ClassMyLog.WriteEntry(String.Format("sendSms3:{0}, lng:{1}, lat:{2}", sendSms, lng, lat))
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSuccessAckToDriverNonVoice" & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Result callback when a voice grab loses. It replies 失败_订单已被抢 with serial, plate length and
    ''' plate, then raises SendTaxiCallSms. The context array is unpacked by position, in the order
    ''' BatchDriverAckVoice builds it.
    ''' </summary>
    Public Sub SendQiangDanFailAckToDriver(ByVal o As Object, ByVal cav As ClassCallAckVehicle, ByVal ackVno As String, ByVal ackTid As String)
        Try
            Dim index As Integer = 0
            '--发已经被抢的消息(单个司机发送确认), 0x012
            Dim smsCmd As Byte() = ModuleString.ConvertStringToArray(ackVno)
            Dim smsCmd2 As Byte() = New Byte(2 + smsCmd.Length - 1 + 1) {}
            Dim srcIndex2 As UInt16 = cav.callIndex
            Dim itcp2 As NetLibrary.TITCP = cav.itcp
            Dim tid2 As String = cav.tid
            Dim oridata2 As Byte() = cav.oriData

            Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex2)
            Array.Copy(tmp, 0, smsCmd2, index, tmp.Length)
            index += tmp.Length
            smsCmd2(index) = smsCmd.Length
            index += 1
            Array.Copy(smsCmd, 0, smsCmd2, index, smsCmd.Length)
            index += tmp.Length

            Dim tmpIndex As Integer = 0
            Dim userId As String = o(tmpIndex)
            tmpIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(tmpIndex)
            tmpIndex += 1
            Dim userId2 As ClassTaxiVoiceUserID = o(tmpIndex)
            tmpIndex += 1
            Dim smsUserName As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsPwd As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsCustomerID As Integer = o(tmpIndex)
            tmpIndex += 1
            Dim isSingleTest As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim isNav As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(tmpIndex)
            tmpIndex += 1
            Dim gaoDeKey As String = o(tmpIndex)
            tmpIndex += 1
            Dim dbStr As String = o(tmpIndex)
            tmpIndex += 1

            ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认, EnumVoiceCmdResult.失败_订单已被抢,
                                      smsCmd2, itcp2, Me._isWriteFileLog,
                                      tid2)
            RaiseEvent SendTaxiCallSms(oridata2, cav.callPhoneNum, tid2, "", "", "", "", EnumVoiceCmdResult.失败_订单已被抢, cav.callIndex, userId, "", callSrc,
                                       cav.lng, cav.lat)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanFailAckToDriver" & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Result callback when a voice grab wins. The steps mirror the non-voice handler, but the
    ''' departure and destination passed to NeedSendCallUserinfoToDriver are empty. The work is
    ''' split into separate Try blocks. A failed address lookup leaves the address empty, and a
    ''' failed announcement still lets RecDriverAck and the SMS go out.
    ''' </summary>
    Public Sub SendQiangDanSucessAckToDriver(ByVal o As Object, ByVal cav As ClassCallAckVehicle)
        Try
            ' A Nothing cav is logged and ends the callback before anything is sent.
            If cav Is Nothing Then
                ClassMyLog.WriteEntry("SendQiangDanSucessAckToDriver cav is nothing")
                Return
            End If

            '寻找Tid对应的终端在线通道
            Dim itcp2 As NetLibrary.TITCP = cav.itcp
            Dim oridata2 As Byte() = cav.oriData
            Dim vno As String = cav.vno
            Dim tid2 As String = cav.tid
            Dim lng As Decimal = cav.lng
            Dim lat As Decimal = cav.lat
            Dim driverPhone2 As String = cav.driverPhoneNum

            Dim srcIndex2 As UInt16 = cav.callIndex
            '司机抢单成功，需要下发要求避让等操作，发送司机自动应答.
            '发送语音，发送文本。发送司机超时15秒（考虑推送消息到手机失败，所以改成15，原来10秒）强制接单。发送司机抢单确认
            Dim index As Integer = 0
            '--发抢到单的消息(单个司机发送确认), 0x02
            Dim smsCmd As Byte() = New Byte(2 + cav.callPhoneNum.Length - 1 + 1) {}
            Dim tmp As Byte() = ModulePacket.ConvertShortToArray(srcIndex2)
            Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
            index += tmp.Length
            smsCmd(index) = cav.callPhoneNum.Length
            index += 1
            tmp = ModuleString.ConvertStringToArray(cav.callPhoneNum)
            Array.Copy(tmp, 0, smsCmd, index, tmp.Length)


            Dim isWriteFileLog As Boolean = Me._isWriteFileLog

            Dim tmpIndex As Integer = 0
            Dim userId As String = o(tmpIndex)

            tmpIndex += 1
            Dim cvc As ClassTaxiCallVoiceChannel = o(tmpIndex)
            tmpIndex += 1
            Dim userId2 As ClassTaxiVoiceUserID = o(tmpIndex)
            tmpIndex += 1
            Dim smsUserName As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsPwd As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsCustomerID As Integer = o(tmpIndex)
            tmpIndex += 1
            Dim isSingleTest As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim isNav As Boolean = o(tmpIndex)
            tmpIndex += 1
            Dim callSrc As EnumAccessDeviceType = o(tmpIndex)
            tmpIndex += 1
            Dim gaoDeKey As String = o(tmpIndex)
            tmpIndex += 1
            Dim dbStr As String = o(tmpIndex)
            tmpIndex += 1
            Dim smsProvider As EnumSmsProvider = o(tmpIndex)
            tmpIndex += 1
            Dim taxiComanyCode As String = o(tmpIndex)


            Dim callAddr As String = ""

            ' First block: confirm to the winner and, if navigation is on, resolve the address.
            ' Lookup errors are caught inside, so the address stays empty and the block continues.
            Try
                ModuleFunction.SendAckCmd(EnumVoiceCmd.司机抢单确认,
                                            EnumVoiceCmdResult.成功,
                                            smsCmd, itcp2, isWriteFileLog, tid2)

                ' Unlike the non-voice handler, no call message is read, so both addresses are
                ' empty.
                RaiseEvent NeedSendCallUserinfoToDriver(smsCmd, cav.callPhoneNum, "", "", tid2, vno)

                If isNav Then
                    '发送消息成功，开始发短信
                    Try
                        Dim gaoDeAddr2 As New WindowsControlLibrary.GaoDe.ClassGetGaoDeAddrSync()
                        Dim ggadd As WindowsControlLibrary.GaoDe.GaoDeAddrResult = gaoDeAddr2.GetAddr(gaoDeKey, Convert.ToDouble(lng),
                                                                                                      Convert.ToDouble(lat), 0)
                        If ggadd IsNot Nothing Then
                            If ggadd.info IsNot Nothing AndAlso ggadd.info.ToLower = "ok" Then
                                ' Each part of the lookup reply is checked before use, and each
                                ' failed check logs why the address stayed empty.
                                If ggadd.regeocode IsNot Nothing AndAlso ggadd.regeocode.formatted_address IsNot Nothing AndAlso ggadd.regeocode.roads IsNot Nothing Then
                                    Dim gaoDeAddr As WindowsControlLibrary.GaoDe.GaoDeAddrRegeoCode = ggadd.regeocode
                                    callAddr = gaoDeAddr.formatted_address
                                    If gaoDeAddr.roads.Length > 0 Then
                                        callAddr = callAddr & " " & gaoDeAddr.roads(0).ToString
                                    Else
                                        ClassMyLog.WriteEntry("get gaodeAddr fail,gar is ok,但 roads长度为0 " & ggadd.info)
                                    End If
                                Else
                                    ClassMyLog.WriteEntry("get gaodeAddr fail,gar params is nothing " & ggadd.info)
                                End If
                            Else
                                ClassMyLog.WriteEntry("get gaodeAddr fail,gar isnot ok or gar.info is nothing,result is: " &
                                                      IIf(ggadd.info Is Nothing, "gar.info is nothing", ggadd.info))
                            End If
                        Else
                            ClassMyLog.WriteEntry("get gaodeAddr fail,gar is nothing")
                        End If
                    Catch ex As Exception
                        ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver4444:" & ex.StackTrace)
                    End Try
                End If

                ' ASCII commas and semicolons become full-width ones before shortening, as in the
                ' non-voice handler.
                callAddr = callAddr.Replace(",", "，").Replace(";", "；")
                callAddr = zipCodeManager.CompactAddrXian(callAddr)

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver3333:" & ex.StackTrace)
            End Try

            ' Second block: announce plate and address to the group in the same layout as the
            ' non-voice handler, then call BatchSendQueueOnAck. A failure here skips only those
            ' steps.
            Try
                Dim callAddrByte As Byte() = ModuleString.ConvertStringToArray(vno)
                Array.Resize(smsCmd, 4 + callAddrByte.Length)
                index = 0
                smsCmd(index) = cvc.CallSrc
                index += 1

                tmp = ModulePacket.ConvertShortToArray(cvc.CallIndex)
                Array.Copy(tmp, 0, smsCmd, index, tmp.Length)
                index += tmp.Length

                smsCmd(index) = callAddrByte.Length
                index += 1
                Array.Copy(callAddrByte, 0, smsCmd, index, callAddrByte.Length)
                index += callAddrByte.Length

                ' An empty plate is still sent, as a length byte of 0, and is only logged.
                If callAddrByte.Length = 0 Then
                    ClassMyLog.WriteEntry(String.Format("车牌号长度为0，222，ackvno:{0},userid:{1},callindex:{2},vehicleno:{3}", cvc.AckVno, userId, cvc.CallIndex, vno))
                End If

                callAddrByte = ModuleString.ConvertStringToArray(callAddr)
                Array.Resize(smsCmd, smsCmd.Length + 1 + callAddrByte.Length)
                smsCmd(index) = callAddrByte.Length
                index += 1
                Array.Copy(callAddrByte, 0, smsCmd, index, callAddrByte.Length)

                userId2.SendVoiceMsgToAll(cvc.AckTid, itcp2, isSingleTest, isWriteFileLog, smsCmd, EnumVoiceCmd.司机抢单成功地址, EnumVoiceCmdResult.成功)

                userId2.BatchSendQueueOnAck()

            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver1111:" & ex.StackTrace)
            End Try

            ' Third block: raise RecDriverAck and compose the SMS, however the first two blocks
            ' ended.
            Try

                RaiseEvent RecDriverAck(oridata2, tid2, vno, driverPhone2, cvc.CallIndex, userId, cvc.callPhoneNum, callAddr, callSrc,
                                        Convert.ToDouble(lng), Convert.ToDouble(lat))

                Dim companyName As String = ""
                Dim servicePhone As String = ""

                ' As in the non-voice handler, missing company info still raises SendTaxiCallSms,
                ' with the text marked --企业信息不全.
                Dim companyInfo As ClassTaxiCompanyInfo = Me.taxiCompanyInfoManager.GetCompanyInfoByCompanyID(userId, databaseStr)
                If companyInfo IsNot Nothing Then


                    companyName = companyInfo.companyName
                    servicePhone = companyInfo.servicePhone

                    If companyInfo.isSendSms Then

                        Dim sendSms As String = String.Format(_callSmsModel,
                                                              Chr(13) & Chr(10), driverPhone2, callAddr, vno, companyName, servicePhone, cav.driverName)

                        '发送短信
                        sendSms = sendSms.Replace("#", "")
                        ModulePublicFunction.SendSmsToPhone(sendSms, cvc.callPhoneNum, cvc.AckVno, cvc.CallIndex, userId, "",
                                                            databaseStr, smsProvider, smsCustomerID, smsUserName,
                                                            smsPwd, taxiComanyCode, servicePhone)

                        RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                                   cvc.CallIndex,
                                                   userId, sendSms, callSrc, lng, lat)
                        If isWriteFileLog Then
                            ClassMyLog.WriteEntry(String.Format("sendSms1:{0}, lng:{1}, lat:{2}", sendSms, lng, lat))
                        End If
                    Else
                        Dim sendSms As String = String.Format(_callSmsModel & "--短信禁发", Chr(13) & Chr(10), driverPhone2, callAddr, vno, companyName, servicePhone, cav.driverName)
                        sendSms = sendSms.Replace("#", "")
                        RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                                   cvc.CallIndex,
                                                   userId, sendSms, callSrc, lng, lat)
                        If isWriteFileLog Then
                            ClassMyLog.WriteEntry(String.Format("sendSms2:{0}, lng:{1}, lat:{2}", sendSms, lng, lat))
                        End If
                    End If
                Else
                    Dim sendSms As String = String.Format(_callSmsModel & "--企业信息不全", Chr(13) & Chr(10), driverPhone2,
                                                          callAddr, vno, companyName, servicePhone, cav.driverName)
                    sendSms = sendSms.Replace("#", "")
                    RaiseEvent SendTaxiCallSms(oridata2, cvc.callPhoneNum, tid2, vno, driverPhone2, callAddr, companyName, EnumVoiceCmdResult.成功,
                                               cvc.CallIndex,
                                               userId, sendSms, callSrc, lng, lat)
                    If isWriteFileLog Then
                        ClassMyLog.WriteEntry(String.Format("sendSms3:{0}, lng:{1}, lat:{2}", sendSms, lng, lat))
                    End If
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver2222:" & ex.StackTrace)
            End Try
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SendQiangDanSucessAckToDriver000:" & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards a group's TaxiCallVoiceRcvEnd with the same arguments.
    ''' </summary>
    Public Sub TaxiCallVoiceRcvEndSubEvent(ByVal o As Object, ByVal phoneNum As String,
                                                         ByVal callSrc As EnumAccessDeviceType, _
                                                         ByVal callChannel As Byte, _
                                                         ByVal result As EnumVoiceCmdResult, ByVal callId As UInt16, ByVal companyID As String, _
                                                         ByVal callData As Byte(), ByVal dbSn As Integer)
        RaiseEvent TaxiCallVoiceRcvEnd(o, phoneNum, callSrc, callChannel, result, callId, companyID, callData, dbSn)
    End Sub
    ''' <summary>
    ''' 获取标准的叫车命令
    ''' </summary>
    Public Function GetAckCmd(ByVal cmd As EnumVoiceCmd, ByVal result As EnumVoiceCmdResult, ByVal data As Byte()) As Byte()
        ' Builds a compact reply frame: 0x7E, command, result, data length as high byte then low
        ' byte, data, 0x7F, so 6 + n bytes. Example: 3 data bytes give 9 bytes with length bytes
        ' 00 03. Unlike incoming frames, it carries no tid, userID or channel. Returns Nothing on
        ' any exception.
        Try
            Dim back As Byte() = New Byte(6 + data.Length - 1) {}
            Dim index As Integer = 0
            back(index) = &H7E
            index += 1
            back(index) = cmd
            index += 1
            back(index) = result
            index += 1
            Dim dataLen As UInt16 = data.Length
            back(index) = (dataLen >> 8) And &HFF
            index += 1
            back(index) = dataLen And &HFF
            index += 1

            Array.Copy(data, 0, back, index, data.Length)
            index += data.Length

            'EndFlag
            back(index) = &H7F

            Return back
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_GetAckCmd")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Login or re-login of a terminal. An existing group updates its own channel table. A new
    ''' group is built from this first terminal, and its call-ack event is wired. It is then added
    ''' to voiceHash, and only after that does InitCallIDByUserID run, because that method finds the
    ''' group through voiceHash. The speak-over event is wired last.
    ''' </summary>
    Public Function ChannelUpdate(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String, ByVal itcp As NetLibrary.TITCP, ByVal isWriteLog As Boolean) As EnumVoiceCmdResult
        Try
            If Me.voiceHash IsNot Nothing Then
                Dim ctui As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                If ctui IsNot Nothing Then
                    Return ctui.ChannelUpdate(tid, channelId, itcp, isWriteLog)
                Else
                    ' The group constructor receives this terminal's tid, channel and socket as
                    ' its first member.
                    ctui = New ClassTaxiVoiceUserID(userID, tid, channelId, itcp, isWriteLog)
                    RemoveHandler ctui.userCallAckEvent, AddressOf userCallAck
                    AddHandler ctui.userCallAckEvent, AddressOf userCallAck

                    Me.voiceHash.Add(userID, ctui, 0)
                    InitCallIDByUserID(userID)

                    RemoveHandler ctui.speakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler ctui.speakOverEvent, AddressOf SubSpeakOverEvent

                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function


    ''' <summary>
    ''' Same as the overload above, but passes the heartbeat's position, GPS, ACC and load states to
    ''' the group. A new group also receives databaseStr.
    ''' </summary>
    Public Function ChannelUpdate(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String, ByVal itcp As NetLibrary.TITCP, ByVal isWriteLog As Boolean, ByVal lng As Double, ByVal lat As Double, ByVal isValide As EnumIsValideGps, ByVal accState As EnumIsPowerOn, ByVal loadOnState As EnumLoadOnState) As EnumVoiceCmdResult
        Try
            If Me.voiceHash IsNot Nothing Then
                Dim ctui As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                If ctui IsNot Nothing Then
                    Return ctui.ChannelUpdate(tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState)
                Else
                    ' Only groups created from a heartbeat receive the connection string at
                    ' construction.
                    ctui = New ClassTaxiVoiceUserID(userID, tid, channelId, itcp, isWriteLog, lng, lat, isValide, accState, loadOnState, Me.databaseStr)
                    RemoveHandler ctui.userCallAckEvent, AddressOf userCallAck
                    AddHandler ctui.userCallAckEvent, AddressOf userCallAck

                    Me.voiceHash.Add(userID, ctui, 0)
                    InitCallIDByUserID(userID)

                    RemoveHandler ctui.speakOverEvent, AddressOf SubSpeakOverEvent
                    AddHandler ctui.speakOverEvent, AddressOf SubSpeakOverEvent

                    Return EnumVoiceCmdResult.成功
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelUpdate")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Forwards a group's call-ack result to subscribers of this class.
    ''' </summary>
    Public Sub userCallAck(ByVal o As Object, ByVal callDate As DateTime, ByVal callIndex As UInt16, ByVal callPhoneNum As String, ByVal callSrc As EnumAccessDeviceType,
                                                      ByVal userID As String, ByVal acked As EnumTaxiCallAckResult, ByVal callData As Byte())
        RaiseEvent userCallAckEvent(o, callDate, callIndex, callPhoneNum, callSrc, userID, acked, callData)
    End Sub

    Public Event userCallAckEvent As userCallAckEventEventHandler


    ''' <summary>
    ''' Forwards a group's end-of-speech record, with start and end times and the audio, to
    ''' subscribers.
    ''' </summary>
    Public Sub SubSpeakOverEvent(ByVal o As Object, ByVal tid As String, ByVal channelId As Byte, ByVal startTime As Date, ByVal endTime As Date, ByVal data As Byte(), ByVal userID As String)
        RaiseEvent SpeakOverEvent(o, tid, channelId, startTime, endTime, data, userID)
    End Sub

    Public Event SpeakOverEvent As SpeakOverEventEventHandler

    ''' <summary>
    ''' Removes a terminal from a channel of its group. The group itself stays in voiceHash. An
    ''' unknown userID gives 失败_用户不存在.
    ''' </summary>
    Public Function ChannelDelete(ByVal userID As String, ByVal channelId As Byte, ByVal tid As String) As EnumVoiceCmdResult
        Try
            If Me.voiceHash IsNot Nothing Then
                Dim ctui As ClassTaxiVoiceUserID = Me.voiceHash.GetValue(userID)
                If ctui IsNot Nothing Then
                    Return ctui.ChannelDelete(tid, channelId)
                Else
                    Return EnumVoiceCmdResult.失败_用户不存在
                End If
            Else
                Return EnumVoiceCmdResult.失败_内存表未初始化
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassVoiceManager_ChannelDelete")
        End Try
        Return EnumVoiceCmdResult.失败_服务端出错
    End Function

    ''' <summary>
    ''' Logs an SMS send result, naming the passenger phone when sendObj holds a call channel. A
    ''' Nothing result is ignored.
    ''' </summary>
    Private Sub smsManager_sendOver(ByVal sender As Object, ByVal sendResult As SoltetixSms.ClassSoltetixReturnsms, ByVal sendObj As Object)
        Try
            Dim cvc As ClassTaxiCallVoiceChannel = sendObj
            If sendResult IsNot Nothing Then
                With sendResult
                    If cvc IsNot Nothing Then
                        ClassMyLog.WriteEntry(String.Format("{0}短信发送结果{1}", cvc.callPhoneNum, .ToString, cvc.ToString))
                    Else
                        ClassMyLog.WriteEntry(String.Format("cvc is nothing,{0}", .ToString))
                    End If
                End With
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "smsManager_sendOver")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the log flag and SMS template and creates the voice send cache with the same log
    ''' flag. Loading from the database is done by INitZipCode, and restoring snapshots by
    ''' ReadVoiceHash.
    ''' </summary>
    Public Sub New(ByVal isWriteLog As Boolean, ByVal callSmsModel As String)
        _isWriteFileLog = isWriteLog
        _callSmsModel = callSmsModel
        voiceSendCache = New ClassTaxiVoiceSendCache(isWriteLog)
    End Sub
End Class
End Namespace
