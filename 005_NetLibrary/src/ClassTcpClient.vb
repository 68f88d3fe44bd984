' Keeps a TCP connection to one server alive and turns its incoming bytes into events. Connect
' queues a worker on the thread pool that either connects directly or first binds a local port,
' then loops on blocking reads and raises DataArrival for each chunk. Every state change goes
' through SetConnectState, which logs it, raises ConnectedState and, after a drop or a failed
' attempt, arms reConnectTimer with a delay that grows with reConnectCount. When the timer fires
' it calls Connect again with the saved settings, so settingIP, settingPort, isBind and the bind
' fields must stay set between attempts.
Imports System.Net.Sockets
Imports System.Text
Imports System.Timers
Imports CommonDll
Imports System
Imports System.IO

Public Class ClassTcpClient
    Implements IDisposable
    ''' <summary>
    ''' Drives automatic reconnection: SetConnectState enables it after a drop or failed attempt and
    ''' disables it on success; its Elapsed handler runs on a thread-pool thread.
    ''' </summary>
    WithEvents reConnectTimer As New System.Timers.Timer
    ''' <summary>
    ''' Multiplier for the reconnect delay; reset to 0 on a successful connect and incremented after
    ''' each timer-driven attempt.
    ''' </summary>
    Private reConnectCount As Integer = 1
    ''' <summary>
    ''' Base reconnect delay in milliseconds; the actual delay is reConnectCount times this, or this
    ''' value alone when the count is 0.
    ''' </summary>
    Private initInterval As Integer = 10000 '初始化的间隔
    Public Event TimerEscaped(ByVal sender As Object, ByVal tCount As Integer)
    Public Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte)
    Public Event DataSend(ByVal sender As Object, ByVal ar As System.IAsyncResult)
    Public Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)
    ''' <summary>
    ''' One instance is shared by every read and state change and passed to every DataArrival and
    ''' ConnectedState handler; it carries the receive buffer, the last chunk length, the current
    ''' state and the client.
    ''' </summary>
    Dim recState As New TcpClientConnState
    Private settingIP As String
    Private settingPort As Integer
    ''' <summary>
    ''' Set by CloseConnect and checked by the read loops only after a Read returns.
    ''' </summary>
    Private threadStop As Boolean
    Private clientValue As TITCP
    Private isConnectValue As Boolean
    Private myLocalIPValue As String
    Private myBindPortValue As Integer
    Private isTimeOut As Boolean = False '是否超时
    ''' <summary>
    ''' Chooses which Connect overload the reconnect timer repeats.
    ''' </summary>
    Private isBind As Boolean

    Property Client As TITCP
        Get
            Return clientValue
        End Get
        Set(value As TITCP)
            clientValue = value
        End Set
    End Property

    ReadOnly Property IsConnected As Boolean
        Get
            Return isConnectValue
        End Get
    End Property

    Property myLocalIP As String
        Get
            Return myLocalIPValue
        End Get
        Set(ByVal Value As String)
            myLocalIPValue = Value
        End Set
    End Property

    Property myBindPort As Integer
        Get
            Return myBindPortValue
        End Get
        Set(ByVal Value As Integer)
            myBindPortValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Goes through SetConnectState with 已断开, which also arms the reconnect timer, so calling this
    ''' does not stop reconnection; only Dispose turns the timer off for good.
    ''' </summary>
    Public Sub CloseConnect(ByVal isReconnect As Boolean)
        Try
            isConnectValue = False
            SetConnectState(EnumConnectState.已断开)
            threadStop = True
            If Client IsNot Nothing Then
                Client.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stores the target and clears isBind so reconnects repeat this overload, then returns at
    ''' once; connecting and reading happen on a thread-pool thread in ConnectDo. Timeouts default
    ''' to on here.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, Optional ByVal timeOut As Boolean = True)
        Try
            threadStop = False
            settingIP = ip
            settingPort = port
            isBind = False
            isTimeOut = timeOut
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectDo)
            '连接，等待

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Like the other overload but binds a local port first through ConnectBind; timeouts default
    ''' to off here, and localIP is only kept in myLocalIP for later reconnects.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, ByVal localIP As String, ByVal bindPort As Integer, Optional ByVal timeOut As Boolean = False)
        Try
            isBind = True
            threadStop = False
            settingIP = ip
            settingPort = port
            myLocalIP = localIP
            myBindPort = bindPort
            isTimeOut = timeOut
            Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectBind)
            '连接，等待

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Connects the already created and bound Client, then runs the same blocking read loop as
    ''' ConnectDo on the calling thread until the peer closes, a read fails or threadStop is seen;
    ''' every exit goes through CloseConnect, which arms the reconnect timer.
    ''' </summary>
    Public Sub ReConnectBind()
        Try
            client.Connect(System.Net.IPAddress.Parse(settingIP), settingPort)
            isConnectValue = True
            SetConnectState(EnumConnectState.已连接)
            Client.NoDelay = True
            If isTimeOut Then
                ' Two-minute send and receive timeouts; a link that stays silent that long fails
                ' the Read and leads to a reconnect.
                Client.SendTimeout = 120000
                Client.ReceiveTimeout = 120000
            End If
            While True
                Try
                    Try
                        Dim len As Integer = 0
                        Try
                            ' Blocks until data arrives; any failure here, including a receive
                            ' timeout, closes the connection and leaves the method.
                            len = Client.GetStream.Read(recState.RealBuffer, 0, recState.BufSizeReadOnly)
                        Catch ex As Exception
                            '用于阻塞断开时
                            CloseConnect(True)
                            Exit Sub
                        End Try
                        If len > 0 Then
                            ' A fresh array sized to the bytes read, e.g. 37 bytes read gives a
                            ' 37-byte array, so handlers get their own copy while RealBuffer is
                            ' reused by the next Read.
                            Dim ms(0) As Byte
                            With recState
                                Array.Resize(ms, len)
                                Array.Copy(.RealBuffer, 0, ms, 0, len)
                                .BufferSize = len
                            End With
                            RaiseEvent DataArrival(Nothing, recState, ms)
                            len = 0
                            ms = Nothing
                        Else
                            ' A zero-length read means the peer closed the connection.
                            CloseConnect(True)
                            Exit While
                        End If
                    Catch ex As Exception
                    End Try
                    If threadStop Then
                        CloseConnect(True)
                        Exit While
                    End If


                Catch ex As Exception
                    CloseConnect(True)
                    Exit While
                End Try

            End While
        Catch ex As Exception
            CloseConnect(True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new socket and binds it to myBindPort on all local addresses so the outgoing
    ''' connection leaves from that port. ExclusiveAddressUse must be cleared before Bind, as it
    ''' cannot change afterwards. A SocketException from creating or binding both closes and reports
    ''' 无法连接.
    ''' </summary>
    Private Sub ConnectBind()
        Try
            Client = New TITCP("ConnectBind")
            With Client
                .Client = New Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
                .NoDelay = True
                .Client.ExclusiveAddressUse = False
                .Client.Bind(New Net.IPEndPoint(Net.IPAddress.Any, myBindPort))
                ReConnectBind()
            End With
        Catch ex As System.Net.Sockets.SocketException
            CloseConnect(True)
            SetConnectState(EnumConnectState.无法连接)
        End Try
    End Sub

    Private Sub ConnectDo()
        Try
            Try
                ' Each timer-driven attempt comes back here, so the previous client is disposed
                ' before it is replaced.
                If Client IsNot Nothing Then Client.Dispose()
                Client = New TITCP("ConnectDo")

                With Client
                    .NoDelay = True
                    .Connect(System.Net.IPAddress.Parse(settingIP), settingPort)
                End With
            Catch ex As System.Net.Sockets.SocketException
                ' A refused or unreachable connect reports 无法连接, which arms the reconnect timer,
                ' and ends this worker without entering the read loop.
                SetConnectState(EnumConnectState.无法连接)
                Exit Sub
            End Try
            isConnectValue = True
            SetConnectState(EnumConnectState.已连接)
            Client.NoDelay = True
            If isTimeOut Then
                Client.SendTimeout = 120000
                Client.ReceiveTimeout = 120000
            End If
            While True
                Try
                    ' Any exception, including a receive timeout, lands in the catch below and
                    ' closes the connection.
                    Dim len As Integer = Client.GetStream.Read(recState.RealBuffer, 0, recState.BufSizeReadOnly)
                    If len > 0 Then
                        Dim ms(0) As Byte
                        With recState
                            Array.Resize(ms, len)
                            Array.Copy(.RealBuffer, 0, ms, 0, len)
                            .BufferSize = len
                        End With
                        RaiseEvent DataArrival(Nothing, recState, ms)
                        ms = Nothing
                    Else
                        CloseConnect(True)
                        Exit While
                    End If
                    ' Checked only after a read completes, so a stop request waits for the next
                    ' chunk or a read failure.
                    If threadStop = True Then
                        CloseConnect(True)
                        Exit While
                    End If

                Catch ex As Exception
                    CloseConnect(True)
                    Exit While
                End Try

            End While
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the state on recState, logs it and raises ConnectedState. It returns silently when
    ''' Client is Nothing, so before the first Connect no event fires and the timer is not armed.
    ''' </summary>
    Private Sub SetConnectState(ByVal conState As EnumConnectState)
        Try
            With recState
                .Itcp = Client
                If .Itcp Is Nothing Then Exit Sub
                Select Case conState
                    Case EnumConnectState.已断开
                        .Itcp.SetConnected(False)
                        With reConnectTimer
                            If reConnectCount = 0 Then
                                .Interval = initInterval
                            Else
                                ' Linear backoff: with reConnectCount 3 the next attempt waits 3 ×
                                ' 10000 = 30000 ms.
                                .Interval = reConnectCount * initInterval
                            End If
                            .Enabled = True
                        End With

                    Case EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        With reConnectTimer
                            .Interval = initInterval
                            ' Success resets the backoff so the next drop retries after the base
                            ' 10 seconds.
                            reConnectCount = 0
                            .Enabled = False
                        End With
                        .Itcp.SetProperty()
                    Case EnumConnectState.无法连接
                        .Itcp.SetConnected(False)
                        With reConnectTimer
                            If reConnectCount = 0 Then
                                .Interval = initInterval
                            Else
                                .Interval = reConnectCount * initInterval
                            End If
                            .Enabled = True
                        End With
                End Select
                .SocketConnState = conState
                ' Placeholders: {0} is the state name, {1} the server IP, {2} its port.
                ClassMyLog.WriteEntry(String.Format("与服务器ip:{1},port:{2}的连接{0}", [Enum].GetName(GetType(EnumConnectState), conState), settingIP, settingPort))
            End With
            RaiseEvent ConnectedState(Nothing, recState)
        Catch ex As Exception
        End Try

    End Sub

    Public Sub SendUtf8(ByVal data As String)
        Try
            If data IsNot Nothing Then
                ' Nothing is skipped here instead of being passed to the encoder.
                Send(System.Text.Encoding.UTF8.GetBytes(data))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Send(ByVal data As String)
        Try
            ' Uses the platform's default text encoding, unlike SendUtf8. Only an encoding
            ' failure, such as Nothing data, reaches this catch, because the byte overload handles
            ' its own errors.
            Send(Text.Encoding.Default.GetBytes(data))
        Catch ex As Exception
            SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub

    Public Sub Send(ByVal byteData() As Byte)
        Try
            Try
                ' A failed send sets 已断开, which arms the reconnect timer, but leaves
                ' isConnectValue and Client untouched; closing the connection is left to the read
                ' loop.
                client.Send(byteData)
            Catch ex As Exception
                SetConnectState(EnumConnectState.已断开)
            End Try
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs one reconnect attempt. Once reConnectCount passes 10 it is reset to 0, and after the
    ''' attempt it becomes 1, so the delay grows from 10 seconds again.
    ''' </summary>
    Private Sub reConnectTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles reConnectTimer.Elapsed

        Try
            ' The timer stays stopped while this attempt runs; a failed or dropped connection arms it again.
            reConnectTimer.Enabled = False
            If reConnectCount > 10 Then
                ClassMyLog.WriteEntry("重新开始重试..." & Now())
                With reConnectTimer
                    .Interval = initInterval
                    reConnectCount = 0
                    .Enabled = False
                End With
            Else
                ClassMyLog.WriteEntry($"{settingIP}:{settingPort}连接断开或无法连接，已连接{reConnectCount}次，{reConnectTimer.Interval / 1000}秒后重新连接...{Now()}")
            End If
            '这里重新调用,写线程！
            If Not isBind Then
                Connect(settingIP, settingPort)
            Else
                ' ConnectBind creates a new client without disposing the old one, so it is closed
                ' here first; that close re-arms the timer, which the next line turns off again.
                CloseConnect(True)
                reConnectTimer.Enabled = False
                Connect(settingIP, settingPort, myLocalIP, myBindPort)
            End If
            ' Incremented after every attempt, raising the next delay by 10 seconds.
            reConnectCount += 1
        Catch ex As Exception
        End Try


    End Sub
#Region "   IDisposable Support   "
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the client, stops and drops the reconnect timer and disposes recState only
        ' once; later calls just set the flag again.
        If Not Me.disposedValue Then
            If disposing Then
                If Client IsNot Nothing Then
                    Client.Dispose()
                End If
                reConnectTimer.Enabled = False
                reConnectTimer = Nothing
                recState.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。将清理代码放入上面的 Dispose(disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
