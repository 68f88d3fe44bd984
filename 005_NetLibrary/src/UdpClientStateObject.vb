Imports CommonDll
Imports System.Net.Sockets
Imports System.Net

''' <summary>
''' Holds one UdpClient with the remote endpoint and connection state it sends to; Dispose
''' closes the client, so the object is single-use after that.
''' </summary>
Public Class UdpClientStateObject
    Implements IDisposable
    ''' <summary>
    ''' 释放客户端资源
    ''' </summary>
    ''' <remarks></remarks>
    Protected Friend disposed As Boolean = False

    ''' <summary>
    ''' 释放客户端资源接口
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) releases the managed members, then SuppressFinalize keeps a finalizer
        ' from running the cleanup a second time.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' 释放客户端资源实现
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try

            ' The flag makes repeated Dispose calls do nothing, so Close runs on the client at
            ' most once.
            If Not Me.disposed Then
                If disposing Then
                    '清理托管资源
                    Me.RemoteIp = Nothing
                    Me.REP = Nothing
                    If Me.Client IsNot Nothing Then
                        Me.Client.Close()
                        Me.Client = Nothing
                    End If
                    '清理非托管资源
                    Me.buffer = Nothing
                End If
            End If
            ' Set even when disposing is False, so any later Dispose call skips cleanup.
            Me.disposed = True
        Catch e As Exception

        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 客户端
    ''' </summary>
    ''' <remarks></remarks>
    Private clientValue As New UdpClient


    ''' <summary>
    ''' 获取设置客户端
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Client() As UdpClient
        Set(ByVal value As UdpClient)
            Me.clientValue = value
        End Set
        Get
            Return Me.clientValue
        End Get
    End Property

    ''' <summary>
    ''' 缓冲区大小
    ''' </summary>
    ''' <remarks></remarks>
    Private bufferSizeValue As Integer = 8192

    ''' <summary>
    ''' 获取设置缓冲区大小
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BufferSize() As Integer
        Set(ByVal value As Integer)
            Me.bufferSizeValue = value
        End Set
        Get
            Return Me.bufferSizeValue
        End Get
    End Property


    ''' <summary>
    ''' Not allocated here; stays Nothing until a caller assigns it, and Dispose sets it back to
    ''' Nothing.
    ''' </summary>
    Public buffer() As Byte

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me.RemoteIp = String.Empty
        ' Socket buffer sizes are fixed from BufferSize (8192 by default) at construction;
        ' changing BufferSize afterwards does not resize them.
        Me.Client.Client.ReceiveBufferSize = BufferSize
        Me.Client.Client.SendBufferSize = BufferSize
    End Sub

    ''' <summary>
    ''' 将对端信息保存到客户端对象中
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetProperty()
        ' Send targets RemoteIp and RemotePort, not REP, so call this after every change to
        ' REP; with REP Nothing the old values stay.
        Try
            If REP Is Nothing Then Return
            Me.RemoteIp = Me.REP.Address.ToString
            Me.RemotePort = Me.REP.Port
            ' IntPtr.ToInt32 throws OverflowException when the handle does not fit in 32 bits;
            ' that is caught and logged like other failures.
            Me.socketHandle = Me.Client.Client.Handle.ToInt32
        Catch ex As Exception
            Call CommonDll.ClassMyLog.WriteException(ex, TraceEventType.Critical, "Control_send3")
        End Try
    End Sub

    ''' <summary>
    ''' 客户端句柄
    ''' </summary>
    ''' <remarks></remarks>
    Private socketHandleValue As Integer

    ''' <summary>
    ''' 获取设置客户端句柄
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property socketHandle() As Integer
        Set(ByVal value As Integer)
            Me.socketHandleValue = value
        End Set
        Get
            Return Me.socketHandleValue
        End Get
    End Property


    ''' <summary>
    ''' 远端地址
    ''' </summary>
    ''' <remarks></remarks>
    Private remoteIpValue As String

    ''' <summary>
    ''' 获取设置远端地址
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemoteIp() As String
        Set(ByVal value As String)
            Me.remoteIpValue = value
        End Set
        Get
            Return Me.remoteIpValue
        End Get
    End Property

    ''' <summary>
    ''' 远端端口
    ''' </summary>
    ''' <remarks></remarks>
    Private remotePortValue As Integer
    ''' <summary>
    ''' 获取设置远端端口
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemotePort() As Integer
        Set(ByVal value As Integer)
            Me.remotePortValue = value
        End Set
        Get
            Return Me.remotePortValue
        End Get
    End Property


    ''' <summary>
    ''' 客户端连接状态
    ''' </summary>
    ''' <remarks></remarks>
    Private SocketConnStateValue As EnumConnectState
    ''' <summary>
    ''' 获取设置客户端连接状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SocketConnState() As EnumConnectState
        Set(ByVal value As EnumConnectState)
            Me.SocketConnStateValue = value
        End Set
        Get
            Return Me.SocketConnStateValue
        End Get
    End Property

    ''' <summary>
    ''' 远端终结点
    ''' </summary>
    ''' <remarks></remarks>
    Private repValue As System.Net.IPEndPoint
    ''' <summary>
    ''' 获取设置远端终结点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property REP() As System.Net.IPEndPoint
        Set(ByVal value As System.Net.IPEndPoint)
            Me.repValue = value
        End Set
        Get
            Return Me.repValue
        End Get
    End Property


    ''' <summary>
    ''' 发送字节消息
    ''' </summary>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Public Sub Send(ByVal b() As Byte)
        Try
            ' A Nothing payload is skipped silently; send errors are logged and not rethrown,
            ' so callers get no failure signal.
            If b IsNot Nothing Then Client.Send(b, b.Length, RemoteIp, RemotePort)
        Catch e As Exception
            Call CommonDll.ClassMyLog.WriteException(e, TraceEventType.Critical, "udp_Send")
        End Try
    End Sub

    ''' <summary>
    ''' 发送字符串消息
    ''' </summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Sub Send(ByVal s As String)
        Try
            ' Encoding.Default is the machine's ANSI code page on .NET Framework, so the bytes
            ' depend on system locale and the device must decode the same way.
            Dim data() As Byte = System.Text.Encoding.Default.GetBytes(s)
            Send(data)
        Catch e As Exception
            Call CommonDll.ClassMyLog.WriteException(e, TraceEventType.Critical, "udp_Send")
        End Try
    End Sub

End Class
