' Turns raw terminal byte streams into parsed messages and builds outgoing frames. Received bytes
' go from BatchRecData to gbPacketManager, which raises RecEntireData once per complete frame. The
' handler checks the XOR checksum, parses the header, rebuilds split long messages in
' LongMsgManager (keyed by SIM number and message ID), and raises RecEntirePacket or
' RecLongMsgEntirePacket. This class handles its own events and passes complete messages to
' BatchTerminalMsg, which picks a parser by message ID, replies to the terminal where the protocol
' asks for it, and raises a typed event. On the sending side, BatchSendMsg cuts bodies into blocks
' of blockSize bytes, and the Generate functions build a single escaped frame from a header and a
' body.
Imports CommonDll
Imports CommonDll.ClassMyLog
Imports NetLibrary
Imports NetLibrary.ModuleBCD
Imports NetLibrary.ModuleDate
Imports System.Runtime
Imports System.Security.Cryptography

Namespace GBPlatform
    Partial Public Class ClassGBTerminalMsgManager
        '' 长消息处理模块
        Private LongMsgManager As ClassLongMsgManager = New ClassLongMsgManager
        ''' <summary>
        ''' Holds cached outgoing commands under the name "cmdmem"; the property below can swap in
        ''' another instance, and the count and details functions read whichever instance is
        ''' current.
        ''' </summary>
        Private sendCacheManagerValue As ClassGBsendCacheManager = New ClassGBsendCacheManager("cmdmem")
        Public Function GetLongMsgInfo() As String
            Return LongMsgManager.GetLongMsgHashMsg()
        End Function
        Public Property sendCacheManager As ClassGBsendCacheManager
            Get
                Return sendCacheManagerValue
            End Get
            Set(ByVal value As ClassGBsendCacheManager)
                sendCacheManagerValue = value
            End Set
        End Property
        Public Function getSendCacheCount() As String
            Return Me.sendCacheManager.GetCount
        End Function
        Public Function GetSendCacheDetails() As String
            Return Me.sendCacheManager.GetCmdsList
        End Function
        Private questionDownloadList As List(Of ClassGBQuestionDownload) = New List(Of ClassGBQuestionDownload)

        '' hash表,保存着车辆设备和设备控制模块之间的关系
        '' key:unitid
        '' value:classdevicecontrol
        Private vehicleControlManager As ClassVehicleControlManager = New ClassVehicleControlManager

        ''' <summary>
        ''' The frame flag byte and its escape replacement; the Generate functions pass both to
        ''' GetEscapeBasicPacket when they frame a packet.
        ''' </summary>
        Private headFlag As Byte = EnumNormalHeadFlag.TerminalHeadFlag
        Private replaceFlag As Byte = EnumNormalHeadFlag.TerminalReplaceFlag
        ''' <summary>
        ''' Passed on to the register parser and switched at run time through SetLog.
        ''' </summary>
        Private isWriteLog As Boolean = False

        Private _gbProtocolType As EnumGbProtocolType
        ''' <summary>
        ''' The multimedia manager is created here, not at its declaration, because it needs the
        ''' protocol type; its events bind on assignment because the field is declared WithEvents.
        ''' </summary>
        Public Sub New(ByVal isLog As Boolean, ByVal gbProtocolType As EnumGbProtocolType)
            isWriteLog = isLog
            _gbProtocolType = gbProtocolType
            multiMediaManager = New ClassMultiMediaManager(_gbProtocolType)
        End Sub
        Public Sub SetLog(ByVal isLog As Boolean)
            isWriteLog = isLog
        End Sub
        '' 接收到终端数据的时候,触发的事件
        '' oriData 原始数据
        '' clsGBMsg 完整数据包
        Public Event RecEntirePacket As RecEntirePacketEventHandler

        '' 接收到合并后的长消息数据
        Public Event RecLongMsgEntirePacket As RecLongMsgEntirePacketEventHandler

        '' 接收到crc校验有误的时候数据
        Public Event RecErrorCRCPacket As RecErrorCRCPacketEventHandler

        ''' <summary>
        ''' Declared WithEvents so that gbPacketManager_RecEntireData below receives each complete
        ''' frame that this manager extracts from the stream.
        ''' </summary>
        Private WithEvents gbPacketManager As ClassGBTerminalPacketManager = New ClassGBTerminalPacketManager '' 管理终端的数据

        ''' <summary>
        ''' Passed to the parameter-query parser and to BatchPosition, and pruned by reply serial
        ''' when an audio/video resource list arrives.
        ''' </summary>
        Private crcList As ClassCrcSendByte = New ClassCrcSendByte(10000)

        Public Function GetCrcListCount() As Integer
            Return crcList.GetCrcListCount()
        End Function

        '' 管理多媒体数据
        Private WithEvents multiMediaManager As ClassMultiMediaManager

        ''' <summary>
        ''' Shared by all frames: every BatchRecData call overwrites it, and BatchTerminalMsg reads
        ''' the latest value for batch positions and multimedia uploads.
        ''' </summary>
        Private _is24bitLoadOn As Boolean

        ''' <summary>
        ''' Bodies longer than this are sent as numbered sub-packets; a body of exactly 1000 bytes
        ''' still goes as one unsplit packet.
        ''' </summary>
        Private blockSize As UInt16 = 1000 '' 长消息分包大小

        '' 将数据包,分割成一个个表示相等的数组
        '' bytes : 原始数据
        '' itcp : 数据来源信息(tcp/udp/ip/port)
        ''
        Public Sub BatchRecData(ByVal recBytes As Byte(), ByVal itcp As TITCP, ByVal other As Object, ByVal trackManager As ClassTrackTidManager, ByVal is24bitLoadOn As Boolean)
            ' The flag is stored before the bytes are handed on, so any frame completed inside
            ' this call sees the new value.
            _is24bitLoadOn = is24bitLoadOn
            ' Complete frames come back synchronously or later through the RecEntireData handler;
            ' partial data stays buffered in the packet manager.
            Me.gbPacketManager.BatchRecDataPara(recBytes, itcp, other, trackManager)
        End Sub


        '' 接收到完整的数据包
        '' oriData : 原始数据
        '' recBytes: 解过转义的数据
        Private Sub gbPacketManager_RecEntireData(ByVal sender As Object, ByVal recBytes() As Byte, ByVal itcp As TITCP, ByVal trackManager As ClassTrackTidManager, ByVal oriData() As Byte) Handles gbPacketManager.RecEntireData
            ' Any parse failure, such as a frame shorter than its header, is caught here and
            ' logged with a hex dump of the frame, so one bad packet does not stop later ones.
            Try
                If Not recBytes Is Nothing AndAlso recBytes.Length <> 0 Then
                    Dim crc As Byte = recBytes(0)
                    ' XORs every byte except the last, which is the checksum itself; the first
                    ' byte seeds the result, so the loop starts at index 1.
                    For i As Integer = 1 To recBytes.Length - 1 - 1 Step 1
                        crc = crc Xor recBytes(i)
                    Next

                    '' CRC检验正确消息格式:
                    '' #   数据类型定义             数据长度         描述
                    '' 1    消息ID                       WORD            
                    '' 2    消息体属性                  WORD            
                    '' 3    终端手机号                   BCD[6]          根据安装后所封装的中文城市规划 
                    '' 4    消息流水号                  WORD            按发送顺序从 0 开始循环累加          
                    '' 5    消息包封装项                 不定              此项仅在分包时存在，无分包时该部分没有            
                    '' 6    消息体                     不定长度             
                    '' 7    校验码           BYTE          从消息头开始，    到校验码的前一个字节，按字节 异或
                    '' 8    终止符 = 0x7e

                    If crc = recBytes(recBytes.Length - 1) Then
                        ' Read cursor into recBytes; each header field advances it by its width,
                        ' so the body offset depends on the version bit and on the split flag.
                        Dim indexCurr As Integer = 0

                        '' 1. 消息id
                        Dim msgId As UInt16 = ModulePacket.GetWordFromByte(recBytes, indexCurr)
                        indexCurr += 2

                        '' 2. 消息体属性
                        Dim msgProperty As UInt16 = ModulePacket.GetWordFromByte(recBytes, indexCurr)
                        indexCurr += 2

                        ' Bit 14 of the body properties word chooses the header layout: 0 means a
                        ' 6-byte BCD terminal number, 1 means a 10-byte one.
                        Dim ver As Integer = (msgProperty >> 14) And 1

                        '' 3. 标识一个车载终端(手机号)
                        Dim simCard As String = ""
                        ' Each BCD byte holds two digits, so 6 bytes give a 12-digit number and 10
                        ' bytes give 20 digits; the header up to the serial number is 12 or 16
                        ' bytes long.
                        If ver = 0 Then
                            Dim simCard6 As Byte() = New Byte(6 - 1) {}
                            Array.Copy(recBytes, indexCurr, simCard6, 0, simCard6.Length)
                            simCard = ModuleBCD.GetBCDStr(simCard6, 12)
                            indexCurr += 6
                        Else
                            Dim simCard10 As Byte() = New Byte(10 - 1) {}
                            Array.Copy(recBytes, indexCurr, simCard10, 0, simCard10.Length)
                            simCard = ModuleBCD.GetBCDStr(simCard10, 20)
                            indexCurr += 10
                        End If


                        '' 4. 消息流水号
                        Dim serialNo As UInt32 = ModulePacket.GetWordFromByte(recBytes, indexCurr)
                        indexCurr += 2

                        ' Bit 13 marks a split packet, bits 10 to 12 (mask 7) hold the encryption
                        ' type, and bits 0 to 9 (mask 1023) hold the declared body length. For
                        ' example, 0x4025 gives ver 1, no split, encryption 0 and length 37.
                        Dim isPacketSplit As EnumGBIsPacketSplit = (msgProperty >> 13) And 1

                        Dim isEncrypt As EnumGBIsEncrypt = (msgProperty >> 10) And 7

                        '' 消息内容长度
                        Dim msgLen As UInt16 = (msgProperty And 1023)

                        ' The body length comes from the actual frame size further down; MsgLen
                        ' only records the declared value and is not checked against it.
                        Dim gbMsg As New ClassGBMsgContent()
                        gbMsg.TITCP = itcp
                        gbMsg.Tag = sender
                        gbMsg.EnCrypt = isEncrypt
                        gbMsg.IsSplit = isPacketSplit
                        gbMsg.MsgID = msgId
                        gbMsg.MsgLen = msgLen
                        gbMsg.SerialNo = serialNo
                        gbMsg.SimCard = simCard
                        gbMsg.ver = ver

                        ' Split packets add two words after the serial number, the total package
                        ' count and then this package's sequence number, so the body starts 4
                        ' bytes later.
                        If isPacketSplit = EnumGBIsPacketSplit.长消息需分包 Then
                            '' 5. 消息包封装项
                            Dim subTotalPackages As UInt16 = ModulePacket.GetWordFromByte(recBytes, indexCurr)
                            indexCurr += 2

                            Dim subPackageSerial As UInt16 = ModulePacket.GetWordFromByte(recBytes, indexCurr)
                            indexCurr += 2

                            gbMsg.SubPacketSerialNo = subPackageSerial
                            gbMsg.SubPacketTotal = subTotalPackages

                            ' Split packets need at least two bytes past the header before a body
                            ' is cut out; otherwise the fragment is raised without a body, and the
                            ' internal handler ignores it because IsSplit is set.
                            If recBytes.Length > indexCurr + 2 Then
                                '' 6. 消息体忽略长度
                                Dim msgBody As Byte() = New Byte(recBytes.Length - indexCurr - 1 - 1 + 1 - 1) {}
                                Array.Copy(recBytes, indexCurr, msgBody, 0, msgBody.Length)

                                gbMsg.Msgbody = msgBody

                                ' Every fragment is stored, including the one that completes the
                                ' set, so IsOver can test completeness against the declared total.
                                LongMsgManager.Add(gbMsg.SimCard, gbMsg.MsgID,
                                                                      gbMsg.SubPacketSerialNo, gbMsg.Msgbody,
                                                                      gbMsg.SubPacketTotal, gbMsg.EnCrypt)

                                ' Completeness is tracked per SIM number and message ID, so
                                ' fragments of different messages from one terminal, or of the
                                ' same message from different terminals, do not mix.
                                Dim isLstPacket As Boolean = LongMsgManager.IsOver(gbMsg.SimCard, gbMsg.MsgID)
                                If isLstPacket Then '' 最后一个长消息分包
                                    Dim longMsgObj As ClassLongMsgBasic = LongMsgManager.IsContains(gbMsg.SimCard,
                                                                                          gbMsg.MsgID)

                                    ' The body assembled from all stored fragments replaces this
                                    ' fragment's own body. The entry is removed afterwards, so the
                                    ' next long message with the same SIM and ID starts empty.
                                    gbMsg.Msgbody = longMsgObj.GetMsgBody()
                                    gbMsg.isLongMsgOver = True
                                    LongMsgManager.Remove(gbMsg.SimCard, gbMsg.MsgID)

                                    RaiseEvent RecLongMsgEntirePacket(oriData, gbMsg, True)
                                Else
                                    ' Intermediate fragments still reach outside subscribers of
                                    ' RecEntirePacket, but the internal handler drops them because
                                    ' IsSplit is set.
                                    RaiseEvent RecEntirePacket(oriData, gbMsg)
                                End If
                            Else
                                RaiseEvent RecEntirePacket(oriData, gbMsg)
                            End If

                        Else '' 不需分包数据
                            ' Unlike the split branch, this check also accepts a frame exactly two
                            ' bytes past the header, which gives a one-byte body. Shorter frames
                            ' leave Msgbody unset, and BatchTerminalMsg treats that as an empty
                            ' body.
                            If recBytes.Length >= indexCurr + 2 Then
                                '' 6. 消息体忽略长度
                                Dim msgBody As Byte() = New Byte(recBytes.Length - indexCurr - 1 - 1 + 1 - 1) {}
                                Array.Copy(recBytes, indexCurr, msgBody, 0, msgBody.Length)

                                gbMsg.Msgbody = msgBody
                            End If
                            RaiseEvent RecEntirePacket(oriData, gbMsg)
                        End If
                    Else
                        ' A checksum mismatch skips all parsing; subscribers get the unescaped
                        ' bytes, the source and the original raw bytes.
                        RaiseEvent RecErrorCRCPacket(Me, recBytes, itcp, oriData)
                    End If
                End If
            Catch ex As Exception
                If recBytes Is Nothing Then
                    WriteException(ex, TraceEventType.Critical, "gbPacketManager_RecEntireData recBytes is nothing " & ex.StackTrace)
                Else
                    WriteException(ex, TraceEventType.Critical, "gbPacketManager_RecEntireData" & BitConverter.ToString(recBytes) & " " & ex.StackTrace)
                End If

            End Try
        End Sub

        '' 收到完整的数据包:按消息ID分发
        '' 长消息的中间分包由LongMsgManager合并,合并后的长消息由RecLongMsgEntirePacket分发
        Private Sub ClassGBTerminalMsgManager_RecEntirePacket(ByVal sender As Object, ByVal mc As ClassGBMsgContent) Handles Me.RecEntirePacket
            ' Fragments are only dispatched after reassembly through RecLongMsgEntirePacket, so a
            ' split message is handled once and not once per fragment.
            If mc.IsSplit = EnumGBIsPacketSplit.长消息需分包 Then Exit Sub
            BatchTerminalMsg(sender, mc)
        End Sub

        '' 收到合并后的长消息,作为一个完整的消息分发
        Private Sub ClassGBTerminalMsgManager_RecLongMsgEntirePacket(ByVal sender As Object, ByVal mc As ClassGBMsgContent, ByVal isFull As Boolean) Handles Me.RecLongMsgEntirePacket
            ' The merged message is marked unsplit, so BatchTerminalMsg and the events it raises
            ' see it as a single normal message.
            mc.IsSplit = EnumGBIsPacketSplit.短消息不需分包
            BatchTerminalMsg(sender, mc)
        End Sub

        '' 终端上行消息的处理:解析消息体,应答终端,触发对应的事件
        '' sender : 原始数据
        Private Sub BatchTerminalMsg(ByVal sender As Object, ByVal mc As ClassGBMsgContent)
            Try
                Dim body As Byte() = mc.Msgbody
                ' A message with no body gets an empty array. Cases that read fixed offsets then
                ' throw into the catch below instead of failing on Nothing.
                If body Is Nothing Then body = New Byte() {}
                Select Case mc.MsgID
                    Case EnumGBMsgDefine.终端通用应答
                        Dim na As New ClassGBNormalAck
                        If na.FromBytes(mc) Then
                            ' The general acknowledgement is passed to BatchCacheCommand before
                            ' subscribers are told, so command-cache handling happens first.
                            BatchCacheCommand(mc, na)
                            RaiseEvent recTerminalNormalAck(sender, mc, na)
                        End If
                    Case EnumGBMsgDefine.终端心跳
                        ' A heartbeat gets a general success reply that echoes the heartbeat's
                        ' serial number and message ID, and only then is the event raised.
                        SendNormalACKToTerminal(mc, mc.SerialNo, mc.MsgID, EnumACKResult.成功_确认)
                        RaiseEvent recTerminalHeart(sender, mc)
                    Case EnumGBMsgDefine.终端补传分包请求
                        '' 原始消息流水号(2),重传包总数(2),重传包ID列表(每个2)
                        Dim reqPacketIDList As New List(Of Short)
                        ' The count word at offset 2 sets the number of IDs, which start at offset
                        ' 4 at two bytes each. For example, a count of 3 reads IDs at offsets 4, 6
                        ' and 8.
                        For k As Integer = 0 To ModulePacket.GetWordFromByte(body, 2) - 1
                            reqPacketIDList.Add(ModulePacket.GetShortFromByteArray(body, 4 + k * 2))
                        Next
                        RaiseEvent recTerminalRetransReq(sender, ModulePacket.GetShortFromByteArray(body, 0), reqPacketIDList)
                    Case EnumGBMsgDefine.终端注册
                        Dim cr As New ClassGBTerminalRegister
                        If cr.FromBytes(mc, isWriteLog, sender) Then
                            RaiseEvent recTerminalRegMsg(sender, cr, mc)
                        End If
                    Case EnumGBMsgDefine.终端鉴权
                        ' The whole body is decoded as the authentication string; it is not
                        ' checked here, only passed on to subscribers.
                        RaiseEvent recTerminalJianQuan(sender, ModuleString.GetStringFromByteArray(body), mc)
                    Case EnumGBMsgDefine.查询终端参数应答
                        ' Each parsed parameter is formatted and ended with ";", so the event
                        ' receives one string such as "a;b;" and not a list.
                        Dim paraList As List(Of ClassGBTerminalParameter) = New ClassGBTerminalParameterManager().QueryTerminalParameterACK(mc, crcList, sender)
                        Dim result As New System.Text.StringBuilder
                        For Each para As ClassGBTerminalParameter In paraList
                            result.Append(para.GetIDStr(para.ParameterID, para.ParameterValue, sender) & ";")
                        Next
                        RaiseEvent recTerminalQueryParaAck(sender, mc, result.ToString)
                    Case EnumGBMsgDefine.远程升级结果通知
                        '' 升级类型(1),升级结果(1)
                        RaiseEvent recTerminalUpdateResult(sender, CType(body(0), EnumUpdateModule), CType(body(1), EnumACKResult))
                    Case EnumGBMsgDefine.CCID上报
                        ' The whole body is read as BCD, with two digits per byte.
                        RaiseEvent recCCID(sender, mc, ModuleBCD.GetBCDStr(body, body.Length * 2))
                    Case EnumGBMsgDefine.位置信息汇报
                        ' Position reports are handed off with an acknowledgement requested; the
                        ' reply and the event are raised inside BatchPosition handling, not in
                        ' this method.
                        BatchPositionNoAck(mc, sender, False, sender, EnumGBIsNeedAck.需要确认)
                    Case EnumGBMsgDefine.位置信息查询应答
                        BatchPositionQueryAck(mc, sender, False, sender)
                    Case EnumGBMsgDefine.定位数据批量上传
                        '' 数据项个数(2),位置数据类型(1),每项为位置汇报数据体长度(2)+位置汇报数据体;整批只应答一次
                        Dim itemCount As Integer = ModulePacket.GetWordFromByte(body, 0)
                        ' Items start at offset 3, after the 2-byte count and the 1-byte type.
                        ' Example: items of 28 and 30 bytes put the first length at 3 and its data
                        ' at 5 to 32, and the second length at 33 and its data at 35 to 64.
                        Dim i As Integer = 3
                        For k As Integer = 1 To itemCount
                            Dim itemLen As Integer = ModulePacket.GetWordFromByte(body, i)
                            i += 2
                            Dim item(itemLen - 1) As Byte
                            Array.Copy(body, i, item, 0, itemLen)
                            i += itemLen
                            ' Only the last item asks for an acknowledgement, so the terminal gets
                            ' one reply for the whole batch.
                            BatchPosition(item, mc, crcList, If(k = itemCount, EnumGBIsNeedAck.需要确认, EnumGBIsNeedAck.不用确认), sender, True, mc.MsgID, sender, _is24bitLoadOn)
                        Next
                    Case EnumGBMsgDefine.文本信息上传
                        Dim txt As New ClassGBTextMsg
                        If txt.FromBytes(body) Then
                            RaiseEvent recTxtMsgUpload(sender, mc, CType(body(0), EnumGBTextMsgFlag), txt.TxtMsg)
                        End If
                    Case EnumGBMsgDefine.电子运单上报
                        '' 电子运单长度(4),电子运单内容
                        Dim eWayBillData(CInt(ModulePacket.GetDWordFromByte(body, 0)) - 1) As Byte
                        Array.Copy(body, 4, eWayBillData, 0, eWayBillData.Length)
                        RaiseEvent recEWayBillData(sender, mc, eWayBillData)
                    Case EnumGBMsgDefine.驾驶员身份信息采集上报, EnumGBMsgDefine.驾驶员身份信息采集上报九通
                        '' 状态(1),时间(BCD6),插卡时:IC卡读取结果(1),读卡成功时:姓名长度(1),姓名,从业资格证编码(20),发证机构名称长度(1),发证机构名称,证件有效期(BCD4)
                        Dim driverWorkState As EnumDriverWorkState = CType(body(0), EnumDriverWorkState)
                        ' Card fields start at offset 7, after the state byte and the 6-byte BCD
                        ' time. For any state other than sign-in, the event carries the default
                        ' read status and a driver with only TerminalID set.
                        Dim icCardReadStatus As EnumDriverCardReadStatus = EnumDriverCardReadStatus.IC卡读卡成功
                        Dim driverInfo As New ClassDriver
                        driverInfo.TerminalID = mc.SimCard
                        Dim i As Integer = 7
                        If driverWorkState = EnumDriverWorkState.登签 Then
                            icCardReadStatus = CType(body(i), EnumDriverCardReadStatus)
                            i += 1
                            If icCardReadStatus = EnumDriverCardReadStatus.IC卡读卡成功 Then
                                Dim nameLen As Byte = body(i)
                                i += 1
                                ' The name length and the issuing-organisation length are each
                                ' read from a single byte just before their strings, so the cursor
                                ' moves by a different amount for each card; the qualification
                                ' code is always 20 bytes.
                                driverInfo.DriverName = ModuleString.GetStringFromByteArray(body, nameLen, i)
                                i += nameLen
                                driverInfo.DriverZhengShu = ModuleString.GetStringFromByteArray(body, 20, i)
                                i += 20
                                Dim orgLen As Byte = body(i)
                                i += 1
                                driverInfo.zhengShuOrg = ModuleString.GetStringFromByteArray(body, orgLen, i)
                                i += orgLen
                                driverInfo.endDate = Date.ParseExact(ModuleBCD.GetBCDStr(body, 4, i), "yyyyMMdd", Nothing)
                            End If
                        End If
                        RaiseEvent recDriverInfo(sender, driverWorkState, icCardReadStatus, driverInfo, mc)
                    Case EnumGBMsgDefine.多媒体事件信息上传, EnumGBMsgDefine.多媒体数据上传
                        ' Both multimedia message IDs go to the multimedia manager together with
                        ' the current 24-bit flag; that manager raises its own events.
                        multiMediaManager.BatchMultimediaDataUpload(body, mc, _is24bitLoadOn, sender)
                    Case EnumGBMsgDefine.数据上行透传
                        Dim dataTransMit As New ClassDataTransMit
                        If dataTransMit.FromBytes(body) Then
                            RaiseEvent recDataTransmitUpload(sender, mc, dataTransMit.Type, dataTransMit.MsgBody)
                        End If
                    Case EnumGBMsgDefine.数据压缩上报
                        Dim dataGZip As New ClassDataGZIP
                        If dataGZip.FromBytes(body) Then
                            Dim hasError As Boolean
                            ' Subscribers receive both the compressed bytes and the decompressed
                            ' result.
                            RaiseEvent recZipDataUpload(sender, mc, dataGZip.GzipMsgBody, CommonDll.ModuleZip.UnZipGBKGZip(dataGZip.GzipMsgBody, hasError))
                        End If
                    Case EnumGBMsgDefine.对讲协议上传
                        '' 操作代码(1),应答内容
                        RaiseEvent recVoiceUpload(sender, mc, CType(body(0), EnumVoiceSubCmd), BitConverter.ToString(body, 1))
                    Case EnumGBMsgDefine.校时请求
                        ' A time-sync request only gets a reply carrying the time; no event is
                        ' raised.
                        SendCorrectDateToTerminal(mc, mc.SerialNo, mc.MsgID, EnumACKResult.成功_确认)
                    Case EnumGBMsgDefine.终端上传音视频属性
                        Dim avProperty As New StruGBAVProperty
                        Dim isSuccess As Boolean = avProperty.FromBytes(body)
                        ' The event is raised even when parsing fails, and isSuccess tells
                        ' subscribers whether avProperty can be used.
                        RaiseEvent recAVProperty(sender, mc, avProperty, isSuccess)
                    Case EnumGBMsgDefine.终端上传乘客流量
                        '' 起始时间(BCD6),结束时间(BCD6),上车人数(2),下车人数(2)
                        RaiseEvent recPassengerCount(sender, mc, ModuleDate.GetDateFromBCDStrYYMMDDHHmmss(body, 0), ModuleDate.GetDateFromBCDStrYYMMDDHHmmss(body, 6), ModulePacket.GetShortFromByteArray(body, 12), ModulePacket.GetShortFromByteArray(body, 14))
                    Case EnumGBMsgDefine.终端上传音视频资源列表
                        '' 流水号(2),音视频资源总数(4),每个资源28字节
                        crcList.Remove(ModulePacket.GetWordFromByte(body, 0))
                        Dim resourceList As New List(Of ClassGBVideoResourcesListFormatRet)
                        For k As Integer = 0 To CInt(ModulePacket.GetDWordFromByte(body, 2)) - 1
                            Dim resource As New ClassGBVideoResourcesListFormatRet
                            ' Each resource record is 28 bytes, starting after the 2-byte serial
                            ' and the 4-byte count, so record k starts at 6 + 28k. For example, k
                            ' = 2 starts at offset 62. Records that fail to parse are left out of
                            ' the list.
                            If resource.FromBytes(body, 6 + k * 28) Then resourceList.Add(resource)
                        Next
                        RaiseEvent recAVResourceList(sender, mc, resourceList)
                    Case EnumGBMsgDefine.文件上传完成通知
                        '' 应答流水号(2),结果(1)
                        RaiseEvent recFileUploadFinish(sender, mc, ModulePacket.GetWordFromByte(body, 0), CType(body(2), EnumACKResult))
                    Case EnumGBMsgDefine.基站终端上报, EnumGBMsgDefine.基站终端历史数据上报, EnumGBMsgDefine.基站终端请示位置
                        ' All three base-station message IDs share one handler, which gets the
                        ' message ID to tell them apart.
                        BatchLocTerminalPosition(mc, sender, mc.MsgID, sender)
                    Case EnumGBMsgDefine.服务器设置终端参数应答_ZENVODEX
                        '' 应答流水号(2),应答的子命令(1),结果(1)
                        RaiseEvent recTerminalZENVODEXAck(sender, mc, ModulePacket.GetWordFromByte(body, 0), CType(body(2), EnumZenvodexSubMsgId), CType(body(3), EnumACKResult))
                    Case EnumGBMsgDefine.DTF计价器补传客次数据, EnumGBMsgDefine.DTF计价器进入重车, EnumGBMsgDefine.DTF计价器退出重车, EnumGBMsgDefine.DTF计价器心跳,
                         EnumGBMsgDefine.DTF计价器拼车进入重车, EnumGBMsgDefine.DTF计价器拼车退出重车, EnumGBMsgDefine.DTF计价器通知后台司机签到成功, EnumGBMsgDefine.DTF计价器通知后台司机签退成功,
                         EnumGBMsgDefine.DTF下发数据包回复, EnumGBMsgDefine.DTF后台查询计价器信息回复, EnumGBMsgDefine.DTF后台查询计价器客次信息回复, EnumGBMsgDefine.DTF后台查询计价器参数回复
                        ' The DTF meter messages are not parsed here; subscribers get the whole
                        ' message and decode it themselves.
                        RaiseEvent recDTFProtocolData(sender, mc, sender)
                End Select
            Catch ex As Exception
                ' Logs the failing message through its ToString, so the exception does not reach
                ' the event that called this method.
                WriteException(ex, TraceEventType.Critical, "BatchTerminalMsg " & mc.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Builds an extension item as an ID byte, then a one-byte length, then the data. For
        ''' example, 3 data bytes give a 5-byte result whose second byte is 3.
        ''' </summary>
        Public Function GenerateExtendInfo(ByVal eID As EnumGBExtInfoIDEnum, ByVal extendInfo As Byte()) As Byte()
            Dim ms(2 + extendInfo.Length - 1) As Byte
            Dim index As Integer = 0
            ms(index) = eID
            index += 1
            ms(index) = extendInfo.Length
            index += 1
            Array.Copy(extendInfo, 0, ms, index, extendInfo.Length)
            Return ms
        End Function

        ''' <summary>
        ''' Builds a position body with fixed test values: speed 20, elevation 0, no alarm flags,
        ''' ACC on and positioned. The timestamp is the current local time in BCD.
        ''' </summary>
        Public Function GeneratePos(ByVal simCard As String, ByVal lng As Double, ByVal lat As Double) As Byte()
            Dim angle As Double
            Try
                Dim b As New ClassGBBasicPositionInfo
                Randomize(angle)
                b.AlertFlag.FromInt(0)
                b.Angle = angle * 100
                b.DateBCD = GetBCDStr(ModuleDate.ConvertDateToBcd(Now), 12)
                b.Elevation = 0
                ' Int floors the value before CInt, so 113.9 is stored as 113 and -0.5 as -1.
                b.Lat = CInt(Int(lat))
                b.Lng = CInt(Int(lng))
                b.SimCard = simCard
                b.Speed = 20

                Dim c2 As New ClassGBPositionStatus
                c2.ACC状态 = EnumGBACCStatus.开
                c2.车门锁状态 = EnumGBDoorLockStatus.车门解锁

                c2.电路状态 = EnumGBDianLuStatus.车辆电路正常
                c2.定位状态 = EnumGBPosStatus.已定位
                c2.经纬度加密状态 = EnumGBJingWeiEncryptStatus.经纬度未加密
                c2.经向 = EnumGBJingDuStatus.东经
                c2.纬向 = EnumGBWeiduStatus.北纬
                c2.油路状态 = EnumGBYouLuStatus.车辆油路断开
                c2.运营状态 = EnumGBYunYingStatus.运营状态
                b.Status = c2

                Return b.ToBytes
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "GeneratePos")
            End Try

            ' Reached only when building the position throws, so callers must handle a Nothing
            ' result.
            Return Nothing
        End Function

        Public Function BatchSendMsg(ByVal msgId As EnumGBMsgDefine, ByVal simCard As String, ByVal msgBody As Byte(), ByVal itcp As TITCP, ByVal isNeedACK As EnumGBIsNeedAck, ByVal udpServer As ClassUdpServer, ByVal ip As String, ByVal port As Integer) As UInt16
            Dim ret As UInt16 = 0
            Try
                Dim isPacketSplit As EnumGBIsPacketSplit = EnumGBIsPacketSplit.短消息不需分包
                Dim msglen As Integer = msgBody.Length
                ' Only bodies longer than blockSize set the split flag; all sub-packets of one
                ' call share that flag and the same total.
                If msglen > blockSize Then
                    isPacketSplit = EnumGBIsPacketSplit.长消息需分包
                End If

                ' This is ceiling division with a minimum of one. 2500 bytes give 2 + 1 = 3
                ' packages (1000, 1000 and 500 bytes), 2000 bytes give exactly 2, and an empty
                ' body gives 1.
                Dim totalPackages As UInt16 = msglen \ blockSize

                If totalPackages = 0 Or msglen Mod blockSize <> 0 Then
                    totalPackages += 1
                End If

                For i As Integer = 1 To totalPackages Step 1
                    ' A block is full while its end falls before the end of the body. The final
                    ' block takes the rest, which may also be a full 1000 bytes, as with 2000
                    ' bytes.
                    If i * blockSize < msglen Then
                        Dim blockBytes As Byte() = New Byte(blockSize - 1 + 1 - 1) {}
                        Array.Copy(msgBody, (i - 1) * blockSize, blockBytes, 0, blockBytes.Length)
                        BatchSendSubMsg(itcp, blockBytes, simCard, isPacketSplit, msgId, totalPackages, isNeedACK, ret, i, udpServer, ip, port)
                    Else '' 最后一个包
                        Dim blockLen As Integer = msglen - (i - 1) * blockSize
                        Dim blockBytes As Byte() = New Byte(blockLen - 1 + 1 - 1) {}
                        ' An empty body still sends one packet with a zero-length body; the copy
                        ' is skipped because there is nothing to copy.
                        If msglen <> 0 Then
                            Array.Copy(msgBody, (i - 1) * blockSize, blockBytes, 0, blockBytes.Length)
                        End If
                        BatchSendSubMsg(itcp, blockBytes, simCard, isPacketSplit, msgId, totalPackages, isNeedACK, ret, i, udpServer, ip, port)
                    End If
                Next
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "BatchMsgForArray2")
            End Try

            ' Returns ret after every BatchSendSubMsg call has received it; if an exception is
            ' caught, the value is whatever ret held at that point.
            Return ret
        End Function


        ''' <summary>
        ''' Builds a complete, escaped position-report frame from a position body that is already
        ''' encoded; the caller supplies the SIM number and the serial number.
        ''' </summary>
        Public Function GenerateBasicPosition(ByVal basicPosition As Byte(), ByVal simCard As String, ByVal serialNo As UInt16) As Byte()
            Try
                '' 组装消息头
                Dim gbHead As Byte() = BatchMsgHeadCombin(EnumGBMsgDefine.位置信息汇报, EnumGBIsPacketSplit.短消息不需分包,
                                    EnumGBIsEncrypt.无加密,
                                    simCard,
                                    serialNo,
                                    basicPosition.Length, 0, 0)
                ' The header and body are joined and escaped with this instance's frame and escape
                ' flags; the header records the body length before escaping.
                Return GetEscapeBasicPacket(gbHead, basicPosition, headFlag, replaceFlag)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "GenerateBasicPosition")
            End Try

            Return Nothing
        End Function
        ''' <summary>
        ''' Same as GenerateBasicPosition but for any message ID: one unsplit, unencrypted frame,
        ''' with Nothing returned if building it throws.
        ''' </summary>
        Public Function GenerateTerminalPacket(ByVal cmd As EnumGBMsgDefine, ByVal simCard As String, ByVal serialNo As UInt16, ByVal data As Byte()) As Byte()
            Try
                '' 组装消息头
                Dim gbHead As Byte() = BatchMsgHeadCombin(cmd, EnumGBIsPacketSplit.短消息不需分包,
                                    EnumGBIsEncrypt.无加密,
                                    simCard,
                                    serialNo,
                                    data.Length, 0, 0)
                Return GetEscapeBasicPacket(gbHead, data, headFlag, replaceFlag)
            Catch ex As Exception
                WriteException(ex, TraceEventType.Critical, "GenerateTerminalPacket")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' The Synchronized wrapper routes every single read and write through one lock; the list
        ''' on the next line has no such wrapper.
        ''' </summary>
        Private voiceAdvMsgHash As Hashtable = Hashtable.Synchronized(New Hashtable)
        Private voiceAdvMsgHashTTS As List(Of KeyValuePair(Of String, Byte())) = New List(Of KeyValuePair(Of String, Byte()))
    End Class

End Namespace
