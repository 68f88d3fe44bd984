' Runs a TCP server that accepts clients on one port and keeps a TcpClientConnState for each
' connection in TcpClientItems, keyed by the connection's socketHandle. Listen or ListenBind
' starts the listener and queues ListenThread, which posts an asynchronous accept. acceptCallback
' registers the client, starts its first read and then posts the next accept. readCallbackHandler
' copies each received chunk, raises DataArrival and posts the next read. RemoveClient is the
' shared exit path for end of stream, read or accept errors, the idle timer, and the send helpers
' that look clients up in the same table.
Imports System.Collections.Generic
Imports System.Text
Imports System.Net.Sockets
Imports System.Net
Imports System.Threading
Imports CommonDll

Public Class ClassTcpServer

    ''' <summary>
    ''' Running total of bytes passed to Send(ip, port, ...); it is updated without the lock that
    ''' guards the read total.
    ''' </summary>
    Private sendByteCountValue As ULong
    Private readByteCountValue As ULong
    ''' <summary>
    ''' Guards readByteCount, because read callbacks for different clients can run at the same time
    ''' on pool threads.
    ''' </summary>
    Private ReadOnly readByteCountLock As New Object()

    Public Property sendByteCount As ULong
        Get
            Return sendByteCountValue
        End Get
        Set(value As ULong)
            sendByteCountValue = value
        End Set
    End Property

    Public Property readByteCount As ULong
        Get
            Return readByteCountValue
        End Get
        Set(value As ULong)
            readByteCountValue = value
        End Set
    End Property


    Public Event DataArrival(sender As Object, ar As TcpClientConnState, data() As Byte)
    Public Event DataSend(sender As Object, ar As IAsyncResult, data() As Byte, itcp As TITCP)
    Public Event ConnectedState(sender As Object, connectState As TcpClientConnState)
    Private settingPort As Integer
    ''' <summary>
    ''' The key is Itcp.socketHandle, set in acceptCallback. GetClientBySocket and RemoveTcpClient
    ''' look entries up with that same value.
    ''' </summary>
    Public TcpClientItems As New ClassHashtableHelper(Of TcpClientConnState)
    Private _TcpLisenter As ClassTcpListener
    ''' <summary>
    ''' Drives myTimer_Elapsed, which drops idle clients. The interval is set by whichever listen
    ''' method was called last.
    ''' </summary>
    Private WithEvents myTimer As New System.Timers.Timer()

    Public ReadOnly Property GetTcpListItems As ClassHashtableHelper(Of TcpClientConnState)
        Get
            Return TcpClientItems
        End Get
    End Property


    Public Sub SendToAll(ByVal s As String)
        Try
            ' GetTcpClients returns a new list, so removals from TcpClientItems during the loop do
            ' not disturb it. An exception from any Send is logged and ends the pass for the
            ' remaining clients.
            For Each ITCP As TITCP In GetTcpClients()
                If ITCP IsNot Nothing AndAlso ITCP.Connected Then
                    ITCP.Send(s)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ SendToAll")
        End Try
    End Sub


    Public Sub SendToAll(ByVal s As Byte())
        Try
            For Each ITCP As TITCP In GetTcpClients()
                If ITCP IsNot Nothing AndAlso ITCP.Connected Then
                    ITCP.Send(s)
                End If
            Next
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ SendToAll")
        End Try
    End Sub

    ''' <summary>
    ''' socket must be the socketHandle used as the key when the client was added. Clients that have
    ''' already been removed are no longer in the table.
    ''' </summary>
    Public Function GetClientBySocket(ByVal socket As Integer) As TcpClientConnState
        Return TcpClientItems.GetValue(socket)
    End Function


    Public Sub ListenBind(ByVal port As Integer, Optional ByVal maxClient As Integer = 0)
        Try
            With myTimer
                ' 30000 ms here gives an idle sweep every 30 s, while Listen uses 3000 ms.
                .Interval = 30000
                .Start()
            End With
            settingPort = port

            Dim LocalIP As IPAddress = IPAddress.Any
            ' An existing listener is reused, so a later call with a different port keeps the port
            ' it was first built with.
            If _TcpLisenter Is Nothing Then
                _TcpLisenter = New ClassTcpListener(LocalIP, port)
            End If
            LocalIP = Nothing
            With _TcpLisenter
                .ExclusiveAddressUse = True
                If maxClient > 0 Then
                    .Start(maxClient)
                Else
                    If Not .IsActive Then
                        .Start()
                    End If
                End If
            End With
            ClassMyLog.WriteEntry("Listen at" & port)
            ThreadPool.QueueUserWorkItem(AddressOf ListenThread, _TcpLisenter)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Listen" & port)
        End Try
    End Sub


    ''' <summary>
    ''' Unlike ListenBind, this starts the listener and queues an accept loop only when the listener
    ''' is not already active. A second call only logs a message.
    ''' </summary>
    Public Sub Listen(ByVal port As Integer, Optional ByVal maxClient As Integer = 0, Optional ByVal exclusiveAddrReuse As Boolean = True)
        Try
            settingPort = port
            If _TcpLisenter Is Nothing Then
                _TcpLisenter = New ClassTcpListener(IPAddress.Any, port)
            End If
            With _TcpLisenter
                If Not (.IsActive) Then
                    ' Set before Start, since the address-use option applies when the socket is
                    ' bound.
                    .ExclusiveAddressUse = exclusiveAddrReuse
                    ' A positive maxClient becomes the listen backlog, and zero or below uses the
                    ' default Start.
                    If maxClient > 0 Then
                        .Start(maxClient)
                    Else
                        .Start()
                    End If
                    ClassMyLog.WriteEntry("Listen at" & port)
                    With myTimer
                        .Interval = 3000
                        .Start()
                    End With

                    ThreadPool.QueueUserWorkItem(AddressOf ListenThread, _TcpLisenter)
                Else
                    ClassMyLog.WriteEntry("now other Thread is listen..." & port)
                End If
            End With
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Listen" & port)
        End Try
    End Sub


    Private Sub ListenThread(ByVal listener As ClassTcpListener)
        Try
            listener.BeginAcceptTcpClient(AddressOf acceptCallback, listener)
        Catch ex As Exception

            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ListenThreadEX")
            ' When posting the accept fails, listening is requested again on the saved port. If
            ' the listener is still active, Listen only logs.
            Listen(settingPort)
        End Try
    End Sub

    Private Function GetOptions() As Byte()
        Dim t_int As UInt32 = 0
        ' Twelve bytes hold three UInt32 fields in the keep-alive layout: on/off flag, idle time
        ' before the first probe, and probe interval. Both times are in milliseconds.
        Dim options As Byte() = New Byte(11) {}
        BitConverter.GetBytes(CType(1, UInt32)).CopyTo(options, 0)
        ' 1 switches keep-alive on. After 5000 ms without traffic a probe is sent, and probes
        ' repeat every 1000 ms until the peer answers or the connection is dropped.
        BitConverter.GetBytes(CType(5000, UInt32)).CopyTo(options, 4)
        BitConverter.GetBytes(CType(1000, UInt32)).CopyTo(options, 8)
        Return options
    End Function

    Private Sub acceptCallback(ByVal ar As IAsyncResult)
        Dim acceptedClient As TcpClient = Nothing
        Try
            Try
                Dim listener As ClassTcpListener = TryCast(ar.AsyncState, ClassTcpListener)
                ' A callback without a listener state returns early. The Finally block then finds
                ' no listener either, so no further accept is posted from this callback.
                If listener Is Nothing Then Return
                acceptedClient = listener.EndAcceptTcpClient(ar)
                ' Disables Nagle batching so small writes go out at once.
                acceptedClient.NoDelay = True

                acceptedClient.Client.IOControl(IOControlCode.KeepAliveValues, GetOptions(), Nothing)
                Dim clientState As TcpClientConnState = New TcpClientConnState()
                Try
                    With clientState
                        ' The count is taken before Add, so with 3 clients already in the table
                        ' the new one records 4.
                        .ConnectedCount = TcpClientItems.GetCount + 1
                        .SocketConnState = EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        .Itcp.Client = acceptedClient.Client
                        .Itcp.SetProperty()
                        .lastEventTime = Now
                        ' Removing before adding keeps exactly one OnDataSend subscription even if
                        ' the handler was attached earlier.
                        RemoveHandler .Itcp.DataSend, AddressOf OnDataSend
                        AddHandler .Itcp.DataSend, AddressOf OnDataSend
                    End With
                    With TcpClientItems
                        ' The client is in the table before ConnectedState is raised, so handlers
                        ' can already find it through GetClientBySocket or GetTcpClients.
                        .Add(clientState.Itcp.socketHandle, clientState, 0)
                    End With
                    RaiseEvent ConnectedState(Nothing, clientState)

                    clientState.Itcp.HandleConnectedState(clientState)
                    ' The first read is posted only after registration and the connect
                    ' notifications. The state/client pair is passed as an Object array that
                    ' readCallbackHandler unpacks by index.
                    acceptedClient.GetStream().BeginRead(clientState.RealBuffer, 0, clientState.BufSizeReadOnly, AddressOf readCallbackHandler, New Object() {clientState, acceptedClient})
                Catch sex As System.Net.Sockets.SocketException
                    ClassMyLog.WriteEntry(System.Enum.GetName(GetType(System.Net.Sockets.SocketError), sex.SocketErrorCode) & "e.SocketErrorCode")
                    ' Failures after the state object exists go through RemoveClient, which
                    ' disconnects, notifies and disposes it. The outer catches only close the raw
                    ' TcpClient.
                    RemoveClient(clientState)
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "acceptCallback000222333")
                    RemoveClient(clientState)
                End Try
            Catch ex As ObjectDisposedException
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "acceptCallback000222")
                ' Reached when the listener was stopped or the accept itself failed, before any
                ' client state exists.
                If acceptedClient IsNot Nothing Then acceptedClient.Close()
            Catch ex As Sockets.SocketException
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "acceptCallback000333")
                If acceptedClient IsNot Nothing Then acceptedClient.Close()
            Catch ex As Exception
                If acceptedClient IsNot Nothing Then acceptedClient.Close()
                Try
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, String.Format("acceptCallback000:,ex.Source:{0}, ex.StackTrace:{1}, ex.Message:{2}", ex.Source, ex.StackTrace, ex.Message))
                Catch ez As Exception
                    ClassMyLog.WriteEntry("acceptCallback000 ShowStackTrace Error")
                End Try
            End Try
        Finally
            ' Runs after every accept, failed or not, so while this callback's listener is active a
            ' new accept is always posted and one bad client does not stop the server from
            ' accepting. A listener stopped by Close posts none.
            Dim currentListener As ClassTcpListener = TryCast(ar.AsyncState, ClassTcpListener)
            If currentListener IsNot Nothing AndAlso currentListener.IsActive Then
                ListenThread(currentListener)
            End If
        End Try
    End Sub


    Public Sub OnDataSend(sender As Object, ar As IAsyncResult, data As Byte(), itcp As TITCP)
        ' Relays a per-client send completion to subscribers of this server, with the originating
        ' TITCP attached.
        RaiseEvent DataSend(sender, ar, data, itcp) '将异步调用状态传到事件
    End Sub

    Public Function Send(ByVal ip As String, ByVal port As Integer, ByVal data As String) As String
        Return Send(ip, port, System.Text.Encoding.UTF8.GetBytes(data))
    End Function

    ''' <summary>
    ''' Only the first client whose RemoteIp and RemotePort both match receives the data. The
    ''' returned text reports success, no match, or an exception that was logged.
    ''' </summary>
    Public Function Send(ByVal ip As String, ByVal port As Integer, ByVal data As Byte()) As String
        Try
            Dim list As List(Of TcpClientConnState) = TcpClientItems.GetList
            For Each client As TcpClientConnState In list
                If client IsNot Nothing AndAlso client.Itcp IsNot Nothing Then
                    If client.Itcp.RemoteIp = ip And client.Itcp.RemotePort = port Then
                        client.Itcp.Send(data)
                        ' Counts the full array length once the client's Send returns, for example
                        ' 100 bytes adds 100.
                        sendByteCount = sendByteCount + data.Length
                        Return "发送成功"
                    End If
                End If
            Next
            Return String.Format("发送失败，未找到ip:{0},port:{1}", ip, port)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ send1")
        End Try
        Return String.Format("系统服务失败，ip:{0},port:{1}", ip, port)
    End Function


    Private Sub readCallbackHandler(ByVal ar As IAsyncResult)
        Try
            ' AsyncState is the two-element array built by BeginRead: index 0 holds the state and
            ' index 1 the TcpClient.
            Dim acceptedClient As TcpClient = ar.AsyncState(1)
            Dim clientState As TcpClientConnState = ar.AsyncState(0)
            Try
                ' A client already being disposed gets no EndRead and no new read, which ends its
                ' read loop.
                If clientState.IsDisposing Then Return
                If clientState.Itcp._disposing Then Return
                Dim netStream As NetworkStream = acceptedClient.GetStream()
                Try
                    Dim bytesRead As Integer = netStream.EndRead(ar)
                    ' A positive count means data arrived, and zero means the peer closed its
                    ' side.
                    If bytesRead > 0 Then '接收的的数据存储于数组中
                        Dim data(0) As Byte

                        With clientState
                            .lastEventTime = Now
                            ' The buffer is trimmed to the bytes actually read, so a 512-byte read
                            ' yields a 512-element copy. Handlers therefore never see stale bytes
                            ' left in RealBuffer.
                            ReDim Preserve data(bytesRead - 1)
                            Array.Copy(.RealBuffer, 0, data, 0, bytesRead) '复制缓冲区的数据到一定大小的数组中
                            .BufferSize = bytesRead '记录接收的数据长度
                        End With
                        SyncLock readByteCountLock
                            readByteCount = readByteCount + data.Length
                        End SyncLock
                        RaiseEvent DataArrival(Nothing, clientState, data) '触发读到数据事件
                        ' Both handlers run before the next BeginRead, so reads for one client
                        ' never overlap. Reusing RealBuffer is fine because subscribers hold the
                        ' copy.
                        clientState.Itcp.HandleDataArrival(clientState, data)
                        bytesRead = Nothing : data = Nothing
                        netStream.BeginRead(clientState.RealBuffer, 0, clientState.BufSizeReadOnly, AddressOf readCallbackHandler, New Object() {clientState, acceptedClient}) '继续异步接收
                    Else '远程己断开
                        ' End of stream removes the client and no further read is posted.
                        RemoveClient(clientState)
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ ReadCallback")
                    If netStream IsNot Nothing Then netStream.Dispose()
                    RemoveClient(clientState)
                End Try
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ ReadCallback2012" & ex.StackTrace)
                RemoveClient(clientState)
            End Try
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, " tcpServer_ ReadCallbackTcpServer")
        End Try
    End Sub

    Private Sub RemoveClient(ByVal state As TcpClientConnState)
        Try
            If state Is Nothing Then Exit Sub
            If state.Itcp IsNot Nothing Then
                With state
                    ' The count is taken before removal, so a table of 4 records 3 for the
                    ' departing client.
                    .ConnectedCount = TcpClientItems.GetCount - 1
                    .SocketConnState = EnumConnectState.已断开
                    .Itcp.SetConnected(False)
                End With
                ' ConnectedState is raised while the entry is still in the table.
                ' HandleConnectedState runs after it has been removed.
                RaiseEvent ConnectedState(Nothing, state)
                RemoveTcpClient(state.Itcp.socketHandle)
                state.Itcp.HandleConnectedState(state)
            End If
            ' Disposal happens even when Itcp is Nothing, so every removed state is released.
            state.Dispose()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ RemoveClient11")
        End Try
    End Sub

    Private Sub RemoveTcpClient(ByVal handler As Integer)
        Try
            TcpClientItems.Remove(handler)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ RemoveTcpClient")
        End Try
    End Sub

    Public Function GetTcpClients() As List(Of TITCP)
        Dim list As List(Of TcpClientConnState) = TcpClientItems.GetList
        Dim arrays As New List(Of TITCP)
        For Each client As TcpClientConnState In list
            ' Keeps only entries whose Itcp reports Connected, skipping clients marked
            ' disconnected but not yet removed.
            If client IsNot Nothing AndAlso client.Itcp IsNot Nothing AndAlso client.Itcp.Connected = True Then
                arrays.Add(client.Itcp)
            End If
        Next
        Return arrays
    End Function

    Public Sub Close()
        Try
            Dim list As List(Of TcpClientConnState) = TcpClientItems.GetList
            For Each client As TcpClientConnState In list
                Try
                    If client IsNot Nothing Then
                        ' States are disposed directly, without RemoveClient, so no ConnectedState
                        ' event is raised for them on shutdown.
                        client.Dispose()
                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ Finalize1")
                End Try
            Next
            TcpClientItems.Clear()
            If _TcpLisenter IsNot Nothing Then
                ' Stopping the listener makes the pending accept complete, and acceptCallback then
                ' posts no new one. Clearing the field lets a later Listen build a fresh listener.
                _TcpLisenter.Stop()
                _TcpLisenter = Nothing
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ close ul")
        End Try
    End Sub

    Private Sub myTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimer.Elapsed
        Try
            Dim ListTmp As New List(Of TcpClientConnState) '需要删除的
            Dim list As List(Of TcpClientConnState) = TcpClientItems.GetList
            For Each clientState As TcpClientConnState In list
                Try
                    If clientState IsNot Nothing Then
                        With clientState
                            '10分钟超时
                            If DateDiff(DateInterval.Minute, .lastEventTime, Now) > 10 Then
                                ListTmp.Add(clientState)
                            End If
                        End With

                    End If
                Catch ex As Exception
                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ Finalize1")
                End Try
            Next
            ' Clients are removed in a second pass so the table is not changed while its list is
            ' being walked.
            For Each clientState As TcpClientConnState In ListTmp
                RemoveClient(clientState)
            Next
            ListTmp = Nothing
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tcpServer_ Finalize2 ")
        End Try
    End Sub


End Class
