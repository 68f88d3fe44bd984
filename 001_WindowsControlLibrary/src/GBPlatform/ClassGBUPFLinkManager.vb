' Manages a TCP messaging link with another platform. It frames outgoing messages, numbers them,
' sends them over a connection the caller chooses, and hands incoming bytes to a receiver object.
' Every send method builds a fixed-size body and passes it to BatchSendMsg, which adds a header
' carrying CenterID and Ekey, sends only while the connection is up, and advances the shared
' SendUpSerialNo. The constructor sets CenterID and Ekey before any send; Init stores the links
' and settings, and SetProperty starts a timer that sends an empty link test request at a fixed
' interval. The class also declares one public event per incoming message kind.
Imports WindowsControlLibrary.GBPlatform
Imports NetLibrary
Imports System.Timers
Imports System.Threading
Imports CommonDll

Namespace GBPlatform
    Partial Public Class ClassGBUPFLinkManager
        ''' <summary>
        ''' Main and slave connections, either set together by Init or separately by SetMainLinkTcp
        ''' and SetSlaveLinkTcp; the send methods below take their connection as a parameter instead
        ''' of reading these fields.
        ''' </summary>
        Dim mainLinkTITCP As TITCP
        Dim slaveLinkTITCP As TITCP
        ''' <summary>
        ''' Verify code passed to Init and stored here; the receive methods that check a verify code
        ''' take the expected value as a parameter.
        ''' </summary>
        Dim _upPlatFormLinkVerifyCode As UInt32


        Public Sub SetMainLinkTcp(itcp As TITCP)
            mainLinkTITCP = itcp
        End Sub

        Public Sub SetSlaveLinkTcp(itcp As TITCP)
            slaveLinkTITCP = itcp
        End Sub

        ''' <summary>
        ''' Created by Init with the odd hours 1, 3, ..., 23, so it is Nothing until Init runs.
        ''' </summary>
        WithEvents generatePwdTimer As ClassExcuteOnHours
        Private currentAreaAuthorizeCode As String = ""
        Private crossAreaAuthorizeCode As String = ""
        Private _videoPlatformId As String = ""
        Private _videoServerIP As String = ""
        Private _videoServerPort As Integer


        ''' <summary>
        ''' Log switch for the BatchSendMsg overload that has no log parameter; it stays False until
        ''' Init sets it.
        ''' </summary>
        Private _writeLog As Boolean = False
        Private _systemUserinfo As ClassUserInfo


        Private _vehicleInfoHash As Hashtable

        ''' <summary>
        ''' Copies every argument into fields and builds a fresh hourly timer, so calling it again
        ''' replaces both links and all settings at once.
        ''' </summary>
        Public Sub Init(mainLinkTcp As TITCP, slaveLinkTcp As TITCP, upPlatformLinkVerifyCode As UInt32, systemUserinfo As ClassUserInfo, vehicleInfoHash As Hashtable, videoPlatformId As String, videoServerIp As String, videoServerPort As Integer, writeLog As Boolean)
            Dim hourList As New List(Of Integer)
            ' Step 2 from 1 to 23 gives twelve hours: 1, 3, 5, 7, 9, 11, 13, 15, 17, 19, 21 and
            ' 23.
            For i = 1 To 23 Step 2
                hourList.Add(i)
            Next
            generatePwdTimer = New ClassExcuteOnHours(hourList, Nothing)
            mainLinkTITCP = mainLinkTcp
            slaveLinkTITCP = slaveLinkTcp
            _upPlatFormLinkVerifyCode = upPlatformLinkVerifyCode
            _systemUserinfo = systemUserinfo
            _vehicleInfoHash = vehicleInfoHash
            _videoServerIP = videoServerIp
            _videoServerPort = videoServerPort
            _writeLog = writeLog
            _videoPlatformId = videoPlatformId
        End Sub


        ''' <summary>
        ''' 消息流水号  是0--65535中一个整数，顺序累加，到最大值后再从0开始累加，对每个接收的消息平台必须应答，
        '''应答消息中的流水号应与该消息中的流水号一至。
        ''' </summary>
        Private sendUpSerialNoValue As UInt32


        ''' <summary>
        ''' Kept in 0..65535 by BatchSendMsg even though it is UInt32. Callers pass this property
        ''' ByRef, so Visual Basic copies the value in and writes the incremented value back through
        ''' the setter after the call.
        ''' </summary>
        Public Property SendUpSerialNo As UInt32
            Get
                Return sendUpSerialNoValue
            End Get
            Set(value As UInt32)
                sendUpSerialNoValue = value
            End Set
        End Property

        Private centerIDValue As UInt32

        ''' <summary>
        ''' Written into every outgoing header by BatchSendMsg; the constructor sets it.
        ''' </summary>
        Public Property CenterID As UInt32
            Get
                Return centerIDValue
            End Get
            Set(value As UInt32)
                centerIDValue = value
            End Set
        End Property

        Private ekeyValue As UInt32

        ''' <summary>
        ''' Also written into every outgoing header, next to the no-encryption flag.
        ''' </summary>
        Public Property Ekey As UInt32
            Get
                Return ekeyValue
            End Get
            Set(value As UInt32)
                ekeyValue = value
            End Set
        End Property

        ''' <summary>
        ''' Overload with an explicit log switch and a vno string that is used only in the log text.
        ''' It always returns Nothing; the result is the bytes put on the wire and the advanced
        ''' sendSerialNo.
        ''' </summary>
        Public Function BatchSendMsg(msgId As GBUpPlatFormDataType, msgBody As Byte(), itcp As TITCP, ByRef sendSerialNo As UInt32, vno As String, isWriteLog As Boolean) As Byte()
            Try


                Dim msgHead As Byte()
                ' The header takes the current serial number before it is incremented, plus the
                ' body length, so msgBody must not be Nothing. An empty body gives length 0.
                msgHead = ModuleUpPlatform.BatchMsgHeadCombinUpPlatForm(msgId, sendSerialNo, CenterID, EnumGBIsEncrypt.无加密, Ekey, 0, 0, msgBody.Length)

                Dim sendData As Byte()
                ' Joins the header and body into the bytes that are sent and logged.
                sendData = ModuleUpPlatform.GetEscapeBasicPacketUpPlatform(msgHead, msgBody)

                ' When the connection is missing or closed, nothing is sent and the message is
                ' only logged as 未发送 (not sent). Execution still reaches the serial increment
                ' below.
                If itcp IsNot Nothing AndAlso itcp.Connected Then
                    itcp.Send(sendData)
                    If isWriteLog Then
                        ClassMyLog.WriteEntry(String.Format("send cmd:{0},data:{1},ip:{2},port:{3},vno:{4}", [Enum].GetName(GetType(GBUpPlatFormDataType), msgId), BitConverter.ToString(sendData), itcp.RemoteIp, itcp.RemotePort, vno))
                    End If
                Else
                    If isWriteLog Then
                        ClassMyLog.WriteEntry(String.Format("未发送 send cmd:{0},data:{1},vno:{2}", [Enum].GetName(GetType(GBUpPlatFormDataType), msgId), BitConverter.ToString(sendData), vno))
                    End If
                End If
                ' The serial number advances whether or not the bytes were sent. Example: 65534
                ' becomes 65535, and 65535 wraps to 0. If building the header throws, the Catch
                ' skips this step and the number stays unchanged.
                If sendSerialNo < 65535 Then
                    sendSerialNo += 1
                Else
                    sendSerialNo = 0
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "BatchSendMsg")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same steps as the overload above, but logging follows the _writeLog field and the log
        ''' line has no vno.
        ''' </summary>
        Public Function BatchSendMsg(msgId As GBUpPlatFormDataType, msgBody As Byte(), itcp As TITCP, ByRef sendSerialNo As UInt32) As Byte()
            Try

                Dim msgHead As Byte()
                msgHead = ModuleUpPlatform.BatchMsgHeadCombinUpPlatForm(msgId, sendSerialNo, CenterID, EnumGBIsEncrypt.无加密, Ekey, 0, 0, msgBody.Length)

                Dim sendData As Byte()
                sendData = ModuleUpPlatform.GetEscapeBasicPacketUpPlatform(msgHead, msgBody)

                If itcp IsNot Nothing AndAlso itcp.Connected Then
                    itcp.Send(sendData)
                    If _writeLog Then
                        ClassMyLog.WriteEntry(String.Format("send cmd:{0},data:{1},ip:{2},port:{3}", [Enum].GetName(GetType(GBUpPlatFormDataType), msgId), BitConverter.ToString(sendData), itcp.RemoteIp, itcp.RemotePort))
                    End If
                Else
                    If _writeLog Then
                        ClassMyLog.WriteEntry(String.Format("未发送 send cmd:{0},data:{1}", [Enum].GetName(GetType(GBUpPlatFormDataType), msgId), BitConverter.ToString(sendData)))
                    End If
                End If
                If sendSerialNo < 65535 Then
                    sendSerialNo += 1
                Else
                    sendSerialNo = 0
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "BatchSendMsg")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Receiver object shared by all calls to BatchRecMsg; created when the instance is built.
        ''' </summary>
        WithEvents batchRecMsgUpPlatForm As New ClassRecMsgUpPlatForm
        Private _isTransitVideoEnabled As Boolean

        ''' <summary>
        ''' Records the transit-video flag in a field, then passes the raw bytes, the connection and
        ''' the source label to the shared receiver.
        ''' </summary>
        Public Sub BatchRecMsg(recData As Byte(), itcp As TITCP, isTransitVideoEnabled As Boolean, dataRecSrc As String)
            Try
                _isTransitVideoEnabled = isTransitVideoEnabled
                ' A new empty leftover buffer is made on every call, so nothing left over from an
                ' earlier call is passed in from here.
                Dim extraReceiveBuf As Byte() = New [Byte](-1) {}
                batchRecMsgUpPlatForm.BatchRecEntirePacket(recData, extraReceiveBuf, itcp, dataRecSrc)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassUPFLinkManager_BatchRecMsg")
            End Try
        End Sub

        ''' <summary>
        ''' CenterID and Ekey must be known at construction because every header built by
        ''' BatchSendMsg reads them.
        ''' </summary>
        Sub New(myCenterID As UInt32, myEKey As UInt32)
            CenterID = myCenterID
            Ekey = myEKey
        End Sub


        ''' <summary>
        ''' Builds a 46-byte body: userID at offset 0 (4 bytes), pwd at 4 (8 bytes), down_Link_IP at
        ''' 12 (32 bytes) and down_Link_Port at 44 (2 bytes). It then sends the body as
        ''' UP_CONNECT_REQ.
        ''' </summary>
        Public Sub Batch_Send_UP_Connect_Req(userID As UInt32, pwd As String, down_Link_IP As String, down_Link_Port As UInt16, ITCP As TITCP, writeLog As Boolean)
            Try
                ' The offsets only line up if each helper returns exactly 4, 8, 32 and 2 bytes. A
                ' longer array makes Array.Copy throw; the Catch below logs that and nothing is
                ' sent.
                Const PACKET_DATA_LEN As Integer = 4 + 8 + 32 + 2
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                Dim offsetIndex As Integer = 0
                Dim tempArray() As Byte


                tempArray = ConvertInt32ToArray(userID)
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length

                tempArray = (ConvertStringToArray(pwd, 8))
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length

                tempArray = (ConvertStringToArray(down_Link_IP, 32))
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length

                tempArray = (ConvertShortToArray(down_Link_Port))
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length
                ' Uses the logging overload with an empty vno. The writeLog argument controls the
                ' log, not the _writeLog field.
                BatchSendMsg(GBUpPlatFormDataType.UP_CONNECT_REQ, packetData, ITCP, SendUpSerialNo, "", writeLog)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_UP_Connect_Req")
            End Try
        End Sub

        ''' <summary>
        ''' Body is 12 bytes: userID at offset 0 and the 8-byte pwd field at 4. It is sent as
        ''' UP_DISCONNECT_REQ and logged according to _writeLog.
        ''' </summary>
        Public Sub Batch_Send_Up_Disconnect_Req(userID As UInt32, pwd As String, itcp As TITCP)
            Try
                Const PACKET_DATA_LEN As Integer = 4 + 8
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                Dim offsetIndex As Integer = 0
                Dim tempArray() As Byte


                tempArray = ConvertInt32ToArray(userID)
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length

                tempArray = (ConvertStringToArray(pwd, 8))
                Array.Copy(tempArray, 0, packetData, offsetIndex, tempArray.Length)
                offsetIndex += tempArray.Length

                BatchSendMsg(GBUpPlatFormDataType.UP_DISCONNECT_REQ, packetData, itcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Send_Up_Disconnect_Req")
            End Try
        End Sub

        ''' <summary>
        ''' Created stopped; only SetProperty sets its interval and starts it.
        ''' </summary>
        Dim WithEvents myTimerValue As New Timers.Timer

        ''' <summary>
        ''' Connection used by the timer's link test. It starts as its own named instance and is
        ''' replaced by the argument to SetProperty.
        ''' </summary>
        Dim TITCP As TITCP = New TITCP("ClassUpFlinkManager")


        ''' <summary>
        ''' Sets the connection that the timer uses and starts the timer at 10000 ms, so an empty
        ''' link test request goes out every 10 seconds.
        ''' </summary>
        Public Sub SetProperty(TITCP As TITCP)
            Try
                Me.TITCP = TITCP
                With myTimerValue
                    .Interval = 10000
                    .Enabled = True
                    .Start()
                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRecMsgClient_New")
            End Try
        End Sub

        ''' <summary>
        ''' Same as the overload above, but the interval is given in milliseconds by the caller.
        ''' </summary>
        Public Sub SetProperty(TITCP As TITCP, interval As Integer)
            Try
                Me.TITCP = TITCP
                With myTimerValue
                    .Interval = interval
                    .Enabled = True
                    .Start()
                End With

            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "ClassRecMsgClient_New")
            End Try
        End Sub


        ''' <summary>
        ''' Elapsed is raised on a thread-pool thread, so this send shares SendUpSerialNo with sends
        ''' made on other threads.
        ''' </summary>
        Private Sub myTimerValue_Elapsed(sender As Object, e As ElapsedEventArgs) Handles myTimerValue.Elapsed
            Batch_Send_Up_Linktest_Req(TITCP)
        End Sub

        ''' <summary>
        ''' 上级平台向下级平台发送链路保持请求，该消息为空消息
        ''' </summary>
        ''' <param name="itcp"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Send_Up_Linktest_Req(itcp As TITCP)
            Try
                Const PACKET_DATA_LEN As Integer = 0
                ' Declaring (0) makes a one-element array; resizing it to 0 leaves an empty body,
                ' so the header's body length is 0.
                Dim packetData(PACKET_DATA_LEN) As Byte
                Array.Resize(packetData, PACKET_DATA_LEN)

                BatchSendMsg(GBUpPlatFormDataType.UP_LINKTEST_REQ, packetData, itcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Send_Up_Linktest_Req")
            End Try
        End Sub

        ''' <summary>
        ''' 下级平台向上级平台发送链路测试应答，该消息为空消息
        ''' </summary>
        ''' <param name="mc"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Rec_Up_LinkTest_Rsp(mc As MsgContentPlatform)
        End Sub


        ''' <summary>
        ''' 下级平台侧主动向上级平台发送断开链路通知消息，上级平台收到该通知消息并应答后，自动断开上下级链路
        '''主链路+从链路结构中，由从链路发送
        ''' </summary>
        ''' <param name="itcp"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Slave_Send_up_Disconnect_inform(itcp As TITCP, disconnectReason As EnumGBUPPlatformDisConnectInform)
            ' The reason is converted to one byte. A value outside 0..255 throws, which the Catch
            ' logs, and nothing is sent.
            Try
                Const PACKET_DATA_LEN As Integer = 1
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                packetData(0) = disconnectReason

                BatchSendMsg(GBUpPlatFormDataType.UP_DISCONNECT_INFORM, packetData, itcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Send_up_Disconnect_inform")
            End Try
        End Sub

        ''' <summary>
        '''  下级平台向上级平台发送关闭主链路通知，上级平台收到该通知后，关闭主链路
        '''  主链路+从链路结构中，由从链路发送
        ''' </summary>
        ''' <param name="itcp"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Slave_Send_UP_CloseLink_Inform(itcp As TITCP, closeReason As EnumGBUpPlatformCloseLinkeInfom)
            ' Same one-byte layout as the disconnect inform above, holding the close reason and
            ' sent as UP_CLOSELINK_INFORM.
            Try
                Const PACKET_DATA_LEN As Integer = 1
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                packetData(0) = closeReason

                BatchSendMsg(GBUpPlatFormDataType.UP_CLOSELINK_INFORM, packetData, itcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Send_UP_CloseLink_Inform")
            End Try
        End Sub


        ''' <summary>
        ''' 上级平台向下级平台发送连接请求，输入消息中的用户名和密码，验证用户的合法性
        ''' </summary>
        ''' <param name="mc"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Batch_Slave_Rec_Down_Connect_Req(mc As MsgContentPlatform, oriVerifyCode As UInt32, slaveItcp As TITCP) As EnumGBDownPlatformConnectRsp
            ' Reads the first four bytes of the body as a DWORD and compares them with
            ' oriVerifyCode. The same one-byte result is sent on the slave connection and also
            ' returned, so the caller gets the outcome only after the reply has been handed to
            ' BatchSendMsg.
            Try
                ' A body shorter than four bytes can make this read throw. The Catch only logs, so
                ' no reply is sent in that case.
                Dim verifyCode As UInt32 = GetDWordFromByte(mc.Msgbody, 0)
                If verifyCode = oriVerifyCode Then
                    Batch_Slave_Send_Down_Connect_Rsp(slaveItcp, EnumGBDownPlatformConnectRsp.成功)
                    Return EnumGBDownPlatformConnectRsp.成功
                Else
                    Batch_Slave_Send_Down_Connect_Rsp(slaveItcp, EnumGBDownPlatformConnectRsp.VERIFYCODE错误)
                    Return EnumGBDownPlatformConnectRsp.VERIFYCODE错误
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Rec_Down_Connect_Req")
            End Try
        End Function

        ''' <summary>
        ''' 下级平台向上级平台发送连接应答，输入消息中的应答结果：成功 / 失败
        ''' </summary>
        ''' <param name="slaveItcp"></param>
        ''' <param name="connectResult"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Slave_Send_Down_Connect_Rsp(slaveItcp As TITCP, connectResult As EnumGBDownPlatformConnectRsp)
            ' One-byte body holding the result code, sent as DOWN_CONNECT_RSP.
            Try
                Const PACKET_DATA_LEN As Integer = 1
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                packetData(0) = connectResult
                BatchSendMsg(GBUpPlatFormDataType.DOWN_CONNECT_RSP, packetData, slaveItcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Send_Down_Connect_Rsp")
            End Try
        End Sub

        ''' <summary>
        ''' Same body as the method above but sent as UP_CONNECT_RSP on whatever connection is
        ''' passed in, despite the parameter name.
        ''' </summary>
        Public Sub Batch_Main_Send_Down_Connect_Rsp(slaveItcp As TITCP, connectResult As EnumGBDownPlatformConnectRsp)
            Try
                Const PACKET_DATA_LEN As Integer = 1
                Dim packetData(PACKET_DATA_LEN - 1) As Byte
                packetData(0) = connectResult
                BatchSendMsg(GBUpPlatFormDataType.UP_CONNECT_RSP, packetData, slaveItcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Main_Send_Down_Connect_Rsp")
            End Try
        End Sub

        ''' <summary>
        ''' 上级平台收到下级平台的断开链路通知、上级平台向下级平台发送关闭主链路请求
        ''' </summary>
        ''' <param name="mc"></param>
        ''' <remarks></remarks>
        Public Function Batch_Slave_Rec_Down_Disconnect_Req(mc As MsgContentPlatform, slaveITcp As TITCP, oriVerifyCode As UInt32) As Boolean
            ' Replies with an empty DOWN_DISCONNECT_RSP and returns True only when the first four
            ' body bytes equal oriVerifyCode. On a mismatch no reply is sent and False is
            ' returned; an exception also ends in False.
            Try
                Dim verifyCode As UInt32 = GetDWordFromByte(mc.Msgbody, 0)
                If verifyCode = oriVerifyCode Then
                    Dim packetData(0) As Byte
                    Array.Resize(packetData, 0)


                    BatchSendMsg(GBUpPlatFormDataType.DOWN_DISCONNECT_RSP, packetData, slaveITcp, SendUpSerialNo)
                    Return True
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Rec_Down_Disconnect_Req")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' 断发送链路保持请求，下级平台收到链路保持请求后，向上级平台发送链路保持应答
        ''' </summary>
        ''' <param name="mc"></param>
        ''' <remarks></remarks>
        Public Sub Batch_Slave_Rec_Down_LinkTest_Req(mc As MsgContentPlatform, slaveItcp As TITCP)
            ' The incoming message is not read; every request gets an empty DOWN_LINKTEST_RSP on
            ' the slave connection.
            Try
                Const PACKET_DATA_LEN As Integer = 0
                Dim packetData(PACKET_DATA_LEN) As Byte
                Array.Resize(packetData, PACKET_DATA_LEN)

                BatchSendMsg(GBUpPlatFormDataType.DOWN_LINKTEST_RSP, packetData, slaveItcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Rec_Down_LinkTest_Req")
            End Try
        End Sub


        ''' <summary>
        ''' Overload for callers with no message object; it sends the same empty reply.
        ''' </summary>
        Public Sub Batch_Slave_Rec_Down_LinkTest_Req(slaveItcp As TITCP)
            Try
                Const PACKET_DATA_LEN As Integer = 0
                Dim packetData(PACKET_DATA_LEN) As Byte
                Array.Resize(packetData, PACKET_DATA_LEN)

                BatchSendMsg(GBUpPlatFormDataType.DOWN_LINKTEST_RSP, packetData, slaveItcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Slave_Rec_Down_LinkTest_Req")
            End Try
        End Sub

        ''' <summary>
        ''' Answers with an empty UP_LINKTEST_RSP on the connection passed in.
        ''' </summary>
        Public Sub Batch_Main_Rec_Up_LinkTest_Req(slaveItcp As TITCP)
            Try
                Const PACKET_DATA_LEN As Integer = 0
                Dim packetData(PACKET_DATA_LEN) As Byte
                Array.Resize(packetData, PACKET_DATA_LEN)

                BatchSendMsg(GBUpPlatFormDataType.UP_LINKTEST_RSP, packetData, slaveItcp, SendUpSerialNo)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, Diagnostics.TraceEventType.Critical, "Batch_Main_Rec_Up_LinkTest_Req")
            End Try
        End Sub

        ''' <summary>
        ''' Public events for subscribers, each named after the incoming message kind it reports.
        ''' </summary>
        Public Event RecDOWN_CONNECT_REQ As RecDOWN_CONNECT_REQEventHandler
        Public Event RecDOWN_PLATFORM_MSG_POST_QUERY_REQ As RecDOWN_PLATFORM_MSG_POST_QUERY_REQEventHandler
        Public Event RecDOWN_PLATFORM_MSG_INFO_REQ As RecDOWN_PLATFORM_MSG_INFO_REQEventHandler
        Public Event RecDown_WARN_MSG_URGE_TODO_REQ As RecDown_WARN_MSG_URGE_TODO_REQEventHandler
        Public Event RecDown_WARN_MSG_INFORM_TIPS As RecDown_WARN_MSG_INFORM_TIPSEventHandler
        Public Event RecDown_WARN_MSG_EXG_INFORM As RecDown_WARN_MSG_EXG_INFORMEventHandler

        Public Event RecDOWN_CTRL_MSG As RecDOWN_CTRL_MSGEventHandler

        Public Event RecUP_DISCONNECT_RSP As RecUP_DISCONNECT_RSPEventHandler

        Public Event RecUP_CONNECT_RSP_OK As RecUP_CONNECT_RSP_OKEventHandler


        Public Event RecDown_RealVideo_Msg_StartUp As RecDown_RealVideo_Msg_StartUpEventHandler
        Public Event RecDown_RealVideo_Msg_End As RecDown_RealVideo_Msg_EndEventHandler
        Public Event RecDown_RealVideo_FileList_Req As RecDown_RealVideo_FileList_ReqEventHandler


        Public Event RecDown_Playback_Msg_Startup_video As RecDown_Playback_Msg_Startup_videoEventHandler
        Public Event RecDown_Playback_Msg_Control As RecDown_Playback_Msg_ControlEventHandler


        Public Event RecDown_Download_Msg_Startup As RecDown_Download_Msg_StartupEventHandler
        Public Event RecUp_Download_Msg_End_Inform_Ack As RecUp_Download_Msg_End_Inform_AckEventHandler
        Public Event RecDown_Download_Msg_Control As RecDown_Download_Msg_ControlEventHandler

        Public Event RecDOWN_EXG_MSG_CAR_LOCATION As RecDOWN_EXG_MSG_CAR_LOCATIONEventHandler
        Public Event RecDOWN_EXG_MSG_HISTORY_ARCOSSAREA As RecDOWN_EXG_MSG_HISTORY_ARCOSSAREAEventHandler
        Public Event RecDOWN_EXG_MSG_CAR_INFOBus As RecDOWN_EXG_MSG_CAR_INFOBusEventHandler
        Public Event RecDOWN_EXG_MSG_CAR_INFOTrack As RecDOWN_EXG_MSG_CAR_INFOTrackEventHandler
        Public Event RecDOWN_EXG_MSG_RETURN_STARTUP As RecDOWN_EXG_MSG_RETURN_STARTUPEventHandler
        Public Event RecDOWN_EXG_MSG_RETURN_END As RecDOWN_EXG_MSG_RETURN_ENDEventHandler
        Public Event RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACK As RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACKEventHandler
        Public Event RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACK As RecDOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACKEventHandler
        Public Event RecDOWN_EXG_MSG_APPLY_HISGNSSDATA_ACK As RecDOWN_EXG_MSG_APPLY_HISGNSSDATA_ACKEventHandler

        Public Event RecDown_NeedSendToTransitServer As RecDown_NeedSendToTransitServerEventHandler
    End Class
End Namespace
