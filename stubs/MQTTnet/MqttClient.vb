' Stand-in for MQTTnet 3.x's MqttClient: a small MQTT 3.1.1 (and 3.1) client over plain TCP with
' the members NetLibrary calls. It connects (CONNECT/CONNACK with clean session, credentials and
' keep-alive), subscribes (SUBSCRIBE/SUBACK), publishes at QoS 0, receives PUBLISH at any QoS
' (answering PUBACK, PUBREC/PUBCOMP), pings every keep-alive period and disconnects. Like MQTTnet,
' it calls DisconnectedHandler when a connect fails and when the connection ends.
Imports System.Net.Sockets
Imports MQTTnet.Client.Connecting
Imports MQTTnet.Client.Disconnecting
Imports MQTTnet.Client.Options
Imports MQTTnet.Client.Publishing
Imports MQTTnet.Client.Receiving
Imports MQTTnet.Client.Subscribing
Imports MQTTnet.Diagnostics.Logger
Imports MQTTnet.Packets
Imports MQTTnet.Protocol

Namespace MQTTnet.Client
    Public Class MqttClient
        Implements IDisposable

        Private Const Source As String = "MqttClient"
        Private ReadOnly logger As MqttNetEventLogger
        Private ReadOnly writeLock As New Object
        Private ReadOnly pendingAcks As New Dictionary(Of UShort, TaskCompletionSource(Of Byte()))
        Private tcp As TcpClient
        Private stream As NetworkStream
        Private options As IMqttClientOptions
        Private pingTimer As Timer
        Private lastPacketId As Integer
        Private connected As Boolean
        Private closing As Boolean

        Public Property ApplicationMessageReceivedHandler As MqttApplicationMessageReceivedHandlerDelegate
        Public Property ConnectedHandler As MqttClientConnectedHandlerDelegate
        Public Property DisconnectedHandler As MqttClientDisconnectedHandlerDelegate

        Friend Sub New(logger As MqttNetEventLogger)
            Me.logger = logger
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return connected
            End Get
        End Property

        Public Function ConnectAsync(options As IMqttClientOptions) As Task(Of MqttClientAuthenticateResult)
            Return Task.Run(Function() Connect(options))
        End Function

        Private Function Connect(options As IMqttClientOptions) As MqttClientAuthenticateResult
            Dim result As MqttClientAuthenticateResult = Nothing
            Try
                If connected Then Throw New InvalidOperationException("The client is already connected.")
                Me.options = options
                closing = False
                Dim protocolName As String, protocolLevel As Byte
                Select Case options.ProtocolVersion
                    Case Formatter.MqttProtocolVersion.V310
                        protocolName = "MQIsdp" : protocolLevel = 3
                    Case Formatter.MqttProtocolVersion.V311
                        protocolName = "MQTT" : protocolLevel = 4
                    ' Only MQTT 3.1 and 3.1.1 can connect in this stub, and V500 or any other
                    ' version throws NotSupportedException. MQTTnet 3.x also connects over MQTT 5.
                    Case Else
                        Throw New NotSupportedException($"MQTT protocol version {options.ProtocolVersion} is not supported.")
                End Select
                Dim timeoutMs As Integer = CInt(options.CommunicationTimeout.TotalMilliseconds)
                tcp = New TcpClient()
                Dim connecting As Task = tcp.ConnectAsync(options.Server, options.Port)
                If Not connecting.Wait(timeoutMs) Then Throw New TimeoutException($"Connecting to {options.Server}:{options.Port} timed out.")
                stream = tcp.GetStream()

                Dim hasUser As Boolean = Not String.IsNullOrEmpty(options.UserName)
                Dim flags As Byte = If(options.CleanSession, &H2, &H0)
                If hasUser Then flags = flags Or &H80
                If hasUser AndAlso options.Password IsNot Nothing Then flags = flags Or &H40
                Dim body As New MemoryStream
                WriteString(body, protocolName)
                body.WriteByte(protocolLevel)
                body.WriteByte(flags)
                WriteUShort(body, CUShort(Math.Min(UShort.MaxValue, options.KeepAlivePeriod.TotalSeconds)))
                WriteString(body, If(options.ClientId, ""))
                If hasUser Then WriteString(body, options.UserName)
                If (flags And &H40) <> 0 Then WriteString(body, options.Password)
                SendPacket(CByte(MqttControlPacketType.Connect) << 4, body.ToArray())

                stream.ReadTimeout = timeoutMs
                Dim header As Byte
                Dim connAck As Byte() = ReadPacket(header)
                stream.ReadTimeout = Timeout.Infinite
                If (header >> 4) <> MqttControlPacketType.ConnAck OrElse connAck.Length < 2 Then Throw New IOException("The server did not answer CONNECT with CONNACK.")
                result = New MqttClientAuthenticateResult With {.IsSessionPresent = (connAck(0) And 1) = 1, .ResultCode = MapConnectReturnCode(connAck(1))}
                If result.ResultCode <> MqttClientConnectResultCode.Success Then
                    Throw New IOException($"Connecting with the MQTT server failed ({result.ResultCode}).")
                End If
            Catch ex As Exception
                Dim inner As Exception = If(TypeOf ex Is AggregateException, ex.InnerException, ex)
                CloseSocket()
                logger?.Publish(MqttNetLogLevel.Error, Source, "Connecting failed: " & inner.Message, inner)
                DisconnectedHandler?.Invoke(New MqttClientDisconnectedEventArgs(False, inner, result, MqttClientDisconnectReason.UnspecifiedError))
                Throw inner
            End Try

            connected = True
            Dim reader As New Thread(AddressOf ReceiveLoop) With {.IsBackground = True, .Name = "MQTT receive"}
            reader.Start()
            Dim period As Integer = CInt(options.KeepAlivePeriod.TotalMilliseconds)
            If period > 0 Then pingTimer = New Timer(AddressOf SendPing, Nothing, period, period)
            logger?.Publish(MqttNetLogLevel.Info, Source, $"Connected to {options.Server}:{options.Port}.", Nothing)
            ConnectedHandler?.Invoke(New MqttClientConnectedEventArgs(result))
            Return result
        End Function

        Private Shared Function MapConnectReturnCode(code As Byte) As MqttClientConnectResultCode
            Select Case code
                Case 0 : Return MqttClientConnectResultCode.Success
                Case 1 : Return MqttClientConnectResultCode.UnsupportedProtocolVersion
                Case 2 : Return MqttClientConnectResultCode.ClientIdentifierNotValid
                Case 3 : Return MqttClientConnectResultCode.ServerUnavailable
                Case 4 : Return MqttClientConnectResultCode.BadUserNameOrPassword
                Case 5 : Return MqttClientConnectResultCode.NotAuthorized
                Case Else : Return MqttClientConnectResultCode.UnspecifiedError
            End Select
        End Function

        Public Function SubscribeAsync(options As MqttClientSubscribeOptions) As Task(Of MqttClientSubscribeResult)
            Return Task.Run(Function() Subscribe(options))
        End Function

        Private Function Subscribe(subscribeOptions As MqttClientSubscribeOptions) As MqttClientSubscribeResult
            If Not connected Then Throw New InvalidOperationException("The client is not connected.")
            If subscribeOptions.TopicFilters.Count = 0 Then Throw New ArgumentException("At least one topic filter is needed.")
            Dim packetId As UShort = NextPacketId()
            Dim body As New MemoryStream
            WriteUShort(body, packetId)
            For Each f In subscribeOptions.TopicFilters
                WriteString(body, f.Topic)
                body.WriteByte(CByte(f.QualityOfServiceLevel))
            Next
            Dim ack As New TaskCompletionSource(Of Byte())
            SyncLock pendingAcks
                pendingAcks(packetId) = ack
            End SyncLock
            SendPacket((CByte(MqttControlPacketType.Subscribe) << 4) Or &H2, body.ToArray())
            If Not ack.Task.Wait(options.CommunicationTimeout) Then
                SyncLock pendingAcks
                    pendingAcks.Remove(packetId)
                End SyncLock
                Throw New TimeoutException("No SUBACK came back.")
            End If
            Dim subAck As Byte() = ack.Task.Result
            Dim result As New MqttClientSubscribeResult
            For i As Integer = 0 To subscribeOptions.TopicFilters.Count - 1
                Dim code As Byte = If(2 + i < subAck.Length, subAck(2 + i), &H80)
                result.Items.Add(New MqttClientSubscribeResultItem(subscribeOptions.TopicFilters(i), If(code <= 2, CType(code, MqttClientSubscribeResultCode), MqttClientSubscribeResultCode.UnspecifiedError)))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Sends at QoS 0, which has no acknowledgement: Success means the packet was written.
        ''' </summary>
        Public Function PublishAsync(applicationMessage As MqttApplicationMessage, cancellationToken As CancellationToken) As Task(Of MqttClientPublishResult)
            ' The cancellation token only reaches Task.Run, so it can stop the work before it
            ' starts but not the socket write. MQTTnet passes the token down into the send.
            Return Task.Run(Function()
                                If Not connected Then Throw New InvalidOperationException("The client is not connected.")
                                ' Publishing at QoS 1 or 2 throws NotSupportedException in this
                                ' stub. MQTTnet sends such a PUBLISH with a packet identifier and
                                ' completes only after PUBACK, or after PUBREC and PUBCOMP.
                                If applicationMessage.QualityOfServiceLevel <> MqttQualityOfServiceLevel.AtMostOnce Then Throw New NotSupportedException("Only QoS 0 publishing is supported.")
                                Dim body As New MemoryStream
                                WriteString(body, applicationMessage.Topic)
                                Dim payload As Byte() = If(applicationMessage.Payload, New Byte() {})
                                body.Write(payload, 0, payload.Length)
                                SendPacket((CByte(MqttControlPacketType.Publish) << 4) Or If(applicationMessage.Retain, &H1, &H0), body.ToArray())
                                Return New MqttClientPublishResult With {.ReasonCode = MqttClientPublishReasonCode.Success}
                            End Function, cancellationToken)
        End Function

        Public Function DisconnectAsync(options As MqttClientDisconnectOptions) As Task
            Return Task.Run(Sub()
                                If Not connected Then Return
                                closing = True
                                Try
                                    SendPacket(CByte(MqttControlPacketType.Disconnect) << 4, New Byte() {})
                                Catch ex As IOException
                                End Try
                                connected = False
                                CloseSocket()
                                DisconnectedHandler?.Invoke(New MqttClientDisconnectedEventArgs(True, Nothing, Nothing, If(options?.ReasonCode, MqttClientDisconnectReason.NormalDisconnection)))
                            End Sub)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            closing = True
            connected = False
            CloseSocket()
        End Sub

        Private Sub ReceiveLoop()
            Dim localStream As NetworkStream = stream
            Try
                Do
                    Dim header As Byte
                    Dim body As Byte() = ReadPacket(header, localStream)
                    Select Case CType(header >> 4, MqttControlPacketType)
                        Case MqttControlPacketType.Publish
                            ReceivePublish(header, body)
                        Case MqttControlPacketType.PubRel
                            SendPacket(CByte(MqttControlPacketType.PubComp) << 4, {body(0), body(1)})
                        Case MqttControlPacketType.SubAck
                            Dim packetId As UShort = CUShort((CInt(body(0)) << 8) Or body(1))
                            Dim ack As TaskCompletionSource(Of Byte()) = Nothing
                            SyncLock pendingAcks
                                If pendingAcks.TryGetValue(packetId, ack) Then pendingAcks.Remove(packetId)
                            End SyncLock
                            ack?.TrySetResult(body)
                    End Select
                Loop
            Catch ex As Exception
                If closing OrElse localStream IsNot stream Then Return
                connected = False
                CloseSocket()
                logger?.Publish(MqttNetLogLevel.Warning, Source, "Connection lost: " & ex.Message, ex)
                DisconnectedHandler?.Invoke(New MqttClientDisconnectedEventArgs(True, ex, Nothing, MqttClientDisconnectReason.UnspecifiedError))
            End Try
        End Sub

        Private Sub ReceivePublish(header As Byte, body As Byte())
            Dim qos As Integer = (header >> 1) And 3
            Dim topicLength As Integer = (CInt(body(0)) << 8) Or body(1)
            Dim topic As String = Text.Encoding.UTF8.GetString(body, 2, topicLength)
            Dim index As Integer = 2 + topicLength
            If qos > 0 Then
                Dim reply As MqttControlPacketType = If(qos = 1, MqttControlPacketType.PubAck, MqttControlPacketType.PubRec)
                SendPacket(CByte(reply) << 4, {body(index), body(index + 1)})
                index += 2
            End If
            Dim payload(body.Length - index - 1) As Byte
            Array.Copy(body, index, payload, 0, payload.Length)
            Dim message As New MqttApplicationMessage With {.Topic = topic, .Payload = payload, .QualityOfServiceLevel = CType(qos, MqttQualityOfServiceLevel), .Retain = (header And 1) = 1}
            Try
                ApplicationMessageReceivedHandler?.Invoke(New MqttApplicationMessageReceivedEventArgs(options.ClientId, message))
            Catch ex As Exception
                logger?.Publish(MqttNetLogLevel.Error, Source, "The message handler threw: " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' The stub sends PINGREQ on the timer and never waits for PINGRESP, which ReceiveLoop
        ''' reads and drops. A silent server is therefore noticed only when the socket fails.
        ''' MQTTnet waits for each PINGRESP within the communication timeout and disconnects when
        ''' none arrives.
        ''' </summary>
        Private Sub SendPing(state As Object)
            Try
                If connected Then SendPacket(CByte(MqttControlPacketType.PingReq) << 4, New Byte() {})
            Catch ex As Exception
                logger?.Publish(MqttNetLogLevel.Warning, Source, "PINGREQ failed: " & ex.Message, ex)
            End Try
        End Sub

        Private Function NextPacketId() As UShort
            Return CUShort(Interlocked.Increment(lastPacketId) Mod 65535 + 1)
        End Function

        Private Sub CloseSocket()
            pingTimer?.Dispose()
            pingTimer = Nothing
            Try
                tcp?.Close()
            Catch ex As Exception
            End Try
            SyncLock pendingAcks
                For Each ack In pendingAcks.Values
                    ack.TrySetException(New IOException("The connection was closed."))
                Next
                pendingAcks.Clear()
            End SyncLock
        End Sub

        Private Sub SendPacket(header As Byte, body As Byte())
            Dim packet As New MemoryStream
            packet.WriteByte(header)
            Dim remaining As Integer = body.Length
            Do
                Dim digit As Byte = CByte(remaining Mod 128)
                remaining \= 128
                If remaining > 0 Then digit = digit Or CByte(&H80)
                packet.WriteByte(digit)
            Loop While remaining > 0
            packet.Write(body, 0, body.Length)
            SyncLock writeLock
                stream.Write(packet.ToArray(), 0, CInt(packet.Length))
            End SyncLock
        End Sub

        Private Function ReadPacket(ByRef header As Byte, Optional fromStream As NetworkStream = Nothing) As Byte()
            Dim s As NetworkStream = If(fromStream, stream)
            header = ReadExactly(s, 1)(0)
            Dim length As Integer = 0, multiplier As Integer = 1
            Do
                Dim digit As Byte = ReadExactly(s, 1)(0)
                length += (digit And &H7F) * multiplier
                multiplier *= 128
                If (digit And &H80) = 0 Then Exit Do
                If multiplier > 128 * 128 * 128 Then Throw New IOException("Malformed remaining length.")
            Loop
            Return ReadExactly(s, length)
        End Function

        Private Shared Function ReadExactly(s As NetworkStream, count As Integer) As Byte()
            Dim buffer(count - 1) As Byte
            Dim offset As Integer = 0
            While offset < count
                Dim n As Integer = s.Read(buffer, offset, count - offset)
                If n = 0 Then Throw New EndOfStreamException("The server closed the connection.")
                offset += n
            End While
            Return buffer
        End Function

        Private Shared Sub WriteUShort(s As Stream, value As UShort)
            s.WriteByte(CByte(value >> 8))
            s.WriteByte(CByte(value And &HFF))
        End Sub

        Private Shared Sub WriteString(s As Stream, value As String)
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(value)
            WriteUShort(s, CUShort(bytes.Length))
            s.Write(bytes, 0, bytes.Length)
        End Sub
    End Class
End Namespace
