' Holds a data-forwarding configuration record and a sender that writes strings through an
' asynchronous TCP client, buffering them while the link is down. Init hooks the client's
' connection-state event: a connect starts a one-second timer that drains the pending queue one
' item per tick, and any other state stops it. SendData writes to the socket when connected and
' otherwise enqueues, so drained items pass back through SendData. SaveSendQueue and ReadSendQueue
' persist that queue to a file under the application base directory.
Imports CommonDll
Imports System.Runtime.Serialization
Public Class ClassDataTransit
    Public Property centersn As Integer = -1

    Public Property protocolType As EnumDataTransitProtocolType = EnumDataTransitProtocolType.平台标准协议
    Public Property isEnable As Boolean '是否启用
    Public Property tidList As String = "" '具有操作权限的终端列表  多个用逗号隔开
    ''' <summary>
    ''' Excluded from data-contract serialization, so only the comma-separated tidList string is
    ''' persisted.
    ''' </summary>
    <IgnoreDataMember>
    Public Property tidListArr As New List(Of String) '具有操作权限的终端列表  多个用逗号隔开
    Public Property port As Integer '本地监听端口，-1监听所有端口
    '服务器属性 
    Public Property ip As String = ""          '关联IP地址
    Public Property userName As String = "" '关联用户名
    Public Property sn As Integer
End Class

Public Class ClassDataTransitManagerSingleServer
    Dim queueHashFile As String = AppDomain.CurrentDomain.BaseDirectory & "\sendQueue.mem"
    ''' <summary>
    ''' Key is the terminal id and Value the payload string, as SendData enqueues them.
    ''' </summary>
    Dim sendQueqe As New Queue(Of KeyValuePair(Of String, String)) '未发送队列
    Private ReadOnly queueLock As New Object
    Private _tcpClient As NetLibrary.ClassTcpClientAsync
    Dim _writeLog As Boolean '是否写日志
    Public Sub New(writeLog As Boolean)
        _writeLog = writeLog
    End Sub
    Public Sub SaveSendQueue()
        ModuleMem.SaveMemFileFromQueue(queueHashFile, sendQueqe, "SaveSendQueue", IO.FileMode.Create)
    End Sub
    Public Sub ReadSendQueue()
        Dim data = ModuleMem.ReadMemFile2QueueKeyValueString(queueHashFile)
        If data IsNot Nothing Then
            ' The loaded queue replaces the current one outright, so anything queued before this
            ' call is discarded.
            sendQueqe = data
            ClassMyLog.WriteEntry("读取缓存成功")
        Else
            ClassMyLog.WriteEntry("读取缓存失败")
        End If

    End Sub

    Public Sub Init(itcpClient As NetLibrary.ClassTcpClientAsync)
        Try
            _tcpClient = itcpClient
            ' Removing before adding keeps repeated Init calls on the same client from attaching
            ' the handler twice.
            RemoveHandler itcpClient.ConnectedState, AddressOf TcpClientConnectedState
            AddHandler itcpClient.ConnectedState, AddressOf TcpClientConnectedState
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ Init")
        End Try
    End Sub
    Private Sub TcpClientConnectedState(sender As Object, cs As NetLibrary.TcpClientConnState)
        Try
            Dim itcpCleint = DirectCast(sender, NetLibrary.ClassTcpClientAsync)
            Select Case cs.SocketConnState
                Case NetLibrary.EnumConnectState.CONNECTION
                    Dim ip As String = cs.Itcp.RemoteIp
                    Dim rport = cs.Itcp.RemotePort
                    ' Starting the timer on connect begins draining whatever was queued while
                    ' disconnected.
                    sendTimer.Start()
                Case Else
                    sendTimer.Stop()
            End Select
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ TcpClientConnectedState")
        End Try
    End Sub
    ''' <summary>
    ''' Elapsed fires every 1000 ms on a thread-pool thread, which is why queue access goes through
    ''' queueLock.
    ''' </summary>
    Private WithEvents sendTimer As New System.Timers.Timer(1000)
    Private Sub sendTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            Dim data As KeyValuePair(Of String, String)
            Dim hasData As Boolean
            ' The count check and Dequeue share one lock so no other thread can empty the queue
            ' between them.
            SyncLock queueLock
                hasData = sendQueqe.Count > 0
                If hasData Then data = sendQueqe.Dequeue
            End SyncLock
            If hasData Then
                ' Sent outside the lock; if the link has dropped again, SendData re-enqueues the
                ' item at the tail.
                SendData(data.Key, data.Value)
            Else
                ' An empty queue stops the timer; the next connect event restarts it.
                sendTimer.Stop()
            End If

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ sendTimer_Elapsed")
        End Try
    End Sub

    Public Sub SendData(tid As String, smStr As String)
        Try
            If _tcpClient IsNot Nothing AndAlso _tcpClient.IsConnected Then
                _tcpClient.Send(smStr)
                If _writeLog Then
                    ClassMyLog.WriteEntry($"{tid}发送,smStr:{smStr}")
                End If
            Else
                SyncLock queueLock
                    ' The oldest entry is dropped only when Count exceeds 100000, so at 100000 the
                    ' enqueue makes 100001, and at 100001 one is removed then one added, capping
                    ' the queue at 100001.
                    If sendQueqe.Count > 100000 Then
                        sendQueqe.Dequeue()
                    End If
                    sendQueqe.Enqueue(New KeyValuePair(Of String, String)(tid, smStr))
                End SyncLock
                ClassMyLog.WriteEntry($"{tid}未发送,smStr:{smStr}")
            End If
        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassDataTransitManager_ SendData" + ex.StackTrace)
        End Try
    End Sub
End Class
