' Keeps one outgoing TCP connection open, reads and sends on it asynchronously, and reconnects on
' a timer when the link drops. Connect stores the target and calls ConnectDo, which replaces the
' TITCP client and begins a connect. ConnectCallBack then starts a read loop in ReadCallBack,
' which raises DataArrival once per received chunk and issues the next read. Most state changes go
' through SetConnectState, which records them in the shared TcpClientConnState, starts or stops
' reConnectTimer and raises ConnectedState; the timer's Elapsed handler calls Connect again while
' the state is neither pending nor connected. TcpClientConnState holds the 8192-byte receive
' buffer, and ClassTcpListener exposes TcpListener's protected Active flag.
Imports System.Net.Sockets
Imports System.ServiceProcess
Imports System.Threading
Imports CommonDll
Imports CommonDll.ModulePublic

Public Class ClassTcpClientAsync
    Implements IDisposable
    ''' <summary>
    ''' DataArrival passes the shared recState, whose BufferSize equals the length of data for that
    ''' call; data is a new array for each read, so a handler may keep it.
    ''' </summary>
    Public Delegate Sub DataArrivalEventHandler(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data As Byte())
    Public Event DataArrival As DataArrivalEventHandler
    ''' <summary>
    ''' DataSend carries the same array that was given to Send(Byte()), and is raised only when
    ''' EndSend reports more than zero bytes.
    ''' </summary>
    Public Delegate Sub DataSendEventHandler(ByVal sender As Object, ByVal ar As Byte())
    Public Event DataSend As DataSendEventHandler
    ''' <summary>
    ''' ext names the place of failure, such as "send1", "Connect Do2" or "SetConnectState".
    ''' </summary>
    Public Delegate Sub DataErrorEventHandler(ByVal sender As Object, ex As Exception, ext As String)
    Public Event DataError As DataErrorEventHandler
    Public Delegate Sub ConnectedStateEventHandler(ByVal sender As Object, ByVal connectState As TcpClientConnState)
    Public Event ConnectedState As ConnectedStateEventHandler
    ''' <summary>
    ''' One instance for the object's whole lifetime, shared by ConnectDo, the callbacks and the
    ''' timer; ConnectCallBack resets it with Recover on each connect instead of replacing it.
    ''' </summary>
    Private recState As TcpClientConnState = New TcpClientConnState
    Private settingIP As String
    Private settingPort As Integer
    ''' <summary>
    ''' 连接中的IP
    ''' </summary>
    ReadOnly Property ConnectingIp As String
        Get
            Return settingIP
        End Get
    End Property
    ''' <summary>
    ''' 连接中的端口
    ''' </summary>
    ReadOnly Property ConnectingPort As Integer
        Get
            Return settingPort
        End Get
    End Property

    Dim tag3Value As String = ""
    Dim tag2Value As Object = New Object()
    Dim tagValue As Object = New Object
    ''' <summary>
    ''' Captured once at construction and only written into the reconnect log line, where it tells
    ''' instances apart.
    ''' </summary>
    Private hashID As Integer

    Public Property tag3 As String
        Get
            Return tag3Value
        End Get
        Set(ByVal value As String)
            tag3Value = value
        End Set
    End Property
    Public Property tag2 As Object
        Get
            Return tag2Value
        End Get
        Set(ByVal value As Object)
            tag2Value = value
        End Set
    End Property
    Public Property tag As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property
    Dim createDate As Date = Nothing
    ''' <summary>
    ''' Counts reconnect attempts made by the timer since construction; nothing in this class resets
    ''' it, not even a successful connect.
    ''' </summary>
    Dim tryCount As Integer
    ''' <summary>
    ''' Reconnect period in seconds; 0 disables reconnecting, because every reConnectTimer.Start
    ''' below is guarded by myReconnnectTime &gt; 0.
    ''' </summary>
    Dim myReconnnectTime As Integer = 10
    ''' <summary>
    ''' System.Timers.Timer keeps AutoReset at its default of True here, so once started it fires
    ''' every interval until 已连接 stops it; Elapsed runs on a thread-pool thread, alongside the
    ''' socket callbacks.
    ''' </summary>
    Private WithEvents reConnectTimer As New Timers.Timer
    ''' <param name="reConnectTime">0表示不重连， 10秒重连1次</param>
    Public Sub New(ByVal reConnectTime As Integer)
        Try
            tag = ""
            '设置断开重连时间
            If reConnectTime = 0 Then
                myReconnnectTime = 0
                reConnectTimer.Enabled = False
            Else
                myReconnnectTime = reConnectTime
                ' Seconds to milliseconds: reConnectTime 10 gives Interval 10000. The timer is not
                ' started here; SetConnectState starts it on the first 已断开 or 无法连接.
                reConnectTimer.Interval = reConnectTime * 1000
            End If
            createDate = Now
            tryCount = 0
            hashID = GetHashCode()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTcpClientAsync_New")
        End Try
    End Sub

    ''' <summary>
    ''' True only after EndConnect and the first BeginRead succeed, and cleared on every disconnect
    ''' path; unlike recState.SocketConnState it has no pending value.
    ''' </summary>
    Private isConnectValue As Boolean
    ''' <summary>
    ''' Because the field is WithEvents, assigning a new TITCP through Client moves the
    ''' clientDispose handler to the new object, so events raised by the old object after the swap
    ''' no longer reach clientValue_clientDispose.
    ''' </summary>
    Private WithEvents clientValue As New TITCP("ClassTcpClientAsync")
    Public Property Client As TITCP
        Get
            Return clientValue
        End Get
        Set(ByVal value As TITCP)
            clientValue = value
        End Set
    End Property
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return isConnectValue
        End Get
    End Property

    Private _DnsHost As String = ""
    Public Sub SetDnsHost(dnsHost As String)
        _DnsHost = Trim(dnsHost)
    End Sub
    Public Sub CloseConnect(ByVal isReconnect As Boolean)
        Try
            isConnectValue = False
            ' SetConnectState(已断开) starts the reconnect timer when it is enabled; for a final
            ' close the Dispose call below then disables it. In the reverse order the timer would
            ' be started again after Dispose.
            SetConnectState(EnumConnectState.已断开)

            If Not isReconnect Then
                '重连将不把定时器关闭
                Dispose()
            End If

            If Client IsNot Nothing AndAlso Client.Client IsNot Nothing Then
                If Not Client._disposing Then
                    ' Passing True to Socket.Disconnect allows the socket to be reused; the call
                    ' is skipped while the client reports it is disposing.
                    Client.Client.Disconnect(True)
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CloseConnect")
        End Try
    End Sub

    Public Sub Connect(ByVal ip As String, ByVal port As Integer, Optional ByVal timeOut As Boolean = True)
        Try
            If Not IsValideAddr(ip) Then
                ' A host name is replaced by the resolved address. Reconnects pass settingIP
                ' back in, so they use this stored address. A name that does not resolve is
                ' kept, so the reconnect resolves it again.
                Dim hostIp As String = GetHostIPaddr(ip)
                If hostIp.Length > 0 Then ip = hostIp
                SetDnsHost(ip)
            End If
            ' Stored before ConnectDo because ConnectDo parses settingIP, and the reconnect timer
            ' passes both values back into Connect.
            settingIP = ip
            settingPort = port
            ' A settingIP that IPAddress.Parse rejects is caught in ConnectDo, which logs it and
            ' sets 无法连接, so the reconnect timer tries again.
            ConnectDo()
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "Connect")
        End Try
    End Sub
    Public Sub Connect(ByVal ip As String, ByVal port As Integer, localIP As String, ByVal bindPort As Integer, Optional ByVal timeOut As Boolean = True)
        Try ''BEGIN TRY
            If Not IsValideAddr(ip) Then
                ip = GetHostIPaddr(ip)
                SetDnsHost(ip)
            End If
            settingIP = ip
            settingPort = port

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConnectBind")
        End Try
    End Sub
    Private Sub ConnectDo()
        Try ''BEGIN TRY
            ' A second Connect while an attempt is pending or the link is up returns here, so no
            ' second client is created.
            If Me.recState.SocketConnState = EnumConnectState.正在连接 Or Me.recState.SocketConnState = EnumConnectState.已连接 Then
                '已连接，不再连接
                Exit Sub
            End If
            ' Parsed before the client swap, so an invalid address leaves the current client in
            ' place.
            Dim serverIP As Net.IPAddress = Net.IPAddress.Parse(settingIP)
            Dim oldClient As TITCP = Client
            ' The new client is assigned before the old one is disposed, so the WithEvents handler
            ' has already moved and the old client's disposal does not set 已断开.
            Client = New TITCP("ConnectDo")
            If oldClient IsNot Nothing Then oldClient.Dispose()
            With Client
                .NoDelay = True
                ' 正在连接 matches no Case in SetConnectState, so the timer is left as it is, but
                ' ConnectedState is still raised and the guards above now reject further attempts.
                SetConnectState(EnumConnectState.正在连接)
                ' The client is passed as the async state so the callback ends the connect on the
                ' instance that began it, even if Client has since been replaced.
                .BeginConnect(serverIP, settingPort, AddressOf ConnectCallBack, Client)
            End With

        Catch ex1 As System.Net.Sockets.SocketException
            ' Socket errors are reported through DataError and not logged; other errors are logged
            ' and not raised.
            RaiseEvent DataError(Me, ex1, "Connect Do2")
            SetConnectState(EnumConnectState.无法连接)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConnectDo")
            SetConnectState(EnumConnectState.无法连接)
        End Try
    End Sub
    Public Sub ConnectCallBack(ByVal ar As System.IAsyncResult)
        Try ''BEGIN TRY
            Dim tcpClient As TITCP = CType(ar.AsyncState, TITCP)
            Dim ns As NetworkStream = tcpClient.GetStream
            ' Recover resizes the buffer to 8192 bytes and resets the state to 已断开, so the
            ' pending state is put back until EndConnect completes. If EndConnect then throws,
            ' the handlers below report a failed or broken link, not a pending one.
            Me.recState.Recover()
            Me.recState.SocketConnState = EnumConnectState.正在连接

            tcpClient.EndConnect(ar)
            ' Each read fills recState.RealBuffer from offset 0 with up to BufSizeReadOnly (8192)
            ' bytes; the read loop is running before IsConnected turns True.
            ns.BeginRead(recState.RealBuffer, 0, Me.recState.BufSizeReadOnly, AddressOf ReadCallBack, ns)
            Me.isConnectValue = True
            SetConnectState(EnumConnectState.已连接)
        Catch ex1 As System.InvalidOperationException
            Me.isConnectValue = False
            SetConnectState(EnumConnectState.无法连接)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ConnectCallBack")
            Me.isConnectValue = False
            SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub
    Public Sub ReadCallBack(ByVal ar As System.IAsyncResult)

        Dim bytesRead As Integer
        Try
            Dim ns As NetworkStream = CType(ar.AsyncState, NetworkStream)
            ' A stream that can no longer read is treated as a dropped link.
            If ns.CanRead Then
                bytesRead = ns.EndRead(ar)
                ' NetworkStream.EndRead returns 0 when the remote side has closed, which ends the
                ' loop as 已断开.
                If bytesRead > 0 Then
                    Dim msg_read(0) As Byte
                    With Me.recState
                        ' Example: 300 bytes read gives msg_read a length of 300 with a copy of
                        ' RealBuffer(0..299), and BufferSize becomes 300.
                        Array.Resize(msg_read, bytesRead)
                        Array.Copy(.RealBuffer, 0, msg_read, 0, bytesRead)
                        .BufferSize = bytesRead
                    End With

                    ' Handlers run synchronously on the callback thread before the next BeginRead,
                    ' so RealBuffer is not overwritten while they run, and a slow handler delays
                    ' receiving.
                    RaiseEvent DataArrival(Me, Me.recState, msg_read)
                    msg_read = Nothing
                    ns.BeginRead(recState.RealBuffer, 0, Me.recState.BufSizeReadOnly, AddressOf ReadCallBack, ns)
                Else
                    Me.isConnectValue = False
                    SetConnectState(EnumConnectState.已断开)
                End If


            Else
                Me.isConnectValue = False
                SetConnectState(EnumConnectState.已断开)
            End If
        Catch ex As Exception
            ' Any failure ends the read loop, since no new BeginRead is issued; the state change
            ' then starts reconnecting when enabled.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"ReadCallBack TcpClientAsync,ip:{settingIP},port:{settingPort}")

            Me.isConnectValue = False
            SetConnectState(EnumConnectState.已断开)
        End Try
    End Sub

    Private Sub SetConnectState(ByVal conState As EnumConnectState)
        Try
            With Me.recState
                ' Points recState.Itcp at the current client on every change, so ConnectedState
                ' and DataArrival handlers see the client now in use.
                .Itcp = Client
                Select Case conState
                    Case EnumConnectState.已断开
                        .Itcp.SetConnected(False)
                        '启动重连定时器
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Start()
                        End If
                    Case EnumConnectState.已连接
                        .Itcp.SetConnected(True)
                        '停止重连定时器
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Stop()
                        End If
                        .Itcp.SetProperty()
                    Case EnumConnectState.无法连接
                        .Itcp.SetConnected(False)
                        '启动重连定时器
                        If myReconnnectTime > 0 Then
                            reConnectTimer.Start()
                        End If
                End Select
                ' The state is stored after the timer action, and ConnectedState is raised last so
                ' handlers read the new state; if an earlier step throws, only DataError is
                ' raised.
                .SocketConnState = conState
            End With
            RaiseEvent ConnectedState(Me, Me.recState)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SetConnectState")
            RaiseEvent DataError(Me, ex, "SetConnectState")
        End Try
    End Sub
    Public Sub SendUtf8(ByVal data As String)
        Try ''BEGIN TRY
            If data IsNot Nothing Then
                ' A Nothing string is ignored; exceptions are discarded here, while Send(Byte())
                ' handles its own failures.
                Send(System.Text.Encoding.UTF8.GetBytes(data))
            End If
        Catch ex As Exception
        End Try ''END TRY
    End Sub
    Public Sub [Send](ByVal data As String)
        Try ''BEGIN TRY
            ''2022-03-18增加ASCII 编码法
            ''最好使用UTF-8编码，如果是TCPServer则使用ASCII编码，因为UTF-8编码的协议一般高于0x0A导致截断的
            ''但有时候需要传输UTF8的字符，则该编码转换就由协议格式自己完成
            Send(System.Text.Encoding.Default.GetBytes(data))
        Catch ex As Exception
            ' This catch covers encoding failures: Encoding.GetBytes throws ArgumentNullException
            ' for a Nothing string, and that marks the link 已断开.
            Me.SetConnectState(EnumConnectState.已断开)
            RaiseEvent DataError(Me, ex, "send")
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "SENDSTR")
        End Try ''END TRY
    End Sub
    Public Sub [Send](ByVal byteData As Byte())
        Try ''BEGIN TRY
            Try
                ' byteData is passed as the async state so SendCallBack can hand the same array to
                ' DataSend; a Nothing array or missing socket throws here and is treated as a
                ' disconnect.
                Client.Client.BeginSend(byteData, 0, byteData.Length, SocketFlags.None, AddressOf SendCallBack, byteData)
            Catch ex As Exception
                Me.SetConnectState(EnumConnectState.已断开)
                ClassMyLog.WriteException(ex, TraceEventType.Critical, $"SendByteItcpAsync,ip:{settingIP},port:{settingPort}")
                RaiseEvent DataError(Me, ex, "send1")
            End Try

        Finally
        End Try
    End Sub
    Public Sub SendCallBack(ByVal ar As System.IAsyncResult)
        Try
            Dim bytesSent As Integer = Client.Client.EndSend(ar)
            If bytesSent > 0 Then
                RaiseEvent DataSend(Me, CType(ar.AsyncState, Byte()))
            End If
        Catch ex As Exception
            Me.SetConnectState(EnumConnectState.已断开)
            ClassMyLog.WriteException(ex, TraceEventType.Critical, $"SendCallBackTCPAsync,ip:{settingIP},port:{settingPort}")
        End Try
    End Sub

    Private Sub reConnectTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles reConnectTimer.Elapsed
        '定时器 
        Try
            ' Same guard as ConnectDo: the timer skips its tick while an attempt is pending or the
            ' link is up.
            If Me.recState.SocketConnState = EnumConnectState.正在连接 Or Me.recState.SocketConnState = EnumConnectState.已连接 Then
                '不再重连
                Exit Sub
            End If
            ' {0} is the interval in seconds, e.g. 10000 / 1000 = 10, and createDate is written as
            ' a UTC file time.
            ClassMyLog.WriteEntry(String.Format("{2}:{3}连接断开或无法连接，{0}秒后重新连接...{1},createDate:{4},tryCount:{5},hashID:{6}", reConnectTimer.Interval / 1000, Now, settingIP, settingPort, createDate.ToFileTimeUtc, tryCount, hashID))
            ' Incremented before the attempt, so the first log line shows tryCount 0.
            tryCount += 1
            Connect(settingIP, settingPort)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "reConnectTimer_Elapsed")
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    ' recState.Dispose also disposes its Itcp, which SetConnectState points at the
                    ' current client.
                    Client.Dispose()
                    reConnectTimer.Enabled = False
                    recState.Dispose()
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClientAsyncDispose")
        End Try
        ' Set outside the Try, so the body runs at most once even when a step throws.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Raised only by the client currently held in clientValue; marking it 已断开 starts the reconnect
    ''' timer when enabled.
    ''' </summary>
    Private Sub clientValue_clientDispose(sender As Object, socketHandle As Integer) Handles clientValue.clientDispose
        Try
            SetConnectState(EnumConnectState.已断开)
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "clientValue_clientDispose")
        End Try
    End Sub
End Class

''' <summary>
''' Receive buffer and connection status for one client: the state value, the client in use, and the
''' size of the last read in BufferSize.
''' </summary>
<Serializable()>
Public Class TcpClientConnState
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
        End Try
    End Sub
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing) Then
                Try
                    ' The buffer is shrunk to zero length and then released; any error in these
                    ' steps is swallowed, and IsDisposing still becomes True.
                    Array.Resize(Me.RealBuffer, 0)
                    lastEventTimeValue = New DateTime
                    Me.BufferSize = 0
                    Me.RealBuffer = Nothing
                    Me.ConnectedCount = 0
                    Me.SocketConnState = EnumConnectState.已断开
                    Itcp.Dispose()
                Catch ex As Exception

                End Try
                ' Free any other managed objects here.
                Me.IsDisposing = True
            End If

            ' Free any unmanaged objects here.

        Catch ex As Exception

        End Try

    End Sub
    Private isDisposingValue As Boolean = False
    Public Property IsDisposing As Boolean
        Get
            Return isDisposingValue
        End Get
        Set(value As Boolean)
            isDisposingValue = value
        End Set
    End Property

    ''' <summary>
    ''' Example: a new instance has RealBuffer Nothing, ReDim gives it length 1, and Array.Resize
    ''' grows it to 8192; an existing buffer keeps its first bytes up to that size.
    ''' </summary>
    Public Sub Recover()
        If RealBuffer Is Nothing Then
            ReDim RealBuffer(0)
        End If
        Array.Resize(RealBuffer, BufSizeReadOnly)
        SocketConnState = EnumConnectState.已断开 '默认为断开  2023-1-11
        ' BufferSize reads 8192 until ReadCallBack sets it to the byte count of a read.
        BufferSize = BufSizeReadOnly
    End Sub
    Private SocketConnStateValue As EnumConnectState = EnumConnectState.已断开
    Public Property SocketConnState() As EnumConnectState
        Get
            Return Me.SocketConnStateValue
        End Get
        Set(ByVal Value As EnumConnectState)
            Me.SocketConnStateValue = Value
        End Set
    End Property
    Private ConnectedCountValue As Integer
    Public Property ConnectedCount() As Integer
        Get
            Return Me.ConnectedCountValue
        End Get
        Set(ByVal Value As Integer)
            Me.ConnectedCountValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Each instance starts with its own TITCP; SetConnectState replaces it with the owner's
    ''' current client.
    ''' </summary>
    Private itcpValue As New TITCP("SocketConnStateValue")
    Public Property Itcp() As TITCP
        Get
            Return Me.itcpValue
        End Get
        Set(ByVal Value As TITCP)
            Me.itcpValue = Value
        End Set
    End Property

    Private realBufferValue As Byte()
    Public Property RealBuffer() As Byte()
        Get
            Return realBufferValue
        End Get
        Set(ByVal Value As Byte())
            realBufferValue = Value
        End Set
    End Property
    Private BufferSizeValue As Integer
    Public Property BufferSize() As Integer
        Get
            Return BufferSizeValue
        End Get
        Set(ByVal Value As Integer)
            BufferSizeValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Fixed at 8192; it is both the receive buffer length after Recover and the count passed to
    ''' each BeginRead.
    ''' </summary>
    Public ReadOnly Property BufSizeReadOnly As Integer
        Get
            Return 8 * 1024
        End Get
    End Property

    Private lastEventTimeValue As DateTime = Nothing
    Public Property lastEventTime As Date
        Get
            Return lastEventTimeValue
        End Get
        Set
            lastEventTimeValue = Value
        End Set
    End Property

    Public Sub New()

        ' Recover gives every new instance an 8192-byte buffer and the 已断开 state.
        Me.Recover()
        Me.IsDisposing = False
    End Sub
End Class

Public Class ClassTcpListener
    Inherits System.Net.Sockets.TcpListener
    Public Sub New(ipaddr As System.Net.IPAddress, port As Integer)
        MyBase.New(ipaddr, port)
    End Sub
    Public Sub New(localIpE As System.Net.IPEndPoint)
        MyBase.New(localIpE)
    End Sub
    ''' <summary>
    ''' Active is protected on TcpListener; it is True after Start until Stop, and this public
    ''' wrapper lets callers read it.
    ''' </summary>
    Public Function IsActive() As Boolean
        Return MyBase.Active
    End Function
End Class
