' Keeps one outgoing TCP connection open on a thread-pool thread, passes each chunk it receives
' through DataArrival, and reconnects on a timer after the link drops. Either Connect overload
' saves the target and queues ConnectDo or ConnectBind. These open the socket, report the outcome
' through SetConnectState, then read into the shared recState buffer until a read fails, returns
' zero or threadStop is set. Each exit path goes through CloseConnect, which reports the 已断开 state
' and so arms reConnectTimer. The timer's Elapsed handler connects again with the saved settings,
' waiting longer as reConnectCount grows.
Option Strict On
Imports System.Timers
Imports System.Text
Imports System.Net.Sockets
Imports System.Net
Public Class ClassTcpClient
    Implements IDisposable
    Public Event TimerEscaped(ByVal sender As Object, ByVal tCount As Integer)
    Public Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data() As Byte)
    Public Event DataSend(ByVal sender As Object, ByVal ar As System.IAsyncResult)
    ''' <summary>
    ''' A Timers.Timer raises Elapsed on a thread-pool thread. It fires once per arming; a failed or
    ''' dropped connection arms it again, so it keeps retrying until a connect succeeds.
    ''' </summary>
    Dim WithEvents reConnectTimer As New Timers.Timer
    ''' <summary>
    ''' Multiplier for the retry delay. Starting at 1 makes the first retry wait initInterval. It is
    ''' reset to 0 when a connection is made and after more than 10 attempts.
    ''' </summary>
    Dim reConnectCount As Integer = 1
    Public Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)
    ''' <summary>
    ''' Base retry delay in milliseconds.
    ''' </summary>
    Dim initInterval As Integer = 10000
    ''' <summary>
    ''' One state object reused for every connection and every read. Each read overwrites its
    ''' RealBuffer, while the data array passed with DataArrival is a separate copy.
    ''' </summary>
    Dim recState As New TcpClientConnState
    Dim settingIP As String
    Dim settingPort As Integer
    ''' <summary>
    ''' The read loops check this only after a Read returns, so setting it does not interrupt a Read
    ''' that is still waiting.
    ''' </summary>
    Dim threadStop As Boolean
    Public Property Client() As TITCP
        Set(ByVal value As TITCP)
            clientValue = value
        End Set
        Get
            Client = clientValue
        End Get
    End Property
    Private clientValue As TITCP
    Public ReadOnly Property IsConnected As Boolean
        Get
            IsConnected = isConnectValue
        End Get
    End Property
    Dim isConnectValue As Boolean
    Public Property myLocalIP() As String
        Set(ByVal value As String)
            myLocalIPValue = value
        End Set
        Get
            myLocalIP = myLocalIPValue
        End Get
    End Property
    Private myLocalIPValue As String
    Public Property myBindPort() As Integer
        Set(ByVal value As Integer)
            myBindPortValue = value
        End Set
        Get
            myBindPort = myBindPortValue
        End Get
    End Property
    Private myBindPortValue As Integer

    ''' <summary>
    ''' Reports 已断开 before disposing Client, which arms the reconnect timer even when the caller
    ''' closes on purpose. Exceptions are ignored.
    ''' </summary>
    Public Sub CloseConnect(ByVal isReconnect As Boolean)
        Try
            isConnectValue = False
            SetConnectState(EnumConnectState.已断开)
            threadStop = True
            If Not Client Is Nothing Then
                Client.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Dim isTimeOut As Boolean = False
    Dim isBind As Boolean
    ''' <summary>
    ''' Returns at once and the result arrives through ConnectedState. Clearing isBind makes the
    ''' timer's retries use this overload, and timeOut defaults to True here.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, Optional ByVal timeOut As Boolean = True)
        Try
            threadStop = False
            settingIP = ip
            settingPort = port
            isBind = False
            isTimeOut = timeOut
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectDo)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Setting isBind makes timer retries rebind to the same local port. Only bindPort is used for
    ''' the bind, on IPAddress.Any. timeOut defaults to False here.
    ''' </summary>
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, ByVal localIP As String, _
            ByVal bindPort As Integer, Optional ByVal timeOut As Boolean = False)
        Try
            isBind = True
            threadStop = False
            settingIP = ip
            settingPort = port
            myLocalIP = localIP
            myBindPort = bindPort
            isTimeOut = timeOut
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ConnectBind)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Connects the Client that ConnectBind has already bound, then runs the read loop. If the
    ''' connect fails, the outer Catch calls CloseConnect, which arms the timer through 已断开 rather
    ''' than 无法连接.
    ''' </summary>
    Public Sub ReConnectBind()
        Try
            Dim len As Integer
            Client.Connect(IPAddress.Parse(settingIP), settingPort)
            isConnectValue = True
            SetConnectState(EnumConnectState.已连接)
            Client.NoDelay = True
            If isTimeOut Then
                ' 120000 ms is two minutes. A Read that waits longer fails, and the innermost
                ' Catch closes the connection and leaves the method.
                Client.SendTimeout = 120000
                Client.ReceiveTimeout = 120000
            End If
            While True
                Try
                    ' This middle Try swallows exceptions thrown by DataArrival handlers, so one
                    ' failing handler does not end the connection.
                    Try
                        Try
                            len = Client.GetStream().Read(recState.RealBuffer, 0, recState.BufSizeReadOnly)
                        Catch ex As Exception
                            CloseConnect(True)
                            Exit Sub
                        End Try
                        If len > 0 Then
                            ' Copies exactly the bytes read. For example, a 37-byte read resizes
                            ' temp to indexes 0..36 and copies RealBuffer(0..36) into it.
                            Dim temp(0) As Byte
                            With recState
                                ReDim Preserve temp(len - 1)
                                Array.Copy(.RealBuffer, 0, temp, 0, len)
                                .BufferSize = len
                                RaiseEvent DataArrival(Nothing, recState, temp)
                                len = 0
                                temp = Nothing
                            End With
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
    ''' Turning off ExclusiveAddressUse before Bind lets the local port be bound again on later
    ''' retries. Only a SocketException is handled: CloseConnect arms the timer, then 无法连接 sets the
    ''' same delay again.
    ''' </summary>
    Private Sub ConnectBind()
        Try
            Client = New TITCP("ConnectBind")
            With Client
                .Client = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                .NoDelay = True
                .Client.ExclusiveAddressUse = False
                .Client.Bind(New IPEndPoint(IPAddress.Any, myBindPort))
                ReConnectBind()
            End With
        Catch ex As SocketException
            CloseConnect(True)
            SetConnectState(EnumConnectState.无法连接)
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the previous Client before creating a new one. If the connect fails, it reports
    ''' 无法连接, which arms the timer, and returns without reading.
    ''' </summary>
    Private Sub ConnectDo(ByVal state As Object)
        Try
            Dim len As Integer
            Try
                If Client IsNot Nothing Then Client.Dispose()
                Client = New TITCP("ConnectDo")
                With Client
                    .NoDelay = True
                    .Connect(IPAddress.Parse(settingIP), settingPort)
                End With
            Catch ex As SocketException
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
                    ' Here an exception from the Read or from a DataArrival handler closes the
                    ' connection, unlike the nested handling in ReConnectBind.
                    len = Client.GetStream().Read(recState.RealBuffer, 0, recState.BufSizeReadOnly)
                    If len > 0 Then
                        Dim temp(0) As Byte
                        With recState
                            ReDim Preserve temp(len - 1)
                            Array.Copy(.RealBuffer, 0, temp, 0, len)
                            .BufferSize = len
                            RaiseEvent DataArrival(Nothing, recState, temp)
                            temp = Nothing
                        End With
                    Else
                        CloseConnect(True)
                        Exit While
                    End If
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
        End Try
    End Sub
    ''' <summary>
    ''' Points recState.Itcp at the current Client. If Client is Nothing, it returns at once: no
    ''' timer change, no log entry and no ConnectedState event.
    ''' </summary>
    Private Sub SetConnectState(ByVal conState As EnumConnectState)
        Try
            With recState
                .Itcp = Client
                If .Itcp Is Nothing Then
                    Exit Sub
                End If
                Select Case conState
                    Case EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        With reConnectTimer
                            .Interval = initInterval
                            ' A successful connect stops retrying, so the next drop starts again
                            ' with the base delay.
                            reConnectCount = 0
                            .Enabled = False
                        End With
                        .Itcp.SetProperty()
                    Case EnumConnectState.已断开
                        .Itcp.SetConnected(False)
                        With reConnectTimer
                            If reConnectCount = 0 Then
                                .Interval = initInterval
                            Else
                                ' Delay grows linearly. For example, reConnectCount 3 gives 3 ×
                                ' 10000 = 30000 ms, and count 0 falls back to initInterval.
                                .Interval = reConnectCount * initInterval
                            End If
                            .Enabled = True
                        End With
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
                My.Application.Log.WriteEntry(String.Format("与服务器ip:{1},port:{2}的连接{0}", System.Enum.GetName(GetType(EnumConnectState), conState), settingIP, settingPort))
            End With
            ' Raises the event with the shared recState, whose SocketConnState now holds conState.
            RaiseEvent ConnectedState(Nothing, recState)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Send(ByVal data As String)
        Try
            ' Encoding.Default uses the system's ANSI code page, so the receiver must decode bytes
            ' the same way.
            Send(Encoding.Default.GetBytes(data))
        Catch ex As Exception
            SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub
    Public Sub Send(ByVal byteData() As Byte)
        Try
            ' Any failure, including a Nothing Client, reports 已断开 and arms the timer. The read
            ' loop is left running.
            Client.Send(byteData)
        Catch ex As Exception
            SetConnectState(EnumConnectState.已断开)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Trace of the delays: count 1 gives a 10000 ms wait, then 2 gives 20000 ms, and so on. Once
    ''' the count exceeds 10, the block below resets it to 0, then the increment below makes it 1
    ''' again.
    ''' </summary>
    Private Sub reConnectTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles reConnectTimer.Elapsed
        Try
            ' The timer stays stopped while this attempt runs; a failed or dropped connection arms it again.
            reConnectTimer.Enabled = False
            If reConnectCount > 10 Then
                My.Application.Log.WriteEntry("重新开始重试..." & Now)
                With reConnectTimer
                    .Interval = initInterval
                    reConnectCount = 0
                    .Enabled = False
                End With
            Else
                My.Application.Log.WriteEntry(String.Format("连接断开或无法连接，已连接{0}次，{1}秒后重新连接...{2}", _
                                        reConnectCount, reConnectTimer.Interval / 1000, Now))
            End If
            If Not isBind Then
                ' Calling this overload leaves the timeOut default of True in place, whatever the
                ' first call used.
                Connect(settingIP, settingPort)
            Else
                ' Closing first releases the old socket. It also re-arms the timer through the
                ' disconnected state, so the timer is stopped again until this attempt ends.
                CloseConnect(True)
                reConnectTimer.Enabled = False
                Connect(settingIP, settingPort, myLocalIP, myBindPort)
            End If

            ' Incremented after the attempt is queued, so a failure that reports after this line
            ' sets the next delay from the new count.
            reConnectCount += 1
        Catch ex As Exception

        End Try

    End Sub

    'IDisposable
    Private disposedValue As Boolean        ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Stops the timer and releases it. Assigning Nothing to the WithEvents field also detaches
        ' the Elapsed handler.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.Client IsNot Nothing Then
                    Me.Client.Dispose()
                End If
                Me.reConnectTimer.Enabled = False
                Me.reConnectTimer = Nothing
                Me.recState.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic 增加此代码正确实现可回收模式
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请不要改动此方法中的代码。请将上面的代码放在 {Dispose(disposing As Boolean)} 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
