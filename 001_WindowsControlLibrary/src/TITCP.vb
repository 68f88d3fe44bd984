' Wraps a TcpClient with its own connected flag, a disposal guard and a caller-owned tag, and
' sends data asynchronously. Callers must set the flag with SetConnected after connecting, because
' Send and SendCallback check only that flag. Send turns strings into bytes and starts a BeginSend
' whose state carries the socket, the bytes and this instance; SendCallback finishes the send and
' raises DataSend. Most send failures call Dispose, which raises clientDispose and then releases
' the base client once, guarded by _disposing.
Imports System.Net
Imports System.Net.Sockets

Public Class TITCP
    Inherits TcpClient
    Implements IDisposable
    ''' <summary>
    ''' Raised at the start of the public Dispose, before anything is released, so handlers still
    ''' see Tag and the client.
    ''' </summary>
    Public Event clientDispose(ByVal sender As Object, ByVal itcp As TITCP)

    Private connectedValue As Boolean = False
    Private _disposingValue As Boolean = False
    Private tagValue As Object

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        RaiseEvent clientDispose(Me, Me)
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Shadows the base Connected property and reports only the value given to SetConnected, not
    ''' the socket state.
    ''' </summary>
    Public ReadOnly Property Connected() As Boolean
        Get
            Return Me.connectedValue
        End Get
    End Property

    Public Sub SetConnected(ByVal isConnect As Boolean)
        Me.connectedValue = isConnect
    End Sub

    ''' <summary>
    ''' The body runs once: the first call sets _disposing, so later calls from Send, SendCallback
    ''' or SetProperty do nothing; when disposing is False nothing is released.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not _disposing Then
                _disposing = True
                If disposing Then ''disposing 设置True 手动调用的dispose()，设置False 由析构Finalize()函数里调用
                    Me.SetConnected(False)
                    Me.Tag = Nothing

                    Me.connectedValue = False
                    MyBase.Dispose(disposing)
                    MyBase.Finalize()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With no underlying socket the instance disposes itself instead of setting options.
    ''' </summary>
    Public Sub SetProperty()
        Try
            If Me.Client IsNot Nothing Then
                'Nagle算法
                Me.Client.NoDelay = True
            Else
                Me.Dispose()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Sub Send(ByVal data As String)
        Try
            If data IsNot Nothing Then
                ' Encoding.Default maps the text to bytes, so the peer must decode with the same
                ' encoding.
                Me.Send(System.Text.Encoding.Default.GetBytes(data))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub Send(ByVal data As Byte())
        Try
            ' Null or empty arrays, and an instance already disposing, are ignored without
            ' logging.
            If data Is Nothing Then
                Exit Sub
            ElseIf data.Length = 0 Then
                Exit Sub
            End If
            If _disposing Then
                Exit Sub
            End If

            If Not _disposing Then
                If Me.Client IsNot Nothing Then
                    If Me.Connected Then
                        Try
                            ' The state array {socket, data, this} is unpacked by index in
                            ' SendCallback, so its order must match there.
                            Me.Client.BeginSend(data, 0, data.Length, SocketFlags.None, _
                                New AsyncCallback(AddressOf SendCallback), _
                                New Object() {Me.Client, data, Me})

                        Catch ex1 As Sockets.SocketException
                            ' These codes are treated as transient: they are only logged and the
                            ' connection is kept, while any other socket error disposes the
                            ' instance.
                            If ex1.ErrorCode = 10035 Or ex1.ErrorCode = 10036 Or ex1.ErrorCode = 10055 Or ex1.ErrorCode = 997 Then
                                'WouldBlock,InProgess
                                My.Application.Log.WriteEntry(String.Format("--11Send SocketException:{0},dataLen:{1}", System.Enum.GetName(GetType(Sockets.SocketError), ex1.SocketErrorCode), data.Length))
                            Else
                                My.Application.Log.WriteEntry("Send SocketException:" & System.Enum.GetName(GetType(Sockets.SocketError), ex1.SocketErrorCode))
                                Me.Dispose()
                            End If
                        Catch ex2 As Exception
                            My.Application.Log.WriteException(ex2, TraceEventType.Critical, "Control_send2")
                        End Try

                    Else
                        My.Application.Log.WriteEntry("Control_send not connect")
                        Me.Dispose()
                    End If
                Else
                    My.Application.Log.WriteEntry("Control_send is nothing")
                    Me.Dispose()
                End If
            Else
                My.Application.Log.WriteEntry("Control_send is disposing")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Control_send1")
            Me.Dispose()
        End Try
    End Sub
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        Dim state As Object
        Try
            ' If the connected flag was cleared in the meantime, EndSend is skipped and DataSend
            ' is not raised.
            If Me.Connected Then
                state = ar.AsyncState
                CType(state(0), Socket).EndSend(ar)

                ' The IAsyncResult is passed as both sender and ar.
                RaiseEvent DataSend(ar, ar, CType(state(1), Byte()), CType(state(2), TITCP))
            End If
        Catch ex As Exception
            ' Any exception while completing the send disposes the instance.
            Dispose()
        Finally
        End Try
    End Sub
    Public Event DataSend(ByVal sender As Object, ByVal ar As IAsyncResult, ByVal data As Byte(), ByVal itcp As TITCP)
#Region "Constructors"

    ''' <summary>
    ''' src becomes the initial Tag; the socket gets 81920-byte send and receive buffers with Nagle
    ''' disabled, and any error here is swallowed.
    ''' </summary>
    Public Sub New(Optional ByVal src As String = "")
        MyBase.New()

        Try
            Client.NoDelay = True
            Client.ReceiveBufferSize = 81920
            Client.SendBufferSize = 81920
            Me._disposing = False
            Me.Tag = src
        Catch ex As Exception
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Public so outside code can read or set the guard that makes Dispose run once and makes Send
    ''' return early.
    ''' </summary>
    Public Property _disposing As Boolean
        Get
            Return Me._disposingValue
        End Get
        Set(ByVal value As Boolean)
            Me._disposingValue = value
        End Set
    End Property
    Public ReadOnly Property RemoteIp() As String
        Get
            If Client IsNot Nothing Then
                If Client.RemoteEndPoint IsNot Nothing Then
                    Dim ep As IPEndPoint = CType(Client.RemoteEndPoint, IPEndPoint)
                    Return ep.Address.ToString
                End If
            End If
            ' With no socket or no remote endpoint this returns the integer -1 converted to the
            ' text "-1".
            Return -1
        End Get
    End Property


    Public ReadOnly Property RemotePort() As Integer
        Get
            If Client IsNot Nothing Then
                If Client.RemoteEndPoint IsNot Nothing Then
                    Dim ep As IPEndPoint = CType(Client.RemoteEndPoint, IPEndPoint)

                    Return ep.Port
                End If
            End If

            Return -1
        End Get
    End Property


    Public ReadOnly Property socketHandle() As Integer
        Get
            If Client IsNot Nothing Then
                ' The native handle is narrowed to Int32; -1 means there is no socket.
                Return Client.Handle.ToInt32
            End If

            Return -1
        End Get
    End Property

    ''' <summary>
    ''' Holds whatever the caller attaches; the constructor sets it to src and Dispose clears it.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return Me.tagValue
        End Get
        Set(ByVal value As Object)
            Me.tagValue = value
        End Set
    End Property
End Class
