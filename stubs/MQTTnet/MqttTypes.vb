' Stand-in for MQTTnet 3.x (only 5.x, for .NET 8, is served): the messages, builders, options,
' results, handler delegates and logger that NetLibrary's ClassMQTTNetClient and ModuleMqtt and
' Pelnera's FrmMain use, under the same namespaces. The protocol itself is in MqttClient.vb.

Namespace MQTTnet.Formatter
    Public Enum MqttProtocolVersion
        Unknown = 0
        V310 = 3
        V311 = 4
        V500 = 5
    End Enum
End Namespace

Namespace MQTTnet.Protocol
    Public Enum MqttQualityOfServiceLevel
        AtMostOnce = 0
        AtLeastOnce = 1
        ExactlyOnce = 2
    End Enum
End Namespace

Namespace MQTTnet
    Public Class MqttApplicationMessage
        Public Property Topic As String
        Public Property Payload As Byte()
        Public Property QualityOfServiceLevel As Protocol.MqttQualityOfServiceLevel
        Public Property Retain As Boolean
        ''' <summary>
        ''' An MQTT 5 property: kept on the message, not sent over MQTT 3.1.1.
        ''' </summary>
        Public Property ContentType As String
    End Class

    Public Module MqttApplicationMessageExtensions
        <Runtime.CompilerServices.Extension()>
        Public Function ConvertPayloadToString(message As MqttApplicationMessage) As String
            If message.Payload Is Nothing Then Return Nothing
            Return Text.Encoding.UTF8.GetString(message.Payload)
        End Function
    End Module

    Public Class MqttApplicationMessageBuilder
        Private ReadOnly message As New MqttApplicationMessage With {.Payload = New Byte() {}}

        Public Function WithTopic(topic As String) As MqttApplicationMessageBuilder
            message.Topic = topic
            Return Me
        End Function

        Public Function WithPayload(payload As Byte()) As MqttApplicationMessageBuilder
            message.Payload = If(payload, New Byte() {})
            Return Me
        End Function

        Public Function WithPayload(payload As String) As MqttApplicationMessageBuilder
            message.Payload = Text.Encoding.UTF8.GetBytes(If(payload, ""))
            Return Me
        End Function

        Public Function WithAtMostOnceQoS() As MqttApplicationMessageBuilder
            message.QualityOfServiceLevel = Protocol.MqttQualityOfServiceLevel.AtMostOnce
            Return Me
        End Function

        Public Function WithContentType(contentType As String) As MqttApplicationMessageBuilder
            message.ContentType = contentType
            Return Me
        End Function

        Public Function Build() As MqttApplicationMessage
            If String.IsNullOrEmpty(message.Topic) Then Throw New InvalidOperationException("Topic is not set.")
            Return New MqttApplicationMessage With {.Topic = message.Topic, .Payload = message.Payload, .QualityOfServiceLevel = message.QualityOfServiceLevel, .Retain = message.Retain, .ContentType = message.ContentType}
        End Function
    End Class

    Public Class MqttTopicFilter
        Public Property Topic As String
        Public Property QualityOfServiceLevel As Protocol.MqttQualityOfServiceLevel
    End Class

    Public Class MqttApplicationMessageReceivedEventArgs
        Public Sub New(clientId As String, applicationMessage As MqttApplicationMessage)
            Me.ClientId = clientId
            Me.ApplicationMessage = applicationMessage
        End Sub
        Public ReadOnly Property ClientId As String
        Public ReadOnly Property ApplicationMessage As MqttApplicationMessage
    End Class

    Public Class MqttFactory
        Public Function CreateMqttClient(logger As Diagnostics.Logger.MqttNetEventLogger) As Client.MqttClient
            Return New Client.MqttClient(logger)
        End Function
    End Class
End Namespace

Namespace MQTTnet.Diagnostics.Logger
    Public Enum MqttNetLogLevel
        Verbose
        Info
        Warning
        [Error]
    End Enum

    Public Class MqttNetLogMessage
        Public Property LogId As String
        Public Property Timestamp As DateTime
        Public Property Level As MqttNetLogLevel
        Public Property Source As String
        Public Property Message As String
        Public Property Exception As Exception
    End Class

    Public Class MqttNetLogMessagePublishedEventArgs
        Inherits EventArgs
        Public Sub New(logMessage As MqttNetLogMessage)
            Me.LogMessage = logMessage
        End Sub
        Public ReadOnly Property LogMessage As MqttNetLogMessage
    End Class

    Public Class MqttNetEventLogger
        Public Event LogMessagePublished As EventHandler(Of MqttNetLogMessagePublishedEventArgs)
        Private ReadOnly logId As String

        Public Sub New(Optional logId As String = Nothing)
            Me.logId = logId
        End Sub

        Friend Sub Publish(level As MqttNetLogLevel, source As String, message As String, exception As Exception)
            RaiseEvent LogMessagePublished(Me, New MqttNetLogMessagePublishedEventArgs(New MqttNetLogMessage With {
                .LogId = logId, .Timestamp = DateTime.UtcNow, .Level = level, .Source = source, .Message = message, .Exception = exception}))
        End Sub
    End Class
End Namespace

Namespace MQTTnet.Client.Options
    Public Interface IMqttClientOptions
        ReadOnly Property ClientId As String
        ReadOnly Property CleanSession As Boolean
        ReadOnly Property UserName As String
        ReadOnly Property Password As String
        ReadOnly Property KeepAlivePeriod As TimeSpan
        ReadOnly Property CommunicationTimeout As TimeSpan
        ReadOnly Property ProtocolVersion As Formatter.MqttProtocolVersion
        ''' <summary>
        ''' An MQTT 5 setting: kept, not sent over MQTT 3.1.1.
        ''' </summary>
        ReadOnly Property MaximumPacketSize As UInteger
        ReadOnly Property Server As String
        ReadOnly Property Port As Integer
    End Interface

    Public Class MqttClientOptions
        Implements IMqttClientOptions
        Public Property ClientId As String = Guid.NewGuid.ToString("N") Implements IMqttClientOptions.ClientId
        Public Property CleanSession As Boolean = True Implements IMqttClientOptions.CleanSession
        Public Property UserName As String Implements IMqttClientOptions.UserName
        Public Property Password As String Implements IMqttClientOptions.Password
        Public Property KeepAlivePeriod As TimeSpan = TimeSpan.FromSeconds(15) Implements IMqttClientOptions.KeepAlivePeriod
        Public Property CommunicationTimeout As TimeSpan = TimeSpan.FromSeconds(10) Implements IMqttClientOptions.CommunicationTimeout
        Public Property ProtocolVersion As Formatter.MqttProtocolVersion = Formatter.MqttProtocolVersion.V311 Implements IMqttClientOptions.ProtocolVersion
        Public Property MaximumPacketSize As UInteger Implements IMqttClientOptions.MaximumPacketSize
        Public Property Server As String Implements IMqttClientOptions.Server
        Public Property Port As Integer = 1883 Implements IMqttClientOptions.Port

        Friend Function Copy() As MqttClientOptions
            Return CType(MemberwiseClone(), MqttClientOptions)
        End Function
    End Class

    Public Class MqttClientOptionsBuilder
        Private ReadOnly options As New MqttClientOptions

        Public Function WithCleanSession(Optional value As Boolean = True) As MqttClientOptionsBuilder
            options.CleanSession = value
            Return Me
        End Function

        Public Function WithClientId(value As String) As MqttClientOptionsBuilder
            options.ClientId = value
            Return Me
        End Function

        Public Function WithCommunicationTimeout(value As TimeSpan) As MqttClientOptionsBuilder
            options.CommunicationTimeout = value
            Return Me
        End Function

        Public Function WithCredentials(username As String, Optional password As String = Nothing) As MqttClientOptionsBuilder
            options.UserName = username
            options.Password = password
            Return Me
        End Function

        Public Function WithKeepAlivePeriod(value As TimeSpan) As MqttClientOptionsBuilder
            options.KeepAlivePeriod = value
            Return Me
        End Function

        Public Function WithProtocolVersion(value As Formatter.MqttProtocolVersion) As MqttClientOptionsBuilder
            options.ProtocolVersion = value
            Return Me
        End Function

        Public Function WithMaximumPacketSize(value As UInteger) As MqttClientOptionsBuilder
            options.MaximumPacketSize = value
            Return Me
        End Function

        Public Function WithTcpServer(server As String, Optional port As Integer = 1883) As MqttClientOptionsBuilder
            options.Server = server
            options.Port = port
            Return Me
        End Function

        Public Function Build() As IMqttClientOptions
            If String.IsNullOrEmpty(options.Server) Then Throw New InvalidOperationException("A server must be set.")
            Return options.Copy()
        End Function
    End Class
End Namespace

Namespace MQTTnet.Client.Connecting
    ''' <summary>
    ''' MQTT 3.1.1 CONNACK return codes 1 to 5 map to the MQTT 5 names, as MQTTnet reports them.
    ''' </summary>
    Public Enum MqttClientConnectResultCode
        Success = 0
        UnspecifiedError = 128
        UnsupportedProtocolVersion = 132
        ClientIdentifierNotValid = 133
        BadUserNameOrPassword = 134
        NotAuthorized = 135
        ServerUnavailable = 136
    End Enum

    Public Class MqttClientAuthenticateResult
        Public Property ResultCode As MqttClientConnectResultCode
        Public Property IsSessionPresent As Boolean
    End Class

    Public Class MqttClientConnectedEventArgs
        Inherits EventArgs
        Public Sub New(authenticateResult As MqttClientAuthenticateResult)
            Me.AuthenticateResult = authenticateResult
        End Sub
        Public ReadOnly Property AuthenticateResult As MqttClientAuthenticateResult
    End Class

    ''' <summary>
    ''' This stub takes only an Action. MQTTnet 3.x also has a constructor taking a Func that
    ''' returns a Task, and the other two handler delegates below have the same limit here.
    ''' </summary>
    Public Class MqttClientConnectedHandlerDelegate
        Private ReadOnly handler As Action(Of MqttClientConnectedEventArgs)
        Public Sub New(handler As Action(Of MqttClientConnectedEventArgs))
            Me.handler = handler
        End Sub
        Friend Sub Invoke(e As MqttClientConnectedEventArgs)
            handler(e)
        End Sub
    End Class
End Namespace

Namespace MQTTnet.Client.Disconnecting
    ''' <summary>
    ''' Only these two reasons exist in this stub. MQTTnet 3.x's enum also lists the MQTT 5
    ''' disconnect reason codes.
    ''' </summary>
    Public Enum MqttClientDisconnectReason
        NormalDisconnection = 0
        UnspecifiedError = 128
    End Enum

    Public Class MqttClientDisconnectOptions
        Public Property ReasonCode As MqttClientDisconnectReason = MqttClientDisconnectReason.NormalDisconnection
    End Class

    Public Class MqttClientDisconnectedEventArgs
        Inherits EventArgs
        Public Sub New(clientWasConnected As Boolean, exception As Exception, connectResult As Connecting.MqttClientAuthenticateResult, reason As MqttClientDisconnectReason)
            Me.ClientWasConnected = clientWasConnected
            Me.Exception = exception
            Me.ConnectResult = connectResult
            Me.Reason = reason
        End Sub
        Public ReadOnly Property ClientWasConnected As Boolean
        Public ReadOnly Property Exception As Exception
        Public ReadOnly Property ConnectResult As Connecting.MqttClientAuthenticateResult
        Public ReadOnly Property Reason As MqttClientDisconnectReason
    End Class

    Public Class MqttClientDisconnectedHandlerDelegate
        Private ReadOnly handler As Action(Of MqttClientDisconnectedEventArgs)
        Public Sub New(handler As Action(Of MqttClientDisconnectedEventArgs))
            Me.handler = handler
        End Sub
        Friend Sub Invoke(e As MqttClientDisconnectedEventArgs)
            handler(e)
        End Sub
    End Class
End Namespace

Namespace MQTTnet.Client.Receiving
    Public Class MqttApplicationMessageReceivedHandlerDelegate
        Private ReadOnly handler As Action(Of MqttApplicationMessageReceivedEventArgs)
        Public Sub New(handler As Action(Of MqttApplicationMessageReceivedEventArgs))
            Me.handler = handler
        End Sub
        Friend Sub Invoke(e As MqttApplicationMessageReceivedEventArgs)
            handler(e)
        End Sub
    End Class
End Namespace

Namespace MQTTnet.Client.Subscribing
    ''' <summary>
    ''' Only the three granted codes and 128 exist here, and MqttClient maps any SUBACK byte above 2
    ''' to UnspecifiedError. MQTTnet's enum also holds the MQTT 5 SUBACK reason codes.
    ''' </summary>
    Public Enum MqttClientSubscribeResultCode
        GrantedQoS0 = 0
        GrantedQoS1 = 1
        GrantedQoS2 = 2
        UnspecifiedError = 128
    End Enum

    Public Class MqttClientSubscribeOptions
        Public Property TopicFilters As New List(Of MqttTopicFilter)
    End Class

    Public Class MqttClientSubscribeResultItem
        Public Sub New(topicFilter As MqttTopicFilter, resultCode As MqttClientSubscribeResultCode)
            Me.TopicFilter = topicFilter
            Me.ResultCode = resultCode
        End Sub
        Public ReadOnly Property TopicFilter As MqttTopicFilter
        Public ReadOnly Property ResultCode As MqttClientSubscribeResultCode
    End Class

    Public Class MqttClientSubscribeResult
        Public ReadOnly Property Items As New List(Of MqttClientSubscribeResultItem)
    End Class
End Namespace

Namespace MQTTnet.Client.Publishing
    ''' <summary>
    ''' MQTTnet's enum also carries the MQTT 5 PUBACK reason codes. This stub only ever reports
    ''' Success.
    ''' </summary>
    Public Enum MqttClientPublishReasonCode
        Success = 0
        UnspecifiedError = 128
    End Enum

    Public Class MqttClientPublishResult
        Public Property ReasonCode As MqttClientPublishReasonCode
    End Class
End Namespace

Namespace MQTTnet.Packets
    ''' <summary>
    ''' MQTT control packet types (the high nibble of the fixed header).
    ''' </summary>
    Public Enum MqttControlPacketType As Byte
        Connect = 1
        ConnAck = 2
        Publish = 3
        PubAck = 4
        PubRec = 5
        PubRel = 6
        PubComp = 7
        Subscribe = 8
        SubAck = 9
        PingReq = 12
        PingResp = 13
        Disconnect = 14
    End Enum
End Namespace
