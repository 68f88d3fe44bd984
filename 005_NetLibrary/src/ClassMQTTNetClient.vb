' Wraps an MQTTnet client so callers can connect to one broker, subscribe to a stored topic list,
' receive messages as events, and publish objects, strings or bytes. The constructor stores
' settings and queues InitMqtt on the thread pool. InitMqtt builds options, disposes any previous
' client, creates a new one with its handlers attached, and connects. ConnectedHandler subscribes
' and reports the state, DisconnectedHandlerAsync logs and reports the loss, and a 30-second timer
' calls InitMqtt again whenever the client is not connected. The isIniting flag is shared by these
' paths so InitMqtt skips a new attempt while one is pending.
Imports MQTTnet
Imports CommonDll
Imports System.Text
Imports System.Threading
Imports MQTTnet.Protocol
Imports System.Timers
Imports MQTTnet.Packets
Imports MQTTnet.Formatter
Imports MQTTnet.Diagnostics
Imports MQTTnet.Client.Connecting
Imports MQTTnet.Client.Disconnecting
Imports MQTTnet.Client.Publishing
Imports MQTTnet.Client.Receiving

Public Class ClassMQTTNetClient
    ''' <summary>
    ''' Raised for each received message, after ApplicationMessageReceivedHandler may have rewritten
    ''' the payload, so handlers read the payload from e rather than from the original bytes.
    ''' </summary>
    Public Event OnMessageArr(sender As Object, topic As String, e As MQTTnet.MqttApplicationMessageReceivedEventArgs)
    Public Event OnConnectLost(sender As Object)
    Private WithEvents mqttClient As MQTTnet.Client.MqttClient
    ''' <summary>
    ''' Started by InitMqtt; each Elapsed tick reconnects if the client is down.
    ''' </summary>
    Private WithEvents checkTimer As New Timers.Timer
    ''' <summary>
    ''' One builder instance is reused, so every InitMqtt call applies the same With settings onto
    ''' it again before Build, picking up the current field values.
    ''' </summary>
    Private clientOptions As New MQTTnet.Client.Options.MqttClientOptionsBuilder
    Private MqttFactory As New MQTTnet.MqttFactory
    Private jsHelper As New CommonDll.ClassJSONHelper
    Private isWriteLog As Boolean
    Private WithEvents log As Diagnostics.Logger.MqttNetEventLogger
    Private _topicList As New List(Of String)
    Private _ip As String
    Private _port As Integer
    Private _name As String
    Private _pwd As String
    Private _src As String = ""
    ''' <summary>
    ''' Each instance gets a fresh GUID, which is replaced only when the constructor receives a
    ''' non-Nothing clientId.
    ''' </summary>
    Private _clientID As String = Guid.NewGuid.ToString
    Private _ver As Formatter.MqttProtocolVersion = Formatter.MqttProtocolVersion.V311
    ''' <summary>
    ''' Passed the credential fields ByRef at the start of each InitMqtt, so a handler can replace
    ''' _name and _pwd before the options are built.
    ''' </summary>
    Public Event ReInit(ByRef userName As String, ByRef userPwd As String)
    Public Event ConnectState(ByVal state As EnumConnectState)
    '连接状态
    Private isIniting As Boolean = False
    Public ReadOnly Property IsConnected As Boolean
        Get
            ' Until the queued InitMqtt creates the client, mqttClient is Nothing and this reports
            ' not connected.
            If mqttClient Is Nothing Then Return False
            Return mqttClient.IsConnected
        End Get
    End Property

    ''' <summary>
    ''' 更新mqtt信息
    ''' </summary>
    ''' <param name="ip"></param>
    ''' <param name="port"></param>
    ''' <param name="name"></param>
    ''' <param name="pwd"></param>
    ''' <param name="src"></param>
    Public Sub update(ip As String, port As Integer, name As String, pwd As String, src As String)
        ' Only the stored fields change and nothing reconnects; the new values are used by the
        ' next InitMqtt, which the timer runs only while the client is disconnected.
        Try
            _src = src
            _ip = ip
            _port = port
            _name = name
            _pwd = pwd
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} mqttupdate")
        End Try
    End Sub
    Public Sub New(ip As String, port As Integer, name As String, pwd As String, topicList As List(Of String), src As String, Optional clientId As String = Nothing, Optional ver As Formatter.MqttProtocolVersion = MqttProtocolVersion.V311)
        Try
            _src = src
            _ip = ip
            _port = port
            _name = name
            _pwd = pwd
            ' The caller's list is shared, not copied, so later changes to it affect the next
            ' subscription in ConnectedHandler.
            _topicList = topicList
            _ver = ver
            If clientId IsNot Nothing Then _clientID = clientId
            log = New Diagnostics.Logger.MqttNetEventLogger(src)
            ' The connection is started off the calling thread, so the constructor returns before
            ' connecting and IsConnected stays False until the connect completes.
            ThreadPool.QueueUserWorkItem(Sub() InitMqtt())
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} mqttNew")
        End Try
    End Sub
    '启用mqtt日志
    Sub EnableMqttLog()
    End Sub
    '关闭mqtt日志
    Sub DisableMqttLog()
    End Sub
    '消息到来事件
    Sub ApplicationMessageReceivedHandler(e As MQTTnet.MqttApplicationMessageReceivedEventArgs)
        Try
            Dim msgStr As String = e.ApplicationMessage.ConvertPayloadToString
            '兼容依序列化的字符串
            If msgStr.StartsWith("""") Then
                msgStr = jsHelper.JsDeserialize(Of String)(msgStr)
                e.ApplicationMessage.Payload = Encoding.UTF8.GetBytes(msgStr)
            End If
            RaiseEvent OnMessageArr(Me, e.ApplicationMessage.Topic, e)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} ApplicationMessageReceivedHandler")
        End Try
    End Sub
    '连接丢失事件  
    Sub DisconnectedHandlerAsync(eventArgs As MqttClientDisconnectedEventArgs)
        Try
            ' Clearing the flag lets the next timer tick start a new connection attempt.
            isIniting = False
            Dim errStr As String = ""
            If eventArgs.Exception IsNot Nothing Then errStr = eventArgs.Exception.Message
            If eventArgs.ConnectResult IsNot Nothing Then
                ClassMyLog.WriteEntry($"{_src} 与MQTT服务器断开连接，结果:{eventArgs.ConnectResult.ResultCode}原因:{errStr},-----无,ReasonCode:{eventArgs.Reason},ClientWasConnected:{eventArgs.ClientWasConnected}")
            Else
                ClassMyLog.WriteEntry($"{_src} 与MQTT服务器断开连接，结果:原因:{errStr},-----无,ReasonCode:{eventArgs.Reason},ClientWasConnected:{eventArgs.ClientWasConnected}")
            End If
            RaiseEvent ConnectState(EnumConnectState.已断开)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} DisconnectedHandlerAsync")
        End Try

    End Sub
    Sub SendToServerBase(sd As String, topic As String, cmdType As String, writeSrc As String, isWriteLog As Boolean)
        ' Encodes as UTF-8 and forwards to the byte overload, so an empty string is dropped there
        ' without logging.
        Dim sendByte() As Byte = Encoding.UTF8.GetBytes(sd)
        SendToServerBase(sendByte, topic, cmdType, writeSrc, isWriteLog)
    End Sub
    '底层日志
    Private Sub log_LogMessagePublished(sender As Object, e As Diagnostics.Logger.MqttNetLogMessagePublishedEventArgs) Handles log.LogMessagePublished
        ClassMyLog.WriteEntry($"{_src} {e.LogMessage.Level}-{e.LogMessage.LogId}-{e.LogMessage.Message}-{e.LogMessage.Source}")
    End Sub

    ''' <summary>
    ''' Only the connection is closed. checkTimer keeps running, and its handler calls InitMqtt
    ''' whenever IsConnected is False. As an Async Sub, this method cannot be awaited by callers.
    ''' </summary>
    Public Async Sub [Stop]()
        Try
            If mqttClient IsNot Nothing Then
                If mqttClient.IsConnected Then
                    Await mqttClient.DisconnectAsync(New MqttClientDisconnectOptions)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} mqttNet_ Stop")
        End Try
    End Sub
    '创建客户端
    Public Async Function InitMqtt() As Task
        Try
            ' Guard against starting a second attempt while one is pending.
            If isIniting Then Return
            isIniting = True
            RaiseEvent ReInit(_name, _pwd)
            '开始检查定时器
            With checkTimer
                ' The interval is 30000 ms, or 30 seconds. Calling Start on a timer that is
                ' already running leaves it running.
                .Interval = 30000
                .Start()
            End With
            ' The options use a clean session, a 30-second communication timeout, a 10-second
            ' keep-alive, a 65536-byte maximum packet size and the stored protocol version.
            Dim options As MQTTnet.Client.Options.IMqttClientOptions = clientOptions.WithCleanSession(True).WithClientId(_clientID).WithCommunicationTimeout(New TimeSpan(0, 0, 30)).WithCredentials(_name, _pwd).WithKeepAlivePeriod(New TimeSpan(0, 0, 10)).WithProtocolVersion(_ver).WithMaximumPacketSize(65536).WithTcpServer(_ip, _port).Build
            '需要先dispose之前的client，不然mqnetn内部的timer还会继续执行重连，可能会出现clientId重复的情况
            If mqttClient IsNot Nothing Then
                Try
                    mqttClient.Dispose()
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, $"InitMqtt_ dispose")
                End Try
            End If
            ' Passing log routes the library's own log messages to log_LogMessagePublished.
            mqttClient = MqttFactory.CreateMqttClient(log)
            With mqttClient
                ' The handlers are attached before ConnectAsync, so the subscription in
                ' ConnectedHandler also runs on the first connect.
                .ApplicationMessageReceivedHandler = New MqttApplicationMessageReceivedHandlerDelegate(AddressOf ApplicationMessageReceivedHandler)
                .ConnectedHandler = New MqttClientConnectedHandlerDelegate(AddressOf ConnectedHandler)
                .DisconnectedHandler = New MqttClientDisconnectedHandlerDelegate(AddressOf DisconnectedHandlerAsync)
                ' A failed connect throws into the Catch below, which clears isIniting so the next
                ' timer tick can retry.
                Dim eventArg = Await .ConnectAsync(options)
                ClassMyLog.WriteEntry($"{_src} mqtt连接结果{eventArg.ResultCode}")
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} InitMqtt")
            isIniting = False
        End Try

    End Function
    '链接已建立事件
    Public Async Sub ConnectedHandler(eventArgs As MQTTnet.Client.Connecting.MqttClientConnectedEventArgs)
        Try
            isIniting = False
            ClassMyLog.WriteEntry($"{_src} ###已连接到服务器###")
            ' With an empty topic list, no subscribe request is sent, but the connected state is
            ' still raised.
            If _topicList.Count > 0 Then
                Dim topicFilters As New MQTTnet.Client.Subscribing.MqttClientSubscribeOptions()
                With topicFilters
                    For Each item In _topicList
                        .TopicFilters.Add(New MqttTopicFilter() With {
                            .Topic = item,
                            .QualityOfServiceLevel = MqttQualityOfServiceLevel.ExactlyOnce
                        })
                    Next
                End With
                Dim sr As MQTTnet.Client.Subscribing.MqttClientSubscribeResult = Await mqttClient.SubscribeAsync(topicFilters)
                ' Each filter's result code is only logged; a rejected subscription does not stop
                ' the connected state from being raised.
                For Each item In sr.Items
                    ClassMyLog.WriteEntry($"{_src} {item.TopicFilter.Topic}订阅结果{item.ResultCode}")
                Next
            End If
            RaiseEvent ConnectState(EnumConnectState.已连接)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} ConnectedHandler")
        End Try
    End Sub

    '定时器检查连接
    Private Async Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            ' InitMqtt is awaited here, so exceptions it raises before its own Catch are logged by
            ' this handler.
            If IsConnected Then Return
            Await InitMqtt()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src} checkTimer_Elapsed")
        End Try
    End Sub
    '发送消息到enterservice
    Public Async Sub SendToServerBase(Of T)(sd As T, topic As String, cmdType As String, writeSrc As String, isWriteLog As Boolean)
        Try
            ' If called before InitMqtt has created the client, this throws and the Catch logs it.
            If mqttClient.IsConnected Then
                If topic Is Nothing OrElse topic.Length = 0 Then
                    ClassMyLog.WriteEntry($"{_src} 发送topic不能为空,{topic}，{writeSrc}")
                    Return
                End If
                ' A default CancellationToken is never cancelled, so the publish runs until the
                ' library completes or fails it.
                Dim ct As New System.Threading.CancellationToken
                Dim Message As New MqttApplicationMessageBuilder
                With Message
                    .WithTopic(topic)
                    ' The object is serialized with JsSerializeShared for the payload, and
                    ' serialized again for each log line below.
                    Dim sdStr As String = ClassJSONHelper.JsSerializeShared(sd)
                    .WithPayload(sdStr)
                    .WithAtMostOnceQoS()
                    .WithContentType(cmdType)
                End With
                Dim result As MqttClientPublishResult = Await mqttClient.PublishAsync(Message.Build(), ct)
                Select Case result.ReasonCode
                    Case MQTTnet.Client.Publishing.MqttClientPublishReasonCode.Success
                        If isWriteLog Then ClassMyLog.WriteEntry($"{_src}:mqtt发送成功,{writeSrc},{topic},{ClassJSONHelper.JsSerializeShared(sd)}")
                    Case Else
                        ClassMyLog.WriteEntry($"{_src}:mqtt发送失败,原因:{result.ReasonCode},{writeSrc},{topic},{ClassJSONHelper.JsSerializeShared(sd)}")
                End Select
            Else
                ClassMyLog.WriteEntry($"{_src}:mqtt未连接")
                EnableMqttLog()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src}:SendToServerBase")
        End Try
    End Sub

    Public Async Sub SendToServerBase(sendBytes() As Byte, topic As String, cmdType As String, writeSrc As String, isWriteLog As Boolean)
        Try
            ' A null or empty payload returns without publishing or logging.
            If sendBytes Is Nothing OrElse sendBytes.Length = 0 Then Return
            If mqttClient.IsConnected Then
                If topic Is Nothing OrElse topic.Length = 0 Then
                    ClassMyLog.WriteEntry($"{_src} 发送topic不能为空,{topic}，{writeSrc}")
                    Return
                End If
                Dim ct As New System.Threading.CancellationToken
                Dim Message As New MqttApplicationMessageBuilder
                With Message
                    .WithTopic(topic)
                    .WithPayload(sendBytes)
                    .WithAtMostOnceQoS()
                    .WithContentType(cmdType)
                End With
                Dim result As MqttClientPublishResult = Await mqttClient.PublishAsync(Message.Build(), ct)
                Select Case result.ReasonCode
                    Case MQTTnet.Client.Publishing.MqttClientPublishReasonCode.Success
                        ' The success entry records only the payload length, not its content.
                        If isWriteLog Then ClassMyLog.WriteEntry($"{_src}:mqtt发送成功,{writeSrc},{topic},{sendBytes.Length}")
                    Case Else
                        ClassMyLog.WriteEntry($"{_src}:mqtt发送失败,原因:{result.ReasonCode},{writeSrc},{topic},{sendBytes.Length}")
                End Select
            Else
                ClassMyLog.WriteEntry($"{_src}:mqtt未连接")
                EnableMqttLog()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, $"{_src}:SendToServerBase")
        End Try
    End Sub
End Class
