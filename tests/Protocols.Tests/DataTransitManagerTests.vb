Imports System.Net
Imports System.Net.Sockets
Imports NetLibrary
Imports WindowsControlLibrary

''' <summary>
''' The forwarding channels of ClassDataTransitManager, loaded from the database's dataTransit table:
''' each enabled channel is a TCP connection to a gateway (here a listener on loopback) that gets the
''' data of the terminals its tid list names.
''' </summary>
Public Class DataTransitManagerTests
    Const Center As Integer = 990001
    ' Kept open for the whole run: the manager keeps its connections and reconnects to them.
    Private Shared ReadOnly gateways As New List(Of TcpListener)

    Private Shared Function Gateway() As TcpListener
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        gateways.Add(l)
        Return l
    End Function

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub EnabledChannelGetsItsTerminalsData_QueuedUntilConnected(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type)
            Dim enabled = Gateway(), disabled = Gateway()
            db.Execute("DELETE FROM dataTransit WHERE centersn=@p0", Center)
            Dim insert = "INSERT INTO dataTransit (userName, ip, port, tidList, isEnable, protocolType, centersn) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)"
            db.Execute(insert, "gate", "127.0.0.1", CType(enabled.LocalEndpoint, IPEndPoint).Port, "T1,,T2", True, CInt(EnumDataTransitProtocolType.平台标准协议), Center)
            db.Execute(insert, "off", "127.0.0.1", CType(disabled.LocalEndpoint, IPEndPoint).Port, "T3", False, CInt(EnumDataTransitProtocolType.平台标准协议), Center)

            Dim manager As New ClassDataTransitManager
            manager.Init(db.DbStr, False)
            Assert.Equal("gate", manager.GetDataTransit("T2").userName)
            Assert.Null(manager.GetDataTransit("T3"))

            manager.SendData("T1", {1, 2, 3})       ' before the channel is up: queued, sent once it connects
            Dim peer As Socket = enabled.AcceptSocket()
            peer.ReceiveTimeout = 5000
            Dim buf(15) As Byte
            Dim n As Integer = 0
            While n < 3 : n += peer.Receive(buf, n, 3 - n, SocketFlags.None) : End While
            manager.SendData("T9", {9})             ' named by no channel: dropped
            manager.SendData("T2", {4, 5})
            While n < 5 : n += peer.Receive(buf, n, 5 - n, SocketFlags.None) : End While
            Assert.Equal(New Byte() {1, 2, 3, 4, 5}, buf.Take(n).ToArray)
            Assert.False(disabled.Pending())
            Assert.Empty(db.Errors)
        End Using
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    <InlineData(ModuleSql.EnumDatabaseType.mySql)>
    Public Sub AChannelDisabledBeforeAReload_NoLongerQueuesItsTerminalsData(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type)
            Dim closed = New TcpListener(IPAddress.Loopback, 0)     ' a gateway that is down: nothing connects
            closed.Start()
            Dim port = CType(closed.LocalEndpoint, IPEndPoint).Port
            closed.Stop()
            db.Execute("DELETE FROM dataTransit WHERE centersn=@p0", Center + 1)
            db.Execute("INSERT INTO dataTransit (userName, ip, port, tidList, isEnable, protocolType, centersn) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       "down", "127.0.0.1", port, "R40", True, CInt(EnumDataTransitProtocolType.平台标准协议), Center + 1)

            Dim manager As New ClassDataTransitManager
            manager.Init(db.DbStr, False)
            manager.SendData("R40", {1})            ' its channel is down: queued
            Assert.Equal(1, manager.sendQueqe.Where(Function(kv) kv.Key = "R40").Count())
            db.Execute("UPDATE dataTransit SET isEnable=@p0 WHERE centersn=@p1", False, Center + 1)
            manager.Init(db.DbStr, False)
            manager.SendData("R40", {2})            ' no channel names it any more: dropped
            Assert.Equal(1, manager.sendQueqe.Where(Function(kv) kv.Key = "R40").Count())
        End Using
    End Sub

    <Theory>
    <InlineData(ModuleSql.EnumDatabaseType.postGreSql)>
    Public Sub AReload_ClosesTheConnectionsOfTheLoadBefore(type As ModuleSql.EnumDatabaseType)
        Using db As New TaxiDatabase(type)
            Dim gate = Gateway()
            db.Execute("DELETE FROM dataTransit WHERE centersn=@p0", Center + 2)
            db.Execute("INSERT INTO dataTransit (userName, ip, port, tidList, isEnable, protocolType, centersn) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       "reload", "127.0.0.1", CType(gate.LocalEndpoint, IPEndPoint).Port, "R50", True, CInt(EnumDataTransitProtocolType.平台标准协议), Center + 2)

            Dim manager As New ClassDataTransitManager
            manager.Init(db.DbStr, False)
            Dim first As Socket = gate.AcceptSocket()
            manager.Init(db.DbStr, False)           ' the timed reload at the configured hours
            gate.AcceptSocket()                     ' the channel's new connection
            first.ReceiveTimeout = 5000
            Assert.Equal(0, first.Receive(New Byte(0) {}))     ' the earlier connection is closed
        End Using
    End Sub
End Class
