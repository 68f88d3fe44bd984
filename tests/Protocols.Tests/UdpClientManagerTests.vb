Imports System.Net
Imports System.Net.Sockets
Imports WindowsControlLibrary

''' <summary>
''' ClassUdpClientManager routes a terminal's data to the UDP clients that follow that terminal.
''' </summary>
Public Class UdpClientManagerTests
    ''' <summary>
    ''' Two sockets are bound on loopback and each is registered as a client, but only the first
    ''' follows the terminal. Data sent for that terminal must reach the first socket alone, and
    ''' must stop reaching it once it no longer follows.
    ''' </summary>
    <Fact>
    Public Sub DataOfATerminal_ReachesTheClientsThatFollowIt_OverLoopbackUdp()
        ' Port 0 lets the system choose free ports, so runs do not clash with other listeners.
        Using follower As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0)), other As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
            follower.Client.ReceiveTimeout = 2000
            ' A Receive that gets no datagram throws SocketException when this timeout passes; the
            ' short 300 ms keeps the expected failure quick.
            other.Client.ReceiveTimeout = 300
            Dim manager As New ClassUdpClientManager
            Dim clients As New List(Of ClassClient)
            For Each peer In {follower, other}
                ' REP takes the bound endpoint of the listening socket, which is where the
                ' manager's sends must land.
                Dim u As New NetLibrary.UdpClientStateObject With {.REP = CType(peer.Client.LocalEndPoint, IPEndPoint)}
                u.SetProperty()
                ' centerSN is 100 plus the list length, so the clients get 100 and 101;
                ' GetClient(101) below relies on this.
                Dim c As New ClassClient With {.centerSN = 100 + clients.Count, .udpClient = u, .Username = "user" & clients.Count}
                manager.Add(c.centerSN, c)
                clients.Add(c)
            Next
            manager.AddVInfo("013912345678", New ClassVehicleInfo With {.VehicleNO = "粤B12345"}, clients(0))
            Assert.NotNull(manager.IsContainsTid("013912345678", clients(0)))
            Assert.Same(clients(1), manager.GetClient(101))

            manager.SendDataToClient({1, 2, 3}, "013912345678")
            Assert.Equal(New Byte() {1, 2, 3}, follower.Receive(Nothing))
            Assert.Throws(Of SocketException)(Function() other.Receive(Nothing))

            ' After removal, the 2000 ms wait on the follower must run out with nothing received.
            manager.RemoveVInfo("013912345678", clients(0))
            manager.SendDataToClient({4}, "013912345678")
            Assert.Throws(Of SocketException)(Function() follower.Receive(Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub AClientWhoseSocketChanges_IsFoundByTheNewSocketOnly()
        Dim manager As New ClassUdpClientManager
        Dim states As New List(Of NetLibrary.UdpClientStateObject)
        For i = 0 To 1
            Dim u As New NetLibrary.UdpClientStateObject With {.REP = New IPEndPoint(IPAddress.Loopback, 9000 + i)}
            u.SetProperty()
            states.Add(u)
        Next
        Dim c As New ClassClient With {.centerSN = 100, .udpClient = states(0), .Username = "user0"}
        manager.Add(c.centerSN, c)
        ' Moving client 100 onto the second state object means only the new handle finds it; an
        ' unknown centerSN such as 101 gives False.
        Assert.True(manager.UpdateSocket(100, states(1)))
        Assert.Same(c, manager.GetClientBySocket(states(1).socketHandle))
        Assert.Null(manager.GetClientBySocket(states(0).socketHandle))
        Assert.False(manager.UpdateSocket(101, states(0)))
    End Sub
End Class
