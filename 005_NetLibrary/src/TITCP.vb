' Wraps a TcpClient so callers can send strings or bytes asynchronously and be told through events
' when data was sent, when a connection state or incoming data is reported, and when the client is
' torn down. Outside code drives the reporting: SetConnected sets the flag that sending relies on,
' and HandleConnectedState and HandleDataArrival only raise the matching events. Send(String) and
' SendUtf8 encode text and pass it to Send(Byte()), which starts BeginSend; SendCallback finishes
' the send and raises DataSend. The _disposing flag is shared by the send and dispose paths, and
' many failures end in Dispose().
Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Diagnostics
Imports CommonDll
Imports System.Runtime.InteropServices
<System.Serializable()> Public Class TITCP
    Inherits TcpClient
    Implements IDisposable
    '当收到数据时委托出去的事件
    Public Event DataArrival(ByVal sender As Object, ByVal ar As TcpClientConnState, ByVal data As Byte())
    '委托出状态
    Public Event ConnectedState(ByVal sender As Object, ByVal connectState As TcpClientConnState)

    '客户端链接断开时委托出去的事件

    Public Event clientDispose(ByVal sender As Object, ByVal socketHandle As Integer)
    ''' <summary>
    ''' Changed only through SetConnected, and this class's Connected property returns it in place
    ''' of the base socket state, so Send and SendCallback do nothing useful until outside code
    ''' marks the client connected.
    ''' </summary>
    Dim connectedValue As Boolean = False
    Public ReadOnly Property Connected() As Boolean
        Get
            Return connectedValue
        End Get
    End Property
    Public Sub HandleConnectedState(ByVal connectState As TcpClientConnState)
        RaiseEvent ConnectedState(Me, connectState)
    End Sub


    Public Sub HandleDataArrival(ByVal ar As TcpClientConnState, ByVal data As Byte())
        RaiseEvent DataArrival(Me, ar, data)
    End Sub

    ''' <summary>
    ''' Close and the clientDispose event run inside Try, so the Finally part still runs
    ''' Dispose(True) and suppresses finalization even if Close or an event handler throws.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' The flag guards the close below and is cleared just before Dispose(True), so the guarded
        ' block there runs on this path.
        If Me._disposing = False Then
            Me._disposing = True
            Try
                MyBase.Close()
                RaiseEvent clientDispose(Nothing, socketHandle)
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, Me.GetType.Name + "_ " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Finally
                Me._disposing = False
                Me.Dispose(True)
                GC.SuppressFinalize(Me)
            End Try
        End If
    End Sub
    Public Sub SetConnected(ByVal isConnect As Boolean)
        connectedValue = isConnect
    End Sub
    ''' <summary>
    ''' The body runs only while _disposing is False, and it leaves the flag True afterwards; later
    ''' Send calls therefore exit at once, and a second public Dispose() skips its whole block.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Me._disposing = False Then
                Me._disposing = True
                If disposing Then
                    SetConnected(False)
                    Me.Tag = Nothing
                    MyBase.Dispose(disposing)
                    MyBase.Finalize()
                End If
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TITCP_ Dispose1")
        End Try
    End Sub
    ''' <summary>
    ''' Setting NoDelay disables Nagle's algorithm, so small writes are sent without waiting to be
    ''' merged; with no underlying socket the client is disposed instead.
    ''' </summary>
    Public Sub SetProperty()
        Try
            If Client IsNot Nothing Then
                Client.NoDelay = True
            Else
                Me.Dispose()
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TITCP_ SetProperty")
        End Try

    End Sub


    Public Sub SendUtf8(ByVal data As String)
        Try
            If data IsNot Nothing Then
                Me.Send(System.Text.Encoding.UTF8.GetBytes(data))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TITCP_ SendUtf8")
        End Try
    End Sub

    ''' <summary>
    ''' Encoding.Default is the platform's default code page, unlike SendUtf8, so the receiver has
    ''' to decode with the same encoding.
    ''' </summary>
    Public Sub Send(ByVal data As String)
        Try
            If data IsNot Nothing Then
                Me.Send(System.Text.Encoding.Default.GetBytes(data))
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "TITCP_ send")
        End Try

    End Sub
    ''' <summary>
    ''' Null, empty or post-dispose data is dropped silently. Once the data passes those checks, a
    ''' missing socket or a cleared connected flag disposes the client instead of sending.
    ''' </summary>
    Public Sub Send(ByVal data() As Byte)
        Try
            If data Is Nothing Then Exit Sub
            If data.Length = 0 Then Exit Sub
            If Me._disposing = True Then Exit Sub
            If Me._disposing = False Then
                If Me.Client IsNot Nothing Then
                    If Me.Connected Then
                        Try
                            ' The state array carries the socket, the buffer and this instance, so
                            ' SendCallback can end the send on the same socket and report which
                            ' bytes went out.
                            Client.BeginSend(data, 0, data.Length, SocketFlags.None, AddressOf SendCallback, {Me.Client, data, Me})
                        Catch ex As SocketException
                            Select Case ex.ErrorCode
                                ' These codes are only logged and the client stays open; every
                                ' other socket error disposes it.
                                Case 997, 10035, 10036, 10055
                                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "titcp Send error1")
                                Case Else
                                    ClassMyLog.WriteException(ex, TraceEventType.Critical, "titcp Send error2")
                                    Me.Dispose()
                            End Select
                        Catch ex As Exception
                            ClassMyLog.WriteException(ex, TraceEventType.Critical, "titcp Send error3")
                        End Try
                    Else
                        ClassMyLog.WriteEntry("titcp Send error4")
                        Me.Dispose()
                    End If
                Else
                    ClassMyLog.WriteEntry("titcp Send error5")
                    Me.Dispose()
                End If
            Else
                ClassMyLog.WriteEntry("titcp Send error6")
            End If
        Catch ex As Exception
            ClassMyLog.WriteEntry("titcp Send error7")
            Me.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' EndSend runs only while the connected flag is set; if it was cleared meanwhile, the send is
    ''' not ended and no DataSend is raised. An exception from EndSend or from a DataSend handler
    ''' disposes the client.
    ''' </summary>
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        Try
            Try
                If Connected Then
                    Dim objst = ar.AsyncState
                    CType(objst(0), Socket).EndSend(ar)
                    RaiseEvent DataSend(ar, ar, objst(1), objst(2))
                End If
            Catch ex As Exception
                ClassMyLog.WriteException(ex, TraceEventType.Critical, "titcp_ SendCallback" + ex.StackTrace + " " + ex.Message + " " + ex.HelpLink)
                Me.Dispose()
            End Try

        Finally
        End Try
    End Sub
    '数据被发送
    Public Event DataSend(ByVal sender As Object, ByVal ar As IAsyncResult, ByVal data() As Byte, ByVal itcp As TITCP)
    Dim _disposingValue As Boolean = False
    ''' <summary>
    ''' Sets NoDelay on the socket the base constructor created and stores src in Tag, which
    ''' Dispose(True) later sets to Nothing.
    ''' </summary>
    Public Sub New(Optional ByVal src As String = "")
        Try
            Client.NoDelay = True
            _disposing = False
            Me.Tag = src
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "tITCP_ New")
        End Try
    End Sub

    ''' <summary>
    ''' Public, so outside code can read or set it; while it is True, Send(Byte()) drops every call.
    ''' </summary>
    Public Property _disposing As Boolean
        Get
            Return _disposingValue
        End Get
        Set(ByVal value As Boolean)
            _disposingValue = value
        End Set
    End Property

    Public ReadOnly Property RemoteIp As String
        Get
            If Client IsNot Nothing AndAlso Client.RemoteEndPoint IsNot Nothing Then
                Return CType(Client.RemoteEndPoint, IPEndPoint).Address.ToString()
            Else
                Return -1
            End If
        End Get
    End Property
    Public ReadOnly Property RemotePort As Integer
        Get
            If Client IsNot Nothing AndAlso Client.RemoteEndPoint IsNot Nothing Then
                Return CType(Client.RemoteEndPoint, IPEndPoint).Port
            Else
                Return -1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Dispose() reads this after Close() to pass the value to clientDispose; with no socket it
    ''' gives -1.
    ''' </summary>
    Public ReadOnly Property socketHandle As Integer
        Get
            If Client IsNot Nothing Then
                Return Client.Handle.ToInt32()
            Else
                Return -1
            End If
        End Get
    End Property

    Dim tagValue As Object

    ''' <summary>
    ''' Holds caller data: the constructor puts src here, and Dispose(True) sets it back to Nothing.
    ''' </summary>
    Public Property Tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property

End Class
