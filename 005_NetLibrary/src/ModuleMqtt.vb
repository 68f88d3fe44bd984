' Collects the MQTT topic names used across the system, helpers that slice a topic into its
' slash-separated levels, and publish wrappers built on MQTTnet. The three publish functions
' differ only in payload: an object serialized to JSON, a string sent as is, or raw bytes. Each
' publishes at QoS 0 with cmdType as the content type, and each turns any exception into a log
' entry and a Nothing result. GetSignStrBetween relies on FindSignByCount to locate separators, so
' both share its position convention.
Imports MQTTnet
Imports MQTTnet.Client
Imports MQTTnet.Client.Publishing
Imports CommonDll
Imports CommonDll.ClassJSONHelper

Public Module ModuleMqtt
    ''' <summary>
    ''' Byte-backed, so values stay within 0 to 255; the last member is 99, apart from the
    ''' consecutive 0 to 3.
    ''' </summary>
    Enum EnumClientLoginType As Byte
        用户名登陆 = 0
        终端号登陆 = 1
        接口登陆 = 2
        出租车乘客端登录 = 3
        所有 = 99
    End Enum

    ''' <summary>
    ''' Each name has slash-separated levels; for example GetSignStrBetween(topicGateUpData, "/", 1,
    ''' 2) finds separators at 8 and 13 and returns "gate".
    ''' </summary>
    Public Const topicAVUpData As String = "pelnera/av/up/data"
    Public Const topicExternalUpAlert As String = "pelnera/external/up/alert"
    Public Const topicExternalUpData As String = "pelnera/external/up/data"
    Public Const topicSubCenterUpAlert As String = "pelnera/subcenter/up/alert"
    Public Const topicSubCenterUpData As String = "pelnera/subcenter/up/data"
    Public Const topicGateUpData As String = "pelnera/gate/up/data"
    Public Const topicGateUpAlert As String = "pelnera/gate/up/alert"
    Public Const topicUserDownCmd As String = "pelnera/user/down/cmd"
    Public Const topicSystemUserLogin As String = "pelnera/system/user/login"
    Public Const topicSystemUserLogout As String = "pelnera/system/user/logout"
    Public Const topicSystemDownCmd As String = "pelnera/system/down/cmd"
    Public Const topicGateUpCmd As String = "pelnera/gate/up/cmd"
    Public Const topicGateUpOCData As String = "pelnera/gate/up/ocdata"
    Public Const topicGateUpOCDataReport As String = "pelnera/gate/up/ocdatareport"
    Public Const topicGateUpImage As String = "pelnera/gate/up/image"
    Public Const topicWebserviceInfochangeInfo As String = "pelnera/ws/info/change"
    Public Const topicAddrUpInfo As String = "pelnera/addr/up/info"
    Public Const topicAddrDownInfo As String = "pelnera/addr/down/info"

    ''' <summary>
    ''' The "position" root parallels the "pelnera" topics above; a filter written for one root does
    ''' not match topics under the other.
    ''' </summary>
    Public Const positionTopicGateUpData As String = "position/gate/up/data"
    Public Const positionTopicGateUpAlert As String = "position/gate/up/alert"

    Public Const positionTopicUserDownCmd As String = "position/user/down/cmd"
    Public Const positionTopicUserDownMsg As String = "position/user/down/msg"
    Public Const positionTopicSystemUserLogin As String = "position/system/user/login"
    Public Const positionTopicSystemUserLogout As String = "position/system/user/logout"
    Public Const positionTopicSystemDownCmd As String = "position/system/down/cmd"
    Public Const positionTopicGateUpCmd As String = "position/gate/up/cmd"
    Public Const positionTopicWebserviceInfochangeInfo As String = "position/ws/info/change"
    Public Const positionTopicAddrUpInfo As String = "position/addr/up/info"
    Public Const positionTopicAddrDownInfo As String = "position/addr/down/info"
    Public Const topicSubscribeInfo As String = "position/topic/subscribe/info"
    ''' <summary>
    ''' Sits under a system root, so filters written for the pelnera or position roots do not match
    ''' it.
    ''' </summary>
    Public Const clientSubscribeInfo As String = "system/client/subscribe/info"

    '出租车系统发往mqtt
    Public Const positionTaxiSystemUp As String = "position/taxi/system/up"

    '此主题app发往mqtt后，mqtt订阅此主题将收到的信息转发客户的qq主题
    Public Const positionAppUpTaxi As String = "position/app/up/taxi"

    '出租车系统订阅此主题以便获取调度软件发送的指令
    Public Const positionTaxiDownCall As String = "position/taxi/system/down"

    Public Const positionAppUpData As String = "position/app/up/data"
    Public Const positionTopicTransData As String = "position/topic/trans/data"

    ''' <summary>
    ''' Builds a subscription filter for the given topic, which may hold MQTT wildcards, at QoS 0,
    ''' so matching messages are delivered at most once and without acknowledgement.
    ''' </summary>
    Public Function newMqttTopicFilter(topicName As String) As MqttTopicFilter
#Disable Warning BC51000 ' 使用“MqttTopicFilter”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
        Return New MqttTopicFilter() With {.Topic = topicName, .QualityOfServiceLevel = MQTTnet.Protocol.MqttQualityOfServiceLevel.AtMostOnce}
#Enable Warning BC51000 ' 使用“MqttTopicFilter”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the count-th sign, which is also the 0-based index just
    ''' after it. It returns 0 when count is 0 and -1 when the topic has fewer occurrences. With
    ''' "position/gate/up/data" and "/", count 1 gives 9 and count 2 gives 14.
    ''' </summary>
    Public Function FindSignByCount(topic As String, sign As String, count As Integer) As Integer
        Dim i As Integer = 0, j As Integer = 0

        Do While i < count
            Dim index As Integer = topic.IndexOf(sign, j)
            If index = -1 Then Return -1
            ' The search resumes one character after the match, so overlapping occurrences of a
            ' multi-character sign are each counted.
            j = index + 1
            i = i + 1
        Loop
        Return j
    End Function

    ''' <summary>
    ''' Returns the text between the from-th and to-th sign, where a from of 0 means the start of the
    ''' topic. Example: "position/gate/up/data" with from 1 and to 2 gives "gate". Returns "" when
    ''' the topic has too few slashes, so the last segment cannot be reached unless the topic ends
    ''' with "/".
    ''' </summary>
    Public Function GetSignStrBetween(topic As String, sign As String, from As Integer, [to] As Integer) As String
        Dim index1 As Integer = FindSignByCount(topic, sign, from)
        If index1 = -1 Then Return ""
        Dim index2 As Integer = FindSignByCount(topic, sign, [to])
        If index2 = -1 Then Return ""
        ' Mid is 1-based, so index1 + 1 is the first character after the from-th sign, and the
        ' length leaves out the to-th sign itself. For example, from 0 and to 1 on
        ' "position/gate/up/data" give Mid(topic, 1, 8) = "position". from must be below to, since
        ' equal values give a length of -1, which Mid rejects with an ArgumentException.
        Return Mid(topic, index1 + 1, index2 - index1 - 1)
    End Function

    '系统内部调用发送数据，有JSONIgnore标记的不会被发送
    Public Async Function PublishC(Of T)(url As String, mc As MqttClient, cmdType As String, p As T) As Task(Of MqttClientPublishResult)
        Try
            ' A default CancellationToken can never be canceled, so the publish runs until MQTTnet
            ' completes or fails it.
            Dim cancellationToken As New System.Threading.CancellationToken()
#Disable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            Dim pubBuilder As New MqttApplicationMessageBuilder()
#Enable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            With pubBuilder
                .WithTopic(url)
                ' The JSON text becomes the payload; since the Await sits inside Try, a failed
                ' publish is caught as well.
                Dim sendStr As String = JsSerializeShared(p)
                .WithPayload(sendStr)
                .WithAtMostOnceQoS()
                .WithContentType(cmdType)
                Return Await mc.PublishAsync(.Build(), cancellationToken)
            End With
        Catch ex As Exception
            ' Only the message is logged and Nothing is returned, so callers learn of failure from
            ' a Nothing result rather than an exception.
            ClassMyLog.WriteEntry(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends p unchanged as the payload, for text that is already serialized.
    ''' </summary>
    Public Async Function Publish(url As String, mc As MqttClient, cmdType As String, p As String) As Task(Of MqttClientPublishResult)
        Try
            Dim cancellationToken As New System.Threading.CancellationToken()
#Disable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            Dim pubBuilder As New MqttApplicationMessageBuilder()
#Enable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            With pubBuilder
                .WithTopic(url)
                Dim sendStr As String = p
                .WithPayload(sendStr)
                .WithAtMostOnceQoS()
                .WithContentType(cmdType)
                Return Await mc.PublishAsync(.Build(), cancellationToken)
            End With
        Catch ex As Exception
            ClassMyLog.WriteEntry(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The byte payload goes out untouched; the rest matches the string overload.
    ''' </summary>
    Public Async Function Publish(url As String, mc As MqttClient, cmdType As String, p As Byte()) As Task(Of MqttClientPublishResult)
        Try
            Dim cancellationToken As New System.Threading.CancellationToken()
#Disable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            Dim pubBuilder As New MqttApplicationMessageBuilder()
#Enable Warning BC51000 ' 使用“MqttApplicationMessageBuilder”可能导致由于缺少 ObsoleteAttribute 而引入了一个必须封送的构造函数。
            With pubBuilder
                .WithTopic(url)
                .WithPayload(p)
                .WithAtMostOnceQoS()
                .WithContentType(cmdType)
                Return Await mc.PublishAsync(.Build(), cancellationToken)
            End With
        Catch ex As Exception
            ClassMyLog.WriteEntry(ex.Message)
        End Try
        Return Nothing
    End Function
End Module
