Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NetLibrary

''' <summary>
''' ClassMQTTNetClient against Debian's mosquitto broker, started here on a free loopback port.
''' </summary>
Public Class MqttTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a fresh instance for each test, so each test gets its own broker process on its
    ''' own port.
    ''' </summary>
    Private ReadOnly broker As Process
    Private ReadOnly port As Integer

    Public Sub New()
        ' The constructor waits until the port accepts TCP before returning, so no client connects
        ' before the broker is up.
        port = TestServers.FreePort()
        broker = Process.Start(New ProcessStartInfo("/usr/sbin/mosquitto", $"-p {port}") With {.UseShellExecute = False, .RedirectStandardError = True})
        TestServers.WaitForPort(port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' BrokerGoneReportsDisconnected has already killed the broker, hence the HasExited check
        ' before Kill.
        If Not broker.HasExited Then broker.Kill()
        broker.Dispose()
    End Sub

    <Fact>
    Public Sub ClientSubscribesPublishesAndReceivesItsTopic()
        Dim topic As String = "position/user/test/data"
        Dim connected As New ManualResetEventSlim
        Dim received As New ManualResetEventSlim
        Dim gotTopic As String = Nothing, gotPayload As String = Nothing
        Dim client As New ClassMQTTNetClient("127.0.0.1", port, "test", "pwd", New List(Of String) From {topic}, "test")
        ' ConnectState is raised off the test thread. The event lets the test block until 已连接
        ' arrives, for at most 10 s.
        AddHandler client.ConnectState, Sub(s) If s = EnumConnectState.已连接 Then connected.Set()
        AddHandler client.OnMessageArr, Sub(sender, t, e)
                                            gotTopic = t
                                            gotPayload = Text.Encoding.UTF8.GetString(e.ApplicationMessage.Payload)
                                            received.Set()
                                        End Sub
        Assert.True(connected.Wait(10000), "not connected")
        Assert.True(client.IsConnected)
        ' The subscription is acknowledged before ConnectState is raised, so this publish comes back.
        client.SendToServerBase("你好 mqtt", topic, "cmd", "test", False)
        ' The client is subscribed to the same topic it publishes on, so the broker sends the
        ' message back to it.
        Assert.True(received.Wait(10000), "nothing received")
        Assert.Equal(topic, gotTopic)
        Assert.Equal("你好 mqtt", gotPayload)
        client.Stop()
    End Sub

    <Fact>
    Public Sub AJsonStringPayloadReachesTheSubscriberUnwrapped()
        Dim topic As String = "position/user/test/cmd"
        Dim connected As New ManualResetEventSlim
        Dim received As New ManualResetEventSlim
        Dim gotPayload As String = Nothing
        Dim client As New ClassMQTTNetClient("127.0.0.1", port, "test", "pwd", New List(Of String) From {topic}, "test")
        AddHandler client.ConnectState, Sub(s) If s = EnumConnectState.已连接 Then connected.Set()
        AddHandler client.OnMessageArr, Sub(sender, t, e)
                                            gotPayload = Text.Encoding.UTF8.GetString(e.ApplicationMessage.Payload)
                                            received.Set()
                                        End Sub
        Assert.True(connected.Wait(10000), "not connected")
        ' Sent as a JSON string, so the payload on the wire is "{\"a\":1}" in quotes.
        client.SendToServerBase(Of String)("{""a"":1}", topic, "cmd", "test", False)
        Assert.True(received.Wait(10000), "nothing received")
        ' The handler gets the original text {"a":1}, without the JSON string quoting that went
        ' over the wire.
        Assert.Equal("{""a"":1}", gotPayload)
        client.Stop()
    End Sub

    <Fact>
    Public Sub BrokerGoneReportsDisconnected()
        Dim connected As New ManualResetEventSlim
        Dim lost As New ManualResetEventSlim
        ' The client has an empty user name and password and no topics; only the connection
        ' matters here.
        Dim client As New ClassMQTTNetClient("127.0.0.1", port, "", "", New List(Of String), "test")
        AddHandler client.ConnectState, Sub(s)
                                            If s = EnumConnectState.已连接 Then connected.Set()
                                            If s = EnumConnectState.已断开 Then lost.Set()
                                        End Sub
        Assert.True(connected.Wait(10000), "not connected")
        ' Killing the broker drops the TCP link. The client must raise 已断开 within 10 s and report
        ' IsConnected as False afterwards.
        broker.Kill()
        Assert.True(lost.Wait(10000), "loss not reported")
        Assert.False(client.IsConnected)
    End Sub
End Class
