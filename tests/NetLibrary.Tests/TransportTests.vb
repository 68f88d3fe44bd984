Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NetLibrary

''' <summary>
''' ClassTcpServer with ClassTcpClient and ClassTcpClientAsync over loopback, the replies going back
''' through the server's TITCP, received bytes cut into packets by ClassBatchEntirePacket; and UDP.
''' </summary>
Public Class TransportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets a fresh server on its own free
    ''' port.
    ''' </summary>
    Private ReadOnly server As New ClassTcpServer
    Private ReadOnly port As Integer = TestServers.FreePort()
    ''' <summary>
    ''' The server's DataArrival handler adds every received buffer here, so the test thread can
    ''' wait for one with a timeout.
    ''' </summary>
    Private ReadOnly serverReceived As New BlockingCollection(Of Byte())

    Public Sub New()
        ' The server echoes what it gets, back through the client's TITCP.
        AddHandler server.DataArrival, Sub(sender, state, data)
                                           serverReceived.Add(data)
                                           state.Itcp.Send(data)
                                       End Sub
        server.Listen(port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Close()
    End Sub

    ''' <summary>
    ''' Frame wraps a body in the start flag &amp;H7E and the end flag &amp;H7F that the
    ''' ClassBatchEntirePacket below is built with. For example, Frame(&amp;H10, &amp;H11) gives 7E
    ''' 10 11 7F.
    ''' </summary>
    Private Shared Function Frame(ParamArray body As Byte()) As Byte()
        Return New Byte() {&H7E}.Concat(body).Concat(New Byte() {&H7F}).ToArray()
    End Function

    <Fact>
    Public Sub TcpClientTalksToServerAndFramesTheReply()
        Dim client As New ClassTcpClient
        Dim connected As New ManualResetEventSlim
        Dim packets As New BlockingCollection(Of Byte())
        Dim batch As New ClassBatchEntirePacket(New Byte() {&H7E}, New Byte() {&H7F})
        AddHandler batch.RecEntirePacket, Sub(sender, p) packets.Add(p)
        AddHandler client.ConnectedState, Sub(sender, st) If st.SocketConnState = EnumConnectState.已连接 Then connected.Set()
        ' Each chunk the client receives goes to the batcher, which raises RecEntirePacket for
        ' each complete start-to-end packet.
        AddHandler client.DataArrival, Sub(sender, st, data) batch.BatchEntirePacket(data)
        client.Connect("127.0.0.1", port)
        Assert.True(connected.Wait(5000), "not connected")

        ' Noise, two packets and a tail that has no end flag: two packets come out.
        Dim sent As Byte() = New Byte() {1, 2}.Concat(Frame(&H10, &H11)).Concat(Frame(&H20)).Concat(New Byte() {&H7E, 5}).ToArray()
        ' This is eleven bytes: 1, 2, then 7E 10 11 7F, then 7E 20 7F, then 7E 05. The leading
        ' noise and the tail without an end flag yield no packet.
        client.Send(sent)
        Dim got As Byte() = Nothing
        ' The test expects the server to get all eleven bytes in a single DataArrival call.
        Assert.True(serverReceived.TryTake(got, 5000))
        Assert.Equal(sent, got)
        Dim p1 As Byte() = Nothing, p2 As Byte() = Nothing
        Assert.True(packets.TryTake(p1, 5000))
        Assert.True(packets.TryTake(p2, 5000))
        Assert.Equal(Frame(&H10, &H11), p1)
        Assert.Equal(Frame(&H20), p2)
        ' While this client is connected, the server holds exactly one client.
        Assert.Single(server.GetTcpClients())
        client.CloseConnect(False)
        client.Dispose()
    End Sub

    <Fact>
    Public Sub AsyncClientResolvesAHostNameAndGetsTheEcho()
        Dim client As New ClassTcpClientAsync(0)
        Dim connected As New ManualResetEventSlim
        Dim received As New BlockingCollection(Of Byte())
        AddHandler client.ConnectedState, Sub(sender, st) If st.SocketConnState = EnumConnectState.已连接 Then connected.Set()
        AddHandler client.DataArrival, Sub(sender, st, data) received.Add(data)
        ' "localhost" is a host name, not an address, so Connect has to resolve it.
        client.Connect("localhost", port)
        Assert.True(connected.Wait(5000), "not connected")
        ' The echo, decoded as UTF-8, must give back the Chinese text unchanged.
        client.SendUtf8("定位 ok")
        Dim got As Byte() = Nothing
        Assert.True(received.TryTake(got, 5000))
        Assert.Equal("定位 ok", Text.Encoding.UTF8.GetString(got))
        client.Dispose()
    End Sub

    <Fact>
    Public Sub ServerReportsAClientThatLeaves()
        Dim gone As New ManualResetEventSlim
        AddHandler server.ConnectedState, Sub(sender, st) If st.SocketConnState = EnumConnectState.已断开 Then gone.Set()
        Using raw As New TcpClient("127.0.0.1", port)
            raw.GetStream().Write(New Byte() {1}, 0, 1)
            ' Passing Nothing discards the taken buffer; it only matters that the server saw the
            ' connection before the client leaves.
            Assert.True(serverReceived.TryTake(Nothing, 5000))
        End Using
        ' Disposing the raw client closes its socket. The server must raise 已断开 and drop the
        ' client from GetTcpClients.
        Assert.True(gone.Wait(5000), "disconnect not reported")
        Assert.Empty(server.GetTcpClients())
    End Sub

    <Fact>
    Public Sub ServerListensThroughListenBindAndStaysClosedAfterClose()
        Dim other As New ClassTcpServer
        Dim otherPort As Integer = TestServers.FreePort()
        Dim accepted As New ManualResetEventSlim
        AddHandler other.ConnectedState, Sub(sender, st) If st.SocketConnState = EnumConnectState.已连接 Then accepted.Set()
        ' ListenBind is the other way to start listening; an accepted connection raises 已连接 just
        ' as with Listen.
        other.ListenBind(otherPort)
        Using raw As New TcpClient("127.0.0.1", otherPort)
            Assert.True(accepted.Wait(5000), "not accepted")
        End Using
        other.Close()

        ' Closed with an accept pending, the server does not listen on its port again.
        server.Close()
        ' After the half-second pause, a connect to the closed server's port must be refused,
        ' which TcpClient reports as SocketException.
        Thread.Sleep(500)
        Assert.Throws(Of SocketException)(Sub()
                                              Using raw As New TcpClient("127.0.0.1", port)
                                              End Using
                                          End Sub)
    End Sub

    <Fact>
    Public Sub DisposingATitcpClosesItsSocket()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            Dim t As New TITCP
            t.Connect("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
            Using peer As TcpClient = listener.AcceptTcpClient()
                t.Dispose()
                ' The timeout turns a socket left open into a failed test after 5 s instead of a
                ' read that never returns.
                peer.ReceiveTimeout = 5000
                ' The far end reads the end of the stream.
                Assert.Equal(0, peer.GetStream().Read(New Byte(0) {}, 0, 1))
            End Using
        Finally
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub DownloadThatFailsIsReportedAsFailed()
        ' Nothing listens on the port, so the download fails.
        Dim dl As New ClassDownloadFile
        Dim over As New ManualResetEventSlim
        Dim failed As Boolean
        AddHandler dl.oprOver, Sub(name, isErr, errMsg)
                                   failed = isErr
                                   over.Set()
                               End Sub
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "dl52")
        ' FreePort gives a port nobody listens on, so the request is refused. oprOver must fire
        ' with isErr True within 10 s.
        dl.DownloadFile($"http://127.0.0.1:{TestServers.FreePort()}/a.txt", dir, False, "")
        Assert.True(over.Wait(10000), "no completion")
        Assert.True(failed)
        ' The fixed folder under the temp path is removed recursively at the end.
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub UdpStateObjectSendsToItsRemoteEndPoint()
        Using listener As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            Dim u As New UdpClientStateObject With {.REP = CType(listener.Client.LocalEndPoint, IPEndPoint)}
            ' SetProperty is called after REP is set and before Send, the order this test keeps.
            u.SetProperty()
            u.Send(New Byte() {&H7E, 1, 2, &H7E})
            ' The timeout makes a lost datagram fail the test after 5 s instead of blocking
            ' Receive forever.
            listener.Client.ReceiveTimeout = 5000
            Dim from As IPEndPoint = Nothing
            Assert.Equal(New Byte() {&H7E, 1, 2, &H7E}, listener.Receive(from))
            u.Dispose()
        End Using
    End Sub
End Class
